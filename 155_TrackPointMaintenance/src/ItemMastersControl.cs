/*
 * Edits the item master rows of a shared DataSet in a grid. It adds filters and a collapsible
 * lower pane that shows one of five child editors: locations, vendor parts, units of measure,
 * standard costing and part-tree parts. Initialize must follow construction: it binds lookups,
 * wraps the item masters table in a filtered DataView, gives that BindingSource to each child
 * editor and hooks TableNewRow and RowChanged on the table. Cell events apply per-column checks
 * and cross-field rules. Before a save, CommitCurrentChanges pushes pending edits into the
 * DataSet, ValidateData checks its tables in a fixed order, and ValidationCancel reports any
 * rejected edit.
 */
using System;
using System.Data;
using System.Drawing;
using System.Text;
using System.Linq;
using System.Collections.Generic;
using System.Windows.Forms;
using ZALDETIA.Errorhandler;
using ZALDETIA.CommonLibrary;
using ZALDETIA.InventoryManager;
using TrackPointMaintenance.Properties;

namespace TrackPointMaintenance
{
    /// <summary>
    /// The designer columns at the bottom are bound through DataPropertyName, and TableNewRow
    /// writes its defaults through those same names, so a column's DataPropertyName must match a
    /// column of the item masters table.
    /// </summary>
    public class ItemMastersControl : UserControl
    {
        #region Data Members
        /// <summary>
        /// Shared DataSet holding the item masters table and the related tables that the child
        /// editors and ValidateData read. This control adds rows to its item locations table and
        /// hooks events on its item masters table, which Dispose unhooks.
        /// </summary>
        private DataSet m_dsTrackPoint;
        /// <summary>
        /// Stays null until Initialize assigns it, so SetItemMasterFilters does nothing while the
        /// filter combos are being bound. Afterwards its Filter string is rebuilt on each filter
        /// change, and the same instance is passed to every child editor.
        /// </summary>
        private BindingSource m_bsItemMasters = null;
        /// <summary>
        /// Supplies the configuration flags that show or hide columns and checks, and the database
        /// lookup for duplicate part codes. Dispose disposes it.
        /// </summary>
        private TrackPointMaintenanceDataAccess m_oDataAccess;

        /// <summary>
        /// Normal data source of the ManufacturedType column, left unfiltered so every stored
        /// value, including an entry with no TypeValue, can still be displayed.
        /// </summary>
        private BindingSource m_bsManufacturedTypeUnfiltered = null;
        /// <summary>
        /// A second view over the same enum table. It is swapped into a single cell only while that
        /// cell is edited, with "TypeValue IS NOT NULL" applied so the empty entry is not offered.
        /// CellEndEdit swaps it back and removes the filter.
        /// </summary>
        private BindingSource m_bsManufacturedTypeFiltered = null;

        /// <summary>
        /// True while the category combo's DataSource is being replaced, which raises
        /// SelectedIndexChanged. The handler then skips refiltering, so the grid is not committed
        /// and refiltered halfway through the rebuild.
        /// </summary>
        private bool m_RetrievingCategories = false;
        /// <summary>
        /// Set when CellValidating rejects a numeric entry and cleared at the start of every
        /// CellValidating call. The ValidationCancel getter combines it with the child editors'
        /// flags.
        /// </summary>
        private bool m_ValidationCancel = false;
        #endregion

        /// <summary>
        /// Constructor
        /// </summary>
        public ItemMastersControl()
        {
            // Only builds the controls and wires their events; no data is bound until Initialize.
            InitializeComponent();
        }

        /// <summary>
        /// Binds data and sets up filters
        /// </summary>
        public void Initialize(DataSet dsTrackPoint, TrackPointMaintenanceDataAccess oDataAccess, System.Drawing.Icon AppIcon)
        {
            // Both fields must be set before the setup calls below, which read them.
            m_dsTrackPoint = dsTrackPoint;
            m_oDataAccess = oDataAccess;

            // The lower pane starts hidden and opens only when one of the relation buttons is
            // checked.
            splitItemMastersLocations.Panel2Collapsed = true;
            // Without this the grid would add a column for every table column. Only the designer
            // columns, bound through DataPropertyName, are shown.
            dgvItemMasters.AutoGenerateColumns = false;
            // Lookup columns get their item lists before the grid is bound, so combo cells can map
            // stored IDs to display text as soon as rows appear.
            SetupItemMastersGrid();
            // Binding the filter combos raises SelectedIndexChanged. That reaches
            // SetItemMasterFilters while m_bsItemMasters is still null, so no filtering or commit
            // happens yet.
            SetupFilters();

            m_bsItemMasters = new BindingSource();
            // The BindingSource wraps a DataView rather than the table, so setting Filter later
            // hides rows in the view without touching the table itself.
            m_bsItemMasters.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.ITEMMASTERS_TABLE]);
            dgvItemMasters.DataSource = m_bsItemMasters;
            // First real filter pass. The Show Deleted button starts unchecked, so this pass
            // already hides rows whose IsDeleted is set.
            SetItemMasterFilters();

            // Initialize the ItemLocations, VendorParts and Standard Costing controls
            // with the pre-bound data
            itemLocationsControl1.Initialize(m_dsTrackPoint, m_bsItemMasters, m_oDataAccess.SchedulerConfiguration);
            vendorPartLocationsControl1.Initialize(m_dsTrackPoint, m_bsItemMasters);
            // Units of measure also receives the data access object. ValidateData later calls this
            // editor's CheckForUnitOfStock and CheckForDefaultPurchase for each unit row.
            unitsOfMeasureControl1.Initialize(m_dsTrackPoint, m_bsItemMasters, m_oDataAccess);
            standardCostingControl1.Initialize(m_dsTrackPoint, m_bsItemMasters);

            // The part-tree editor is initialized, and its button and panel made visible, only
            // when a part-tree connection exists. Otherwise the button keeps its designer setting
            // of hidden.
            if (m_oDataAccess.HasParadigmPlusPartsConnection)
            {
                paradigmPlusPartsControl1.Initialize(m_dsTrackPoint, m_bsItemMasters, m_oDataAccess);
                tsbtnPartTreeInfo.Visible = pnlParadigmPlusParts.Visible = true;
                if (AppIcon != null)
                {
                    // When an icon is passed it becomes the part-tree button's image; a null icon
                    // leaves the button without one.
                    tsbtnPartTreeInfo.Image = AppIcon.ToBitmap();
                }
            }

            // Attached to the DataTable rather than the grid, so defaults are written for any row
            // created by NewRow on this table, not only rows typed into the grid.
            m_dsTrackPoint.Tables[SharedConstants.ITEMMASTERS_TABLE].TableNewRow += new DataTableNewRowEventHandler(ItemMastersControl_TableNewRow);
            // Fires after committed changes to an item master row, which is where part-tree rows
            // get updated. Both handlers are removed again in Dispose.
            m_dsTrackPoint.Tables[SharedConstants.ITEMMASTERS_TABLE].RowChanged += new DataRowChangeEventHandler(ItemMastersControl_RowChanged);
        }

        /// <summary>
        /// Order matters here. Validate runs validation for the focused control, so a cell still in
        /// edit raises CellValidating. EndCurrentEdit then pushes the current grid row into its
        /// DataRow, and only after that are the five child editors committed. The part-tree editor
        /// is committed whether or not a part-tree connection exists.
        /// </summary>
        public void CommitCurrentChanges()
        {
            Validate();

            // The BindingContext lookup uses the grid's own DataSource and DataMember, so it
            // reaches the CurrencyManager the grid edits through.
            if (dgvItemMasters != null && dgvItemMasters.BindingContext != null)
                dgvItemMasters.BindingContext[dgvItemMasters.DataSource, dgvItemMasters.DataMember].EndCurrentEdit();

            itemLocationsControl1.CommitCurrentChanges();
            vendorPartLocationsControl1.CommitCurrentChanges();
            unitsOfMeasureControl1.CommitCurrentChanges();
            standardCostingControl1.CommitCurrentChanges();
            paradigmPlusPartsControl1.CommitCurrentChanges();
        }

        /// <summary>
        /// Checks the DataSet before a save and returns false at the first failing stage. The
        /// stages run in this order: cell error texts, masters without locations, locations missing
        /// a branch or kanban source, incomplete vendor parts, incomplete units of measure, bad or
        /// duplicate standard costs, then invalid part-tree parts. Each later stage runs only if
        /// the earlier ones passed. A ref string is overwritten only when its stage runs, and holds
        /// the distinct offending part codes joined by commas. With no grid rows the method returns
        /// true and leaves every ref string as it came in.
        /// </summary>
        public bool ValidateData(ref string sItemMastersMissingLocations, ref string sItemLocationCodes, ref string sVendorPartCodes, ref string sUnitsOfMeasurePartCodes, ref string sStandardCostingPartCodes, ref string ParadigmPlusPartsCodes)
        {
            bool bOkToSave = true;
            StringBuilder sbPartCodeErrors = new StringBuilder();
            StringBuilder sbItemLocationCodes = new StringBuilder();
            StringBuilder sbVendorPartCodes = new StringBuilder();
            StringBuilder sbUnitsOfMeasurePartCodes = new StringBuilder();
            StringBuilder sbStandardCostingPartCodes = new StringBuilder();
            StringBuilder sbParadigmPlusPartsCodes = new StringBuilder();

            if (dgvItemMasters.Rows != null && dgvItemMasters.Rows.Count > 0)
            {
                // check for Error texts on cells
                bOkToSave = !SharedFunctions.GridHasErrorText(dgvItemMasters);
                if (bOkToSave)
                {
                    // check for part codes with no locations
                    Dictionary<string, string> dicMissingLocationItemMasters = new Dictionary<string, string>();
                    if (m_dsTrackPoint != null && m_dsTrackPoint.Tables[SharedConstants.ITEMMASTERS_TABLE] != null
                        && m_dsTrackPoint.Tables[SharedConstants.ITEMMASTERS_TABLE].Rows != null)
                    {
                        // Scans the whole table, not the filtered view, so masters hidden by the
                        // toolbar filters are checked as well.
                        foreach (DataRow dr in m_dsTrackPoint.Tables[SharedConstants.ITEMMASTERS_TABLE].Rows)
                        {
                            int iItemMasterID = (int)dr["ID"];
                            string sCode = dr["Code"].ToString();
                            // A null IsDeleted counts as not deleted. Only masters not flagged
                            // deleted must own at least one item location.
                            if (dr["IsDeleted"] == DBNull.Value || (bool)dr["IsDeleted"] == false)
                            {
                                if (m_dsTrackPoint.Tables[SharedConstants.ITEMLOCATIONS_TABLE] != null)
                                {
                                    // Select with a filter returns current rows only, so a master
                                    // whose location rows were all removed is reported. Example:
                                    // masters A (ID 1) and B (ID 2) with no location rows give
                                    // "A,B" and a false result, and the later stages are skipped.
                                    DataRow[] drs = m_dsTrackPoint.Tables[SharedConstants.ITEMLOCATIONS_TABLE].Select("ItemMasterID = " + iItemMasterID);
                                    if (drs == null || drs.Length == 0)
                                    {
                                        // The dictionary keeps each code once, so two masters
                                        // sharing a code add it to the list a single time.
                                        if (!(dicMissingLocationItemMasters.Keys.Contains(dr["Code"].ToString())))
                                        {
                                            if (sbPartCodeErrors.Length > 0)
                                                sbPartCodeErrors.Append(",");
                                            dicMissingLocationItemMasters.Add(dr["Code"].ToString(), dr["Code"].ToString());
                                            sbPartCodeErrors.Append(dr["Code"].ToString());
                                        }
                                        bOkToSave = false;
                                    }
                                }
                                else
                                {
                                    // With no item locations table at all, every master not
                                    // flagged deleted is reported.
                                    if (!(dicMissingLocationItemMasters.Keys.Contains(dr["Code"].ToString())))
                                    {
                                        if (sbPartCodeErrors.Length > 0)
                                            sbPartCodeErrors.Append(",");
                                        dicMissingLocationItemMasters.Add(dr["Code"].ToString(), dr["Code"].ToString());
                                        sbPartCodeErrors.Append(dr["Code"].ToString());
                                    }
                                    bOkToSave = false;
                                }
                            }
                        }
                        // get the missing parts
                        sItemMastersMissingLocations = sbPartCodeErrors.ToString();
                    }

                    if (bOkToSave)
                    {
                        // check for ItemLocations with blank branch
                        Dictionary<string, string> dicItemLocationsMissingBranches = new Dictionary<string, string>();
                        foreach (DataRow dr in m_dsTrackPoint.Tables[SharedConstants.ITEMLOCATIONS_TABLE].Rows)
                        {
                            bool bApplyResult = false;
                            string sPartCode = "";
                            // Removed and detached rows are skipped; reading fields of a deleted
                            // DataRow throws.
                            if (dr.RowState != DataRowState.Deleted && dr.RowState != DataRowState.Detached)
                            {
                                if (dr["BranchID"] == null || dr["BranchID"] == DBNull.Value || (int)dr["BranchID"] == 0)
                                {
                                    bApplyResult = true;
                                }
                                else
                                {
                                    //If KanBan is selected then require kanban source branch for kanBanInventoryRequestMethod
                                    if ((dr["InventoryRequestMethod"] != null && dr["InventoryRequestMethod"] != DBNull.Value && (InventoryRequestMethods)dr["InventoryRequestMethod"] == InventoryRequestMethods.KanBan)
                                        && (dr["RequestSourceBranchID"] == null || dr["RequestSourceBranchID"] == DBNull.Value || (int)dr["RequestSourceBranchID"] == 0))
                                        bApplyResult = true;
                                    else
                                        bApplyResult = false;

                                }

                                // bApplyResult is set when the branch is null or 0, or when the
                                // request method is KanBan with a request source branch of null or
                                // 0. Example: a location with BranchID 4, KanBan and
                                // RequestSourceBranchID 0 is flagged.
                                if (bApplyResult == true)
                                {
                                    // The report lists part codes, so the location's ItemMasterID
                                    // is looked up in the item masters table and the first match's
                                    // Code is used.
                                    DataRow[] drs = m_dsTrackPoint.Tables[SharedConstants.ITEMMASTERS_TABLE].Select("ID = " + dr["ItemMasterID"].ToString());
                                    sPartCode = drs[0]["Code"].ToString();
                                    if (!(dicItemLocationsMissingBranches.Keys.Contains(sPartCode)))
                                    {
                                        if (sbItemLocationCodes.Length > 0)
                                            sbItemLocationCodes.Append(",");
                                        dicItemLocationsMissingBranches.Add(sPartCode, sPartCode);
                                        sbItemLocationCodes.Append(sPartCode);
                                    }
                                    bOkToSave = false;
                                }
                            }
                        }
                        // get the missing branches
                        sItemLocationCodes = sbItemLocationCodes.ToString();
                    }

                    if (bOkToSave)
                    {
                        // check for VendorParts with blank branch, vendor or part number
                        Dictionary<string, string> dicItemMasterMissingVendorParts = new Dictionary<string, string>();
                        foreach (DataRow dr in m_dsTrackPoint.Tables[SharedConstants.VENDORPARTLOCATIONS_TABLE].Rows)
                        {
                            if (dr.RowState != DataRowState.Deleted && dr.RowState != DataRowState.Detached)
                            {
                                // A vendor part row needs a non-zero branch, a non-zero vendor and
                                // a non-empty vendor part number. Missing any one of these flags
                                // its master.
                                if (dr["BranchID"] == null || dr["BranchID"] == DBNull.Value || (int)dr["BranchID"] == 0 ||
                                    dr["VendorID"] == null || dr["VendorID"] == DBNull.Value || (int)dr["VendorID"] == 0 ||
                                    dr["VendorPartNumber"] == null || dr["VendorPartNumber"] == DBNull.Value || string.IsNullOrEmpty(dr["VendorPartNumber"].ToString()))
                                {
                                    DataRow[] drs = m_dsTrackPoint.Tables[SharedConstants.ITEMMASTERS_TABLE].Select("ID = " + dr["ItemMasterID"].ToString());
                                    if (!(dicItemMasterMissingVendorParts.Keys.Contains(drs[0]["Code"].ToString())))
                                    {
                                        if (sbVendorPartCodes.Length > 0)
                                            sbVendorPartCodes.Append(",");
                                        dicItemMasterMissingVendorParts.Add(drs[0]["Code"].ToString(), drs[0]["Code"].ToString());
                                        sbVendorPartCodes.Append(drs[0]["Code"].ToString());
                                    }
                                    bOkToSave = false;
                                }
                            }
                        }
                        // get the missing parts
                        sVendorPartCodes = sbVendorPartCodes.ToString();
                    }

                    if (bOkToSave)
                    {
                        // check for UnitsOfMeasure with blank name, conversion factor, unit of measure set and default for purchase
                        Dictionary<string, string> dicUnitsOfMeasureWithIssues = new Dictionary<string, string>();
                        foreach (DataRow dr in m_dsTrackPoint.Tables[SharedConstants.UNITSOFMEASURE_TABLE].Rows)
                        {
                            if (dr.RowState != DataRowState.Deleted && dr.RowState != DataRowState.Detached)
                            {
                                // The unit name must be non-empty and the conversion factor a
                                // decimal of zero or more. The unit-of-stock and default-purchase
                                // rules are decided per row by the units of measure editor.
                                if (dr["UnitName"] == null || dr["UnitName"] == DBNull.Value || string.IsNullOrEmpty(dr["UnitName"].ToString()) ||
                                    dr["ConversionFactor"] == null || dr["ConversionFactor"] == DBNull.Value || !SharedFunctions.IsDecimalGreaterThanOrEqualTo0(dr["ConversionFactor"].ToString()) ||
                                    !unitsOfMeasureControl1.CheckForUnitOfStock(dr) ||
                                    !unitsOfMeasureControl1.CheckForDefaultPurchase(dr))
                                {
                                    DataRow[] drs = m_dsTrackPoint.Tables[SharedConstants.ITEMMASTERS_TABLE].Select("ID = " + dr["ItemMasterID"].ToString());
                                    if (!(dicUnitsOfMeasureWithIssues.Keys.Contains(drs[0]["Code"].ToString())))
                                    {
                                        if (sbUnitsOfMeasurePartCodes.Length > 0)
                                            sbUnitsOfMeasurePartCodes.Append(",");
                                        dicUnitsOfMeasureWithIssues.Add(drs[0]["Code"].ToString(), drs[0]["Code"].ToString());
                                        sbUnitsOfMeasurePartCodes.Append(drs[0]["Code"].ToString());
                                    }
                                    bOkToSave = false;
                                }
                            }
                        }
                        // get the parts with issues
                        sUnitsOfMeasurePartCodes = sbUnitsOfMeasurePartCodes.ToString();
                    }

                    if (bOkToSave)
                    {
                        // check for StandardCosting with blank StandardCost and duplicate Effective dates
                        Dictionary<string, string> dic = new Dictionary<string, string>();
                        // Holds the keys of rows already accepted, as built by EffectiveDateHelper
                        // from item ID and effective date. Only passing rows are added, so a later
                        // valid row with the same key is flagged. Example: item 7 with two valid
                        // costs on the same effective date reports item 7's code once.
                        Dictionary<string, bool> dicDuplicates = new Dictionary<string, bool>();
                        foreach (DataRow dr in m_dsTrackPoint.Tables[SharedConstants.STANDARDCOSTING_TABLE].Rows)
                        {
                            if (dr.RowState != DataRowState.Deleted && dr.RowState != DataRowState.Detached)
                            {
                                // These casts need a non-null ItemMasterID and EffectiveDate on
                                // each live standard costing row.
                                EffectiveDateHelper edh = new EffectiveDateHelper((int)dr["ItemMasterID"], (DateTime)dr["EffectiveDate"]);
                                if ((dicDuplicates.ContainsKey(edh.ToString())) ||
                                        (dr["StandardCost"] == null || dr["StandardCost"] == DBNull.Value || !SharedFunctions.IsDecimalGreaterThanOrEqualTo0(dr["StandardCost"].ToString())))
                                {
                                    DataRow[] drs = m_dsTrackPoint.Tables[SharedConstants.ITEMMASTERS_TABLE].Select("ID = " + dr["ItemMasterID"].ToString());
                                    if (!(dic.Keys.Contains(drs[0]["Code"].ToString())))
                                    {
                                        if (sbStandardCostingPartCodes.Length > 0)
                                            sbStandardCostingPartCodes.Append(",");
                                        dic.Add(drs[0]["Code"].ToString(), drs[0]["Code"].ToString());
                                        sbStandardCostingPartCodes.Append(drs[0]["Code"].ToString());
                                    }
                                    bOkToSave = false;

                                }
                                else
                                    dicDuplicates.Add(edh.ToString(), true);
                            }
                        }
                        // get the missing parts
                        sStandardCostingPartCodes = sbStandardCostingPartCodes.ToString();
                    }
                    #region paradigmplusparts
                    // Runs only with a part-tree connection. It scans the part-tree parts table
                    // and reports each part's own PartNumber, joined with ", " rather than the
                    // plain comma used above.
                    if (bOkToSave && m_oDataAccess.HasParadigmPlusPartsConnection)
                    {
                        Dictionary<string, bool> dicMissingFieldItemMasters = new Dictionary<string, bool>();
                        foreach (DataRow dr in m_dsTrackPoint.Tables[SharedConstants.PARADIGMPLUSPARTS_PARTS_TABLE].Rows)
                        {
                            if (dr.RowState != DataRowState.Deleted && dr.RowState != DataRowState.Detached)
                            {
                                // Whether a part row is valid is decided by the part-tree editor's
                                // IsPartValid.
                                if (!paradigmPlusPartsControl1.IsPartValid(dr))
                                {
                                    if (!(dicMissingFieldItemMasters.Keys.Contains(dr["PartNumber"].ToString())))
                                    {
                                        if (sbParadigmPlusPartsCodes.Length > 0)
                                            sbParadigmPlusPartsCodes.Append(", ");
                                        dicMissingFieldItemMasters.Add(dr["PartNumber"].ToString(), true);
                                        sbParadigmPlusPartsCodes.Append(dr["PartNumber"].ToString());
                                    }
                                    bOkToSave = false;
                                }
                            }
                        }

                        ParadigmPlusPartsCodes = sbParadigmPlusPartsCodes.ToString();

                    }
                    #endregion
                }
            }

            return bOkToSave;
        }

        /// <summary>
        /// True when this grid or any child editor rejected its last edit; the part-tree editor
        /// contributes its InvalidData flag. The setter changes only this control's own flag, not
        /// the children's.
        /// </summary>
        public bool ValidationCancel
        {
            get
            {
                return m_ValidationCancel || itemLocationsControl1.ValidationCancel || vendorPartLocationsControl1.ValidationCancel
                        || unitsOfMeasureControl1.ValidationCancel || standardCostingControl1.ValidationCancel || paradigmPlusPartsControl1.InvalidData;
            }
            set
            {
                m_ValidationCancel = value;
            }
        }

        #region Public Callable Methods
        /// <summary>
        /// For every distinct grid row touched by the selection, adds an item location for each
        /// given branch the master does not yet have. Example: with cells selected in rows 0 and 3,
        /// branches 5 and 6, and row 0 already at branch 5, three rows are added: row 0 at 6, row 3
        /// at 5 and row 3 at 6. An empty branch list or an empty selection adds nothing.
        /// </summary>
        public void AddNewItemLocationsToSelectedItemMasters(List<int> alBranchIDs)
        {
            if (dgvItemMasters.SelectedCells != null && dgvItemMasters.SelectedCells.Count > 0)
            {
                // Several selected cells can sit in one row; this list makes each row count once.
                List<int> alRowIndexesAlreadyProcessed = new List<int>();

                foreach (DataGridViewCell dgvc in dgvItemMasters.SelectedCells)
                {
                    if (!alRowIndexesAlreadyProcessed.Contains(dgvc.RowIndex))
                    {
                        // The master's ID comes from the hidden ID column of the selected grid
                        // row.
                        int iItemMasterID = (int)dgvItemMasters.Rows[dgvc.RowIndex].Cells[chItemMasterID.Index].Value;
                        foreach (int iBranchID in alBranchIDs)
                        {
                            // Skips a branch the master already has, so repeating the call does
                            // not create duplicate location rows.
                            DataRow[] drFinds = m_dsTrackPoint.Tables[SharedConstants.ITEMLOCATIONS_TABLE].Select("ItemMasterID = " + iItemMasterID.ToString() + " AND BranchID = " + iBranchID.ToString());
                            if (drFinds == null || drFinds.Length == 0)
                            {
                                // Only BranchID and ItemMasterID are filled here; every other
                                // column keeps what NewRow supplies.
                                DataRow drNewRow = m_dsTrackPoint.Tables[SharedConstants.ITEMLOCATIONS_TABLE].NewRow();
                                drNewRow["BranchID"] = iBranchID;
                                drNewRow["ItemMasterID"] = iItemMasterID;
                                m_dsTrackPoint.Tables[SharedConstants.ITEMLOCATIONS_TABLE].Rows.Add(drNewRow);
                            }
                        }
                        alRowIndexesAlreadyProcessed.Add(dgvc.RowIndex);
                    }
                }
            }
        }
        #endregion

        /// <summary>
        /// Checks one cell value by column, writes the resulting message to the cell's ErrorText,
        /// and marks or clears the row error. Code, group, cost, purchase lead time, length, waste
        /// factor, weight and volume must hold a valid value. Resell price, resell lead time,
        /// material, labor and overhead costs and overhead percentage may be empty, but otherwise
        /// must be non-negative numbers. Called from CellFormatting with the displayed value and
        /// from CellValidating with the edited text; returns false when a message was set.
        /// </summary>
        private bool CheckColumnValues(int iRowIndex, int iColumnIndex, object oValue)
        {
            bool bResult = true;
            string strValidationError = "";
            if (iColumnIndex == chCode.Index)
            {
                // A non-empty code keeps any error already on the cell, so the duplicate-code
                // message set in CellValidating survives repainting.
                if (oValue == null || oValue.ToString().Trim().Length == 0)
                    strValidationError = String.Format(SharedConstants.REQUIRED_FORMAT, "part code");
                else if (dgvItemMasters.Rows[iRowIndex].Cells[iColumnIndex].ErrorText != "")
                    strValidationError = dgvItemMasters.Rows[iRowIndex].Cells[iColumnIndex].ErrorText;
            }
            else if (iColumnIndex == chGroup.Index)
            {
                if (oValue == null || oValue.ToString().Trim().Length == 0)
                    strValidationError = String.Format(SharedConstants.REQUIRED_FORMAT, "group");
            }
            else if (iColumnIndex == chCost.Index)
            {
                // Decimal columns accept zero or more and integer columns whole numbers of zero or
                // more, as judged by the SharedFunctions helpers.
                if (oValue == null || !SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    strValidationError = String.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "cost");
            }
            else if (iColumnIndex == chPurchaseLeadTime.Index)
            {
                if (oValue == null || !SharedFunctions.IsIntGreaterThanOrEqualTo0(oValue.ToString()))
                    strValidationError = String.Format(SharedConstants.NUMERIC_INTEGER_FORMAT, "purchase lead time");
            }
            else if (iColumnIndex == chResellPrice.Index)
            {
                // Empty text or DBNull is accepted here; only a non-empty value that fails the
                // check is an error.
                if (oValue != null && oValue != DBNull.Value && oValue.ToString() != "" && !SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    strValidationError = String.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "resell price");
            }
            else if (iColumnIndex == chResellLeadTime.Index)
            {
                if (oValue != null && oValue != DBNull.Value && oValue.ToString() != "" && !SharedFunctions.IsIntGreaterThanOrEqualTo0(oValue.ToString()))
                    strValidationError = String.Format(SharedConstants.NUMERIC_INTEGER_FORMAT, "resell lead time");
            }
            else if (iColumnIndex == chLength.Index)
            {
                if (oValue == null || !SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    strValidationError = String.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "length");
            }
            else if (iColumnIndex == chWasteFactor.Index)
            {
                if (oValue == null || !SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    strValidationError = String.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "waste factor");
            }
            else if (iColumnIndex == chWeight.Index)
            {
                if (oValue == null || !SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    strValidationError = String.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "weight");
            }
            else if (iColumnIndex == chVolume.Index)
            {
                if (oValue == null || !SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    strValidationError = String.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "volume");
            }
            else if (iColumnIndex == chMaterialCost.Index)
            {
                if (oValue != null && oValue != DBNull.Value && oValue.ToString() != "" && !SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    strValidationError = String.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "material cost");
            }
            else if (iColumnIndex == chLaborCost.Index)
            {
                if (oValue != null && oValue != DBNull.Value && oValue.ToString() != "" && !SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    strValidationError = String.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "labor cost");
            }
            else if (iColumnIndex == chOverheadCost.Index)
            {
                if (oValue != null && oValue != DBNull.Value && oValue.ToString() != "" && !SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    strValidationError = String.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "overhead cost");
            }
            else if (iColumnIndex == chOverheadPercentage.Index)
            {
                if (oValue != null && oValue != DBNull.Value && oValue.ToString() != "" && !SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    strValidationError = String.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "overhead percentage cost");
            }
            else
                strValidationError = dgvItemMasters.Rows[iRowIndex].Cells[iColumnIndex].ErrorText;

            // Columns with no rule above rewrite their existing text here. This keeps messages set
            // elsewhere, such as by ValidateReplacementItem, in place on each repaint.
            dgvItemMasters.Rows[iRowIndex].Cells[iColumnIndex].ErrorText = strValidationError;
            if (!String.IsNullOrEmpty(strValidationError))
            {
                // A failing cell sets the shared row message. A passing cell leaves it to
                // CheckRowErrorText to decide whether the row still has errors.
                dgvItemMasters.Rows[iRowIndex].ErrorText = SharedConstants.ROW_MISSING_DATA;
                bResult = false;
            }
            else
                SharedFunctions.CheckRowErrorText(dgvItemMasters, iRowIndex);

            return bResult;
        }

        /// <summary>
        /// Gives each lookup column its items before the grid is bound, and hides columns whose
        /// data or feature is absent. Brand is hidden when the brands table is missing or empty,
        /// lot stock depletion without advanced lot control, and obsolete date and replacement part
        /// without replacement parts. Each combo column stores its ValueMember and shows its
        /// DisplayMember, so those names must match the source tables.
        /// </summary>
        private void SetupItemMastersGrid()
        {
            BindingSource bsGroup = new BindingSource();
            bsGroup.DataSource = m_dsTrackPoint.Tables[SharedConstants.ITEMGROUPS_TABLE];
            chGroup.DataSource = bsGroup;
            chGroup.DisplayMember = "Name";
            chGroup.ValueMember = "GroupID";

            // Enums are turned into two-column tables named TypeName and TypeValue, which the
            // DisplayMember and ValueMember below refer to.
            DataTable dt = SharedFunctions.ConvertEnumIntoDataTable(typeof(ItemTypes), "TypeName", "TypeValue", false);
            chItemType.DataSource = dt;
            chItemType.DisplayMember = "TypeName";
            chItemType.ValueMember = "TypeValue";

            DataTable dtCostMethod = SharedFunctions.ConvertEnumIntoDataTable(typeof(CostMethods), "TypeName", "TypeValue", false);
            chCostMethod.DataSource = dtCostMethod;
            chCostMethod.DisplayMember = "TypeName";
            chCostMethod.ValueMember = "TypeValue";

            DataTable dtOverheadMethod = SharedFunctions.ConvertEnumIntoDataTable(typeof(OverheadMethod), "TypeName", "TypeValue", false);
            chOverheadMethod.DataSource = dtOverheadMethod;
            chOverheadMethod.DisplayMember = "TypeName";
            chOverheadMethod.ValueMember = "TypeValue";

            BindingSource bsDiscount = new BindingSource();
            bsDiscount.DataSource = m_dsTrackPoint.Tables[SharedConstants.DISCOUNT_TABLE];
            chDiscount.DataSource = bsDiscount;
            chDiscount.DisplayMember = "DiscountName";
            chDiscount.ValueMember = "DiscountID";

            // ManufacturedType Column Bindings
            DataTable dtManufacturedType = SharedFunctions.ConvertEnumIntoDataTable(typeof(ManufacturedType), "TypeName", "TypeValue", false, typeof(bool));
            m_bsManufacturedTypeFiltered = new BindingSource();
            m_bsManufacturedTypeUnfiltered = new BindingSource();

            // Each BindingSource gets its own DataView, so filtering the one used during editing
            // leaves the other's rows untouched.
            m_bsManufacturedTypeFiltered.DataSource = new DataView(dtManufacturedType);
            m_bsManufacturedTypeUnfiltered.DataSource = new DataView(dtManufacturedType);

            chManufacturedType.DataSource = m_bsManufacturedTypeUnfiltered;
            chManufacturedType.DisplayMember = "TypeName";
            chManufacturedType.ValueMember = "TypeValue";

            // InventoryMethod Column Bindings
            DataTable dtInventoryMethod = SharedFunctions.ConvertEnumIntoDataTable(typeof(InventoryMethods), "TypeName", "TypeValue", false);
            chInventoryMethod.DataSource = dtInventoryMethod;
            chInventoryMethod.DisplayMember = "TypeName";
            chInventoryMethod.ValueMember = "TypeValue";

            if (m_dsTrackPoint.Tables[SharedConstants.BRANDS_TABLE] != null && m_dsTrackPoint.Tables[SharedConstants.BRANDS_TABLE].Rows != null
                && m_dsTrackPoint.Tables[SharedConstants.BRANDS_TABLE].Rows.Count > 0)
            {
                // Set up the Brands column to prevent blank values
                BindingSource bsBrands = new BindingSource();
                bsBrands.DataSource = m_dsTrackPoint.Tables[SharedConstants.BRANDS_TABLE];
                chBrandID.DataSource = bsBrands;
                chBrandID.DisplayMember = "DisplayName";
                chBrandID.ValueMember = "BrandID";
            }
            else
            {
                // Hide the Brands column because there are no valid non-blank values to select; do not want blank added again
                chBrandID.Visible = false;
            }

            if (m_oDataAccess.SchedulerConfiguration.EnableAdvancedLotControl)
            {
                // Set the LotStockDepletionType column's datasource
                DataTable dtLotStockDepletionType = SharedFunctions.ConvertEnumIntoDataTable(typeof(LotStockDepletionType), "TypeName", "TypeValue", false);
                // Only with advanced lot control does this combo get its items. Otherwise the
                // column is hidden but keeps its DataPropertyName binding.
                chLotStockDepletionType.DataSource = dtLotStockDepletionType;
                chLotStockDepletionType.DisplayMember = "TypeName";
                chLotStockDepletionType.ValueMember = "TypeValue";
            }
            else
            {
                // Hide the columns we don't want to show if Advanced Lot control is
                // not enabled.
                chLotStockDepletionType.Visible = false;
            }

            if (m_oDataAccess.SchedulerConfiguration.EnableReplacementParts)
            {
                // Set up the Replacement Item column to have an item master to select from.
                var bsReplacementItem = new BindingSource();
                // The list comes from a separate limited-info table, not the edited item masters
                // table, so it offers only rows held there. The cell stores the chosen ID and
                // shows its Code.
                bsReplacementItem.DataSource = m_dsTrackPoint.Tables[SharedConstants.ITEMMASTERS_LIMITED_INFO_TABLE];
                chReplacementItem.DataSource = bsReplacementItem;
                chReplacementItem.DisplayMember = "Code";
                chReplacementItem.ValueMember = "ID";
            }
            else
            {
                // Hide the Obsolete Date and Replacement Item columns if replacement parts setting is not enabled.
                chObsoleteDate.Visible = false;
                chReplacementItem.Visible = false;
            }
        }

        /// <summary>
        /// Binds the filter toolbar. The group combo gets its own DataView of item groups and
        /// stores GroupID; the category combo gets a freshly built list of distinct categories.
        /// </summary>
        private void SetupFilters()
        {
            BindingSource bindingSource = new BindingSource();
            bindingSource.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.ITEMGROUPS_TABLE]);
            tscboGroup.ComboBox.DataSource = bindingSource;
            tscboGroup.ComboBox.DisplayMember = "Name";
            tscboGroup.ComboBox.ValueMember = "GroupID";

            // Setting this combo's DataSource raises SelectedIndexChanged; the flag keeps that
            // from refiltering the grid.
            m_RetrievingCategories = true;
            tscboCategory.ComboBox.DataSource = RetrieveCategoryView();
            tscboCategory.ComboBox.DisplayMember = "Category";
            tscboCategory.ComboBox.ValueMember = "Category";
            // No category is selected at start, so the filter begins with no category condition.
            tscboCategory.ComboBox.SelectedIndex = -1;
            m_RetrievingCategories = false;
        }

        /// <summary>
        /// Reapplies the toolbar filters, as the Show Deleted button's click handler does.
        /// </summary>
        private void chkShowDeleted_CheckedChanged(object sender, EventArgs e)
        {
            SetItemMasterFilters();
        }

        /// <summary>
        /// Builds the category list from the whole item masters table, including rows flagged
        /// deleted, as distinct values sorted by Category, with a DBNull row inserted first. That
        /// blank row is the no-category choice. Its SelectedValue becomes an empty string in
        /// SetItemMasterFilters, which then adds no category condition. Each call creates a new
        /// table, so categories typed into the grid since the last call appear.
        /// </summary>
        private BindingSource RetrieveCategoryView()
        {
            BindingSource bindingSource = new BindingSource();

            DataView dv = new DataView(m_dsTrackPoint.Tables[SharedConstants.ITEMMASTERS_TABLE]);
            dv.Sort = "Category";
            // ToTable with distinct set keeps one row per Category value, in the view's sort
            // order.
            DataTable dtTemp = dv.ToTable(true, "Category");
            DataRow blankRow = dtTemp.NewRow();
            blankRow[0] = DBNull.Value;
            dtTemp.Rows.InsertAt(blankRow, 0);
            bindingSource.DataSource = new DataView(dtTemp);

            return bindingSource;
        }

        /// <summary>
        /// Commits pending edits, then rebuilds the view's RowFilter from the group combo, category
        /// combo, code text and Show Deleted button, joining conditions with AND. An empty string
        /// shows every row. Example: group 3, category Door's, code AB and Show Deleted off give
        /// "GroupID = 3 AND Category LIKE 'Door''s' AND Code LIKE 'AB%' AND (IsDeleted = 0 OR
        /// IsDeleted IS NULL)".
        /// </summary>
        private void SetItemMasterFilters()
        {
            if (m_bsItemMasters != null)
            {
                // A filter change can hide the row being edited, so its edit is pushed into the
                // table first.
                CommitCurrentChanges();

                // set the filter
                string sFilter = "";
                if (tscboGroup.ComboBox.SelectedValue != null)
                {
                    int iTempGroupID = -1;
                    // A SelectedValue that does not parse as an int, or a GroupID of 0, adds no
                    // group condition.
                    if (int.TryParse(tscboGroup.ComboBox.SelectedValue.ToString(), out iTempGroupID))
                    {
                        if (iTempGroupID != 0)
                            sFilter += "GroupID = " + iTempGroupID.ToString() + " ";
                    }
                }

                if (tscboCategory.ComboBox.SelectedValue != null)
                {
                    string sTempCategory = tscboCategory.ComboBox.SelectedValue.ToString();
                    if (sTempCategory.Length > 0)
                    {
                        if (sFilter.Length > 0)
                            sFilter += "AND ";
                        // Single quotes are doubled because the value is placed inside a quoted
                        // RowFilter literal.
                        sFilter += "Category LIKE '" + sTempCategory.Replace("'", "''") + "' ";
                    }
                }

                if (tstxtCode.Text.Trim().Length > 0)
                {
                    if (sFilter.Length > 0)
                        sFilter += "AND ";
                    // The trailing % makes the code filter a prefix match.
                    sFilter += "Code LIKE '" + tstxtCode.Text.Trim().Replace("'", "''") + "%' ";
                }

                if (!tsbtnShowDeleted.Checked)
                {
                    if (sFilter.Length > 0)
                        sFilter += "AND ";
                    sFilter += "(IsDeleted = 0 OR IsDeleted IS NULL)";
                }

                m_bsItemMasters.Filter = sFilter;
            }
        }

        /// <summary>
        /// Returns true when another loaded row already has this code, including rows flagged
        /// deleted, since any row whose ID differs is matched. Only when no loaded row matches and
        /// the edited row is still Added is the database asked too, with a null ID. Rows loaded
        /// earlier are checked against the loaded table alone.
        /// </summary>
        private bool CheckForExistingPartCode(int iRowIndex, string sPartCode)
        {
            bool bResult = false;
            int? iItemMasterID = (int)dgvItemMasters.Rows[iRowIndex].Cells[chItemMasterID.Index].Value;
            // The row's own ID is excluded, so an unchanged code is not reported as its own
            // duplicate.
            DataRow[] drs = m_dsTrackPoint.Tables[SharedConstants.ITEMMASTERS_TABLE].Select("Code = '" + sPartCode.Replace("'", "''") + "' AND ID <> " + iItemMasterID.ToString());
            if (drs != null && drs.Length > 0)
                bResult = true;
            else
            {
                DataRowView drv = (DataRowView)dgvItemMasters.Rows[iRowIndex].DataBoundItem;
                if (drv != null && drv.Row.RowState == DataRowState.Added)
                {
                    iItemMasterID = null;
                    bResult = m_oDataAccess.CheckForExistingPartCode(sPartCode, iItemMasterID);
                }
            }
            return bResult;
        }

        /// <summary>
        /// Sets or clears the error text on the replacement part cell; the first failing check sets
        /// its message and returns. The text stays because CheckColumnValues reuses it, and
        /// ValidateData starts by checking the grid's error texts. Example: a row with ID 12 whose
        /// replacement is 12 gets the self-replacement message.
        /// </summary>
        private void ValidateReplacementItem(int rowIndex)
        {
            // Do not even bother validating unless the replacment items feature is enabled.
            if (!this.m_oDataAccess.SchedulerConfiguration.EnableReplacementParts) return;

            // Check to make sure a replacement item has been set.
            var replacementPartValue = dgvItemMasters[chReplacementItem.Index, rowIndex].Value;
            if (replacementPartValue == null || replacementPartValue == DBNull.Value || replacementPartValue.ToString() == string.Empty)
            {
                dgvItemMasters[chReplacementItem.Index, rowIndex].ErrorText = "A replacement part must be entered.";
                return;
            }

            // If there is an ID set then grab it to use in checking.
            string partID = string.Empty;
            // A new row may have no ID yet, leaving partID empty, so the self-replacement check
            // cannot match for it.
            var partIDObject = dgvItemMasters[chItemMasterID.Index, rowIndex].Value;
            if (partIDObject != null && partIDObject != DBNull.Value)
            {
                partID = partIDObject.ToString();
            }

            // Check the Item Master ID if it is filled in to make sure the part isn't being replaced by itself.
            // This is the only way to identify our part at this point.
            if (replacementPartValue.ToString().Equals(partID))
            {
                dgvItemMasters[chReplacementItem.Index, rowIndex].ErrorText = "The replacement part cannot be a replacement for itself.";
                return;
            }

            // Now make sure the part that is entered is a valid part, and not an obsolete part.
            if (HasObsoletePart(Convert.ToInt32(replacementPartValue.ToString())))
            {
                dgvItemMasters[chReplacementItem.Index, rowIndex].ErrorText = "The replacement part entered must not be an obsolete part.";
                return;
            }

            // If all things pass, then we clear any error text on the control which has no error.
            dgvItemMasters[chReplacementItem.Index, rowIndex].ErrorText = string.Empty;
        }

        /// <summary>
        /// Reports whether a loaded item master with this ID has an ObsoleteDate that is set and
        /// not later than now. Example: an ObsoleteDate of yesterday makes the part obsolete and
        /// one of tomorrow does not; an ID not in the table returns false.
        /// </summary>
        private bool HasObsoletePart(int partID)
        {
            var found = false;

            // Select the part from the dataset.
            var foundParts = m_dsTrackPoint.Tables[SharedConstants.ITEMMASTERS_TABLE].Select(string.Concat("ID = ", partID));

            // Check to see whether the part is obsolete.
            if (foundParts != null && foundParts.Length > 0)
            {
                foreach (var part in foundParts)
                {
                    if (part["ObsoleteDate"] != DBNull.Value && Convert.ToDateTime(part["ObsoleteDate"]) <= DateTime.Now)
                    {
                        found = true;
                        break;
                    }
                }
            }
            return found;
        }

        /// <summary>
        /// Called by the relation buttons before switching panels. It commits the panel open now
        /// and returns false if that panel rejected an edit. CheckOnClick has already checked the
        /// clicked button before Click runs, so that button is excluded from the tests. With no
        /// other panel open the result is true.
        /// </summary>
        private bool CheckForPanelValidation(ToolStripButton sender)
        {
            bool bValidationGood = true;

            if (tsbtnItemLocations.Checked && sender != tsbtnItemLocations)
            {
                itemLocationsControl1.CommitCurrentChanges();
                bValidationGood = !itemLocationsControl1.ValidationCancel;
            }
            else if (tsbtnVendorParts.Checked && sender != tsbtnVendorParts)
            {
                vendorPartLocationsControl1.CommitCurrentChanges();
                bValidationGood = !vendorPartLocationsControl1.ValidationCancel;
            }
            else if (tsbtnUnitsOfMeasure.Checked && sender != tsbtnUnitsOfMeasure)
            {
                unitsOfMeasureControl1.CommitCurrentChanges();
                bValidationGood = !unitsOfMeasureControl1.ValidationCancel;
            }
            else if (tsbtnStandardCosting.Checked && sender != tsbtnStandardCosting)
            {
                standardCostingControl1.CommitCurrentChanges();
                bValidationGood = !standardCostingControl1.ValidationCancel;
            }
            else if (tsbtnPartTreeInfo.Checked && sender != tsbtnPartTreeInfo)
            {
                paradigmPlusPartsControl1.CommitCurrentChanges();
                bValidationGood = !paradigmPlusPartsControl1.InvalidData;
            }

            return bValidationGood;
        }

        /// <summary>
        /// Runs only with inventory transfer requests enabled. It clears the request and kanban
        /// settings on every item location of the row's master when the part is manufactured with
        /// no manufactured type, or is neither manufactured nor purchased. Example: unchecking
        /// Purchase on a row with Manufactured false resets all of that master's locations.
        /// </summary>
        private void ClearAutoKanBan(int iRowIndex)
        {
            if (m_oDataAccess.SchedulerConfiguration.InventoryTransferRequest)
            {
                bool bManufactured = false;
                if (dgvItemMasters.Rows[iRowIndex].Cells[chManufactured.Index].Value != null && dgvItemMasters.Rows[iRowIndex].Cells[chManufactured.Index].Value != DBNull.Value)
                    bManufactured = (bool)dgvItemMasters.Rows[iRowIndex].Cells[chManufactured.Index].Value;

                bool bPurchase = false;
                if (dgvItemMasters.Rows[iRowIndex].Cells[chPurchase.Index].Value != null && dgvItemMasters.Rows[iRowIndex].Cells[chPurchase.Index].Value != DBNull.Value)
                    bPurchase = (bool)dgvItemMasters.Rows[iRowIndex].Cells[chPurchase.Index].Value;

                // -1 stands for no manufactured type. It is replaced only when Manufactured is
                // true and the type cell holds a value.
                ManufacturedType manufacturedType = (ManufacturedType)(-1);
                if (bManufactured)
                {
                    if (dgvItemMasters.Rows[iRowIndex].Cells[chManufacturedType.Index].Value != null
                        && dgvItemMasters.Rows[iRowIndex].Cells[chManufacturedType.Index].Value != DBNull.Value)
                        manufacturedType = (ManufacturedType)dgvItemMasters.Rows[iRowIndex].Cells[chManufacturedType.Index].Value;
                }

                // if part is manufactured but has no manufactured type
                // or
                // part is not a manufactured part and is not a purchase part then
                // clear out Kanban fields and BranchRequestSourceID fields

                if ((bManufactured && manufacturedType == (ManufacturedType)(-1)) || (!bManufactured && bPurchase == false))
                {
                    // get ItemLocations that need clean up

                    string strItemMasterID = dgvItemMasters.Rows[iRowIndex].Cells[chItemMasterID.Index].Value.ToString();
                    DataRow[] drs = m_dsTrackPoint.Tables[SharedConstants.ITEMLOCATIONS_TABLE].Select("ItemMasterID = " + strItemMasterID);
                    foreach (DataRow dr in drs)
                    {
                        // On each of these location rows the request method, source branch and
                        // trigger go back to null and the replenish and kanban quantities go to 0.
                        dr["InventoryRequestMethod"] = DBNull.Value;
                        dr["RequestSourceBranchID"] = DBNull.Value;
                        dr["ReplenishAmount"] = 0;
                        dr["KanBanMinQuantity"] = 0;
                        dr["KanBanMaxQuantity"] = 0;
                        dr["RequestTrigger"] = DBNull.Value;
                    }
                }
            }
        }

        #region ItemMasters Grid Event Handlers
        /// <summary>
        /// Builds a message from the column header, the row's part code and the cell's value, using
        /// "Not Available" when there is none. The message is shown in the ErrorHandler dialog,
        /// which is disposed once closed.
        /// </summary>
        private void dgvItemMasters_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            // We are going to throw up the message box that we are getting an error from the possibility of making bad code for data
            // this will occur when we are clicking on another control on the dialog (OK or Cancel button), normal behavior will occur
            // but the error information will still be processed.

            if (e.Exception != null)
            {
                string strInvalidColumnName = "";
                if (dgvItemMasters.Columns != null && dgvItemMasters.Columns.Count >= e.ColumnIndex)
                    strInvalidColumnName = dgvItemMasters.Columns[e.ColumnIndex].HeaderText;
                string strPartNumber = "";
                if (dgvItemMasters.Rows != null && dgvItemMasters.Rows.Count >= e.RowIndex && dgvItemMasters.Rows[e.RowIndex].Cells[chCode.Index].Value != null
                    && dgvItemMasters.Rows[e.RowIndex].Cells[chCode.Index].Value != DBNull.Value)
                    strPartNumber = dgvItemMasters.Rows[e.RowIndex].Cells[chCode.Index].Value.ToString();
                string strInvalidValue = "";

                if (dgvItemMasters.Rows != null && dgvItemMasters.Rows.Count >= e.RowIndex && dgvItemMasters.Rows[e.RowIndex].Cells[e.ColumnIndex].Value != null
                    && dgvItemMasters.Rows[e.RowIndex].Cells[e.ColumnIndex].Value != DBNull.Value)
                    strInvalidValue = dgvItemMasters.Rows[e.RowIndex].Cells[e.ColumnIndex].Value.ToString();
                else
                    strInvalidValue = "Not Available";
                ErrorHandler errorHandler = new ZALDETIA.Errorhandler.ErrorHandler(new Exception("The " + strInvalidColumnName + " column has an error for part code: \"" + strPartNumber + "\" invalid value: \"" + strInvalidValue + "\""));
                errorHandler.ShowDialog();
                errorHandler.Dispose();
            }
        }

        /// <summary>
        /// Runs the column checks each time a cell is formatted, so error icons follow the
        /// displayed values. Negative indexes belong to header cells and are skipped.
        /// </summary>
        private void dgvItemMasters_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            if (e.ColumnIndex >= 0 && e.RowIndex >= 0)
            {
                CheckColumnValues(e.RowIndex, e.ColumnIndex, e.Value);
                SharedFunctions.FormatModifiedRows(dgvItemMasters, e.RowIndex);
            }
        }

        /// <summary>
        /// Only the twelve numeric columns block the edit. A failing value there shows a message,
        /// sets e.Cancel so focus stays in the cell, and raises ValidationCancel. Other failures,
        /// such as an empty code or group, only leave error text. For the code column, the
        /// duplicate check then sets or clears its message without cancelling.
        /// </summary>
        private void dgvItemMasters_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            // Cleared first, so an earlier rejection does not linger once a later edit passes.
            ValidationCancel = false;
            // do numeric checks on value columns
            if (!CheckColumnValues(e.RowIndex, e.ColumnIndex, e.FormattedValue))
            {
                if (e.ColumnIndex == chCost.Index || e.ColumnIndex == chPurchaseLeadTime.Index || e.ColumnIndex == chResellPrice.Index ||
                    e.ColumnIndex == chResellLeadTime.Index || e.ColumnIndex == chLength.Index || e.ColumnIndex == chWasteFactor.Index ||
                    e.ColumnIndex == chWeight.Index || e.ColumnIndex == chVolume.Index || e.ColumnIndex == chMaterialCost.Index ||
                    e.ColumnIndex == chLaborCost.Index || e.ColumnIndex == chOverheadCost.Index || e.ColumnIndex == chOverheadPercentage.Index)
                {
                    MessageBox.Show("Please enter a properly formatted numeric value.", SharedConstants.MESSAGE_BOX_TITLE, MessageBoxButtons.OK);
                    e.Cancel = true;
                    ValidationCancel = true;
                    return;
                }
            }
            // check for existing part code
            if (e.ColumnIndex == chCode.Index)
            {
                // FormattedValue is the text being entered, so the check sees the new code before
                // it reaches the table.
                if (CheckForExistingPartCode(e.RowIndex, e.FormattedValue.ToString()))
                {
                    dgvItemMasters.Rows[e.RowIndex].Cells[e.ColumnIndex].ErrorText = "This part code already exists. Please select a new code.";
                    return;
                }
                else
                    dgvItemMasters.Rows[e.RowIndex].Cells[e.ColumnIndex].ErrorText = "";
            }
        }

        /// <summary>
        /// Applies cross-field rules after a cell value changes. Setting other cells here raises
        /// this event again for those columns, so the rules chain. For example, checking Special
        /// Order clears Manufactured, whose handler clears kanban settings and locks Manufactured
        /// Type. It then sets Purchase, whose handler sets Manufactured to false. The ReadOnly
        /// flags set here are per cell and apply only to that row.
        /// </summary>
        private void dgvItemMasters_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex >= 0 && e.ColumnIndex >= 0 && dgvItemMasters.Rows[e.RowIndex].Cells[e.ColumnIndex].Value != null)
            {
                bool bColumnValue = false;

                // if purchase is set to true the part cannot be manufactured;
                // if purchase is set to false clear out the kanban settings if need be.
                if (e.ColumnIndex == chPurchase.Index)
                {
                    bColumnValue = (bool)dgvItemMasters.Rows[e.RowIndex].Cells[e.ColumnIndex].Value;
                    if (bColumnValue == true)
                        dgvItemMasters.Rows[e.RowIndex].Cells[chManufactured.Index].Value = false;
                    else
                        // clear out fields if need be
                        ClearAutoKanBan(e.RowIndex);
                }
                else if (e.ColumnIndex == chSpecialOrder.Index)
                {
                    bColumnValue = (bool)dgvItemMasters.Rows[e.RowIndex].Cells[e.ColumnIndex].Value;
                    if (bColumnValue == true)
                    {
                        // if a special order is desired, we need purchase and resell to be true, clear out assembled, default it back to purchase and clear out kanban settings
                        // we don't set resell to true here, it is inferred
                        dgvItemMasters.Rows[e.RowIndex].Cells[chManufactured.Index].Value = false;
                        dgvItemMasters.Rows[e.RowIndex].Cells[chPurchase.Index].Value = true;
                        ClearAutoKanBan(e.RowIndex);
                    }
                }
                else if (e.ColumnIndex == chManufactured.Index)
                {
                    bColumnValue = (bool)dgvItemMasters.Rows[e.RowIndex].Cells[e.ColumnIndex].Value;
                    if (bColumnValue == true)
                    {
                        dgvItemMasters.Rows[e.RowIndex].Cells[chSpecialOrder.Index].Value = false;
                        dgvItemMasters.Rows[e.RowIndex].Cells[chPurchase.Index].Value = false;
                        dgvItemMasters.Rows[e.RowIndex].Cells[chManufacturedType.Index].ReadOnly = false;
                        // Manufactured Type becomes editable; CellBeginEdit then limits its
                        // choices to entries with a TypeValue.
                        dgvItemMasters.Rows[e.RowIndex].Cells[chManufacturedType.Index].Value = false;
                    }
                    else
                    {
                        // clear out fields if need be

                        ClearAutoKanBan(e.RowIndex);

                        dgvItemMasters.Rows[e.RowIndex].Cells[chManufacturedType.Index].ReadOnly = true;
                        dgvItemMasters.Rows[e.RowIndex].Cells[chManufacturedType.Index].Value = DBNull.Value;
                    }
                }
                else if (e.ColumnIndex == chCostMethod.Index)
                {
                    // The four cost methods listed fix material cost at 0 and lock the cell; any
                    // other method unlocks it.
                    CostMethods eCostMethod = (CostMethods)Convert.ToInt32(dgvItemMasters.Rows[e.RowIndex].Cells[e.ColumnIndex].Value);
                    if (eCostMethod == CostMethods.FIFO || eCostMethod == CostMethods.LIFO || eCostMethod == CostMethods.Standard || eCostMethod == CostMethods.WeightedAverage)
                    {
                        dgvItemMasters.Rows[e.RowIndex].Cells[chMaterialCost.Index].Value = 0;
                        dgvItemMasters.Rows[e.RowIndex].Cells[chMaterialCost.Index].ReadOnly = true;
                    }
                    else
                        dgvItemMasters.Rows[e.RowIndex].Cells[chMaterialCost.Index].ReadOnly = false;
                }
                else if (e.ColumnIndex == chCategory.Index)
                {
                    // check to see if a new category has been added
                    object o = dgvItemMasters.Rows[e.RowIndex].Cells[e.ColumnIndex].Value;
                    // A non-empty category missing from the filter combo's table triggers a
                    // rebuild of that list, and the previous selection is restored if one was set.
                    if (o != null && o != DBNull.Value && o.ToString() != "")
                    {
                        string sCategory = dgvItemMasters.Rows[e.RowIndex].Cells[e.ColumnIndex].Value.ToString();

                        // The combo's source is the BindingSource from RetrieveCategoryView
                        // wrapping a DataView, so this cast chain reaches the category table it
                        // built.
                        DataRow[] drs = ((DataView)((BindingSource)tscboCategory.ComboBox.DataSource).DataSource).Table.Select("Category = '" + sCategory.Replace("'", "''") + "'");
                        if (drs == null || drs.Length == 0)
                        {
                            //add new category to the combobox and set to previous category
                            string sCurrentSelectedValue = null;
                            if (tscboCategory.ComboBox.SelectedValue != null)
                                sCurrentSelectedValue = tscboCategory.ComboBox.SelectedValue.ToString();

                            m_RetrievingCategories = true;
                            tscboCategory.ComboBox.DataSource = RetrieveCategoryView();
                            m_RetrievingCategories = false;

                            // set the combobox back to its original choice if it existed
                            if (sCurrentSelectedValue != null)
                                tscboCategory.ComboBox.SelectedValue = sCurrentSelectedValue;
                        }
                    }
                }
                else if (e.ColumnIndex == chObsoleteDate.Index || e.ColumnIndex == chReplacementItem.Index)
                {
                    // When the obsolete date is changed, we need to check to see if a date was set or not. If it was
                    // set then we enable the replacent part column. If it is not set then we disable the replacement
                    // part column and clear out the cell value.
                    var cellValue = dgvItemMasters.Rows[e.RowIndex].Cells[e.ColumnIndex].Value;
                    // The value tested is that of whichever of the two cells changed. A value
                    // makes the replacement cell editable and runs ValidateReplacementItem; no
                    // value resets the replacement cell to DBNull and locks it.
                    if (cellValue != null && cellValue != DBNull.Value && cellValue.ToString() != string.Empty)
                    {
                        dgvItemMasters.Rows[e.RowIndex].Cells[chReplacementItem.Index].ReadOnly = false;

                        // Since we have a bit more into going over validation and we need to always use the code over the ID
                        // since it is possible that a whole new part entry is being entered from a batch entry grid state, we are going
                        // to run validation stuff here.
                        this.ValidateReplacementItem(e.RowIndex);

                    }
                    else
                    {
                        // set the value to DBNull.Value because dropping the datetime in the cell via batch entry leaves  behind a blank
                        // string.
                        dgvItemMasters.Rows[e.RowIndex].Cells[chReplacementItem.Index].Value = DBNull.Value;
                        dgvItemMasters.Rows[e.RowIndex].Cells[chReplacementItem.Index].ReadOnly = true;
                    }
                }
            }
        }

        /// <summary>
        /// Checkbox edits are normally committed only when the cell is left. Committing on the
        /// dirty notice makes CellValueChanged fire on the click itself, so the rules above take
        /// effect at once for these five columns.
        /// </summary>
        private void dgvItemMasters_CurrentCellDirtyStateChanged(object sender, EventArgs e)
        {
            int iColumnIndex = dgvItemMasters.CurrentCell.ColumnIndex;

            // allow boolean cells to be dirty committed
            if (iColumnIndex == chIsDeleted.Index || iColumnIndex == chResell.Index || iColumnIndex == chPurchase.Index ||
                iColumnIndex == chSpecialOrder.Index || iColumnIndex == chManufactured.Index)
                dgvItemMasters.CommitEdit(DataGridViewDataErrorContexts.Commit);
        }

        /// <summary>
        /// Rows not in the Added or Detached state are not removed. Instead IsDeleted is set, the
        /// deletion is cancelled and the edit committed, so the row stays in the table with its
        /// flag set. Rows still Added are deleted normally.
        /// </summary>
        private void dgvItemMasters_UserDeletingRow(object sender, DataGridViewRowCancelEventArgs e)
        {
            // Get current row and check to see if new before deletion or set record to deleted
            DataRowView drv = (DataRowView)e.Row.DataBoundItem;
            if (drv.Row.RowState != DataRowState.Added && drv.Row.RowState != DataRowState.Detached)
            {
                e.Row.Cells[chIsDeleted.Index].Value = true;
                e.Cancel = true;
                CommitCurrentChanges();
            }
        }

        /// <summary>
        /// Applies the same locks as CellValueChanged when an edit starts, because ReadOnly is per
        /// cell and may not be set on rows whose values were never changed in the grid. Material
        /// cost is locked under the four fixed cost methods, Manufactured Type unless Manufactured
        /// is checked, and the replacement part unless an obsolete date is set. Cancelling here
        /// stops the edit before the editor opens.
        /// </summary>
        private void dgvItemMasters_CellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
            if (e.ColumnIndex == chMaterialCost.Index)
            {
                CostMethods eCostMethod = (CostMethods)Convert.ToInt32(dgvItemMasters.Rows[e.RowIndex].Cells[chCostMethod.Index].Value);

                if (eCostMethod == CostMethods.FIFO || eCostMethod == CostMethods.LIFO || eCostMethod == CostMethods.Standard || eCostMethod == CostMethods.WeightedAverage)
                {
                    dgvItemMasters.Rows[e.RowIndex].Cells[chMaterialCost.Index].Value = 0;
                    dgvItemMasters.Rows[e.RowIndex].Cells[chMaterialCost.Index].ReadOnly = true;
                    e.Cancel = true;
                }
                else
                    dgvItemMasters.Rows[e.RowIndex].Cells[chMaterialCost.Index].ReadOnly = false;
            }
            else if (e.ColumnIndex == chManufacturedType.Index)
            {
                bool bManufactured = false;
                if (dgvItemMasters.Rows[e.RowIndex].Cells[chManufactured.Index].Value != null && dgvItemMasters.Rows[e.RowIndex].Cells[chManufactured.Index].Value != DBNull.Value)
                    bManufactured = (bool)dgvItemMasters.Rows[e.RowIndex].Cells[chManufactured.Index].Value;

                if (bManufactured)
                {
                    dgvItemMasters.Rows[e.RowIndex].Cells[chManufacturedType.Index].ReadOnly = false;

                    // The filtered view is swapped into this one cell, so only that cell's list
                    // drops the entry with no TypeValue while it is edited.
                    m_bsManufacturedTypeFiltered.Filter = "TypeValue IS NOT NULL";
                    DataGridViewComboBoxCell cb = (DataGridViewComboBoxCell)dgvItemMasters[e.ColumnIndex, e.RowIndex];
                    cb.DataSource = m_bsManufacturedTypeFiltered;
                }
                else
                {
                    dgvItemMasters.Rows[e.RowIndex].Cells[chManufacturedType.Index].Value = DBNull.Value;
                    dgvItemMasters.Rows[e.RowIndex].Cells[chManufacturedType.Index].ReadOnly = true;
                    e.Cancel = true;
                }
            }
            else if (e.ColumnIndex == chReplacementItem.Index)
            {
                var obsoleteDate = dgvItemMasters.Rows[e.RowIndex].Cells[chObsoleteDate.Index].Value;
                if (obsoleteDate != null && obsoleteDate != DBNull.Value && obsoleteDate.ToString() != string.Empty)
                {
                    dgvItemMasters.Rows[e.RowIndex].Cells[chReplacementItem.Index].ReadOnly = false;
                }
                else
                {
                    // Any leftover non-null value, such as a blank string, is reset to DBNull
                    // before the cell is locked.
                    if (dgvItemMasters.Rows[e.RowIndex].Cells[chReplacementItem.Index].Value != DBNull.Value)
                    {
                        // fix blank value if necessary.
                        dgvItemMasters.Rows[e.RowIndex].Cells[chReplacementItem.Index].Value = DBNull.Value;
                    }
                    dgvItemMasters.Rows[e.RowIndex].Cells[chReplacementItem.Index].ReadOnly = true;
                    e.Cancel = true;
                }
            }
        }

        /// <summary>
        /// Puts the unfiltered list back on the Manufactured Type cell and clears the filter, so
        /// the next edit starts from the full list and any stored value can be shown.
        /// </summary>
        private void dgvItemMasters_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            if (e.ColumnIndex == chManufacturedType.Index)
            {
                DataGridViewComboBoxCell cb = (DataGridViewComboBoxCell)dgvItemMasters[e.ColumnIndex, e.RowIndex];
                cb.DataSource = m_bsManufacturedTypeUnfiltered;
                m_bsManufacturedTypeFiltered.RemoveFilter();
            }
        }
        #endregion

        #region Filter Event Handlers
        /// <summary>
        /// Each filter control change reapplies every filter, which also commits pending edits.
        /// </summary>
        private void tscboGroup_SelectedIndexChanged(object sender, EventArgs e)
        {
            SetItemMasterFilters();
        }

        private void tscboCategory_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Skipped while the category list is being rebuilt.
            if (!m_RetrievingCategories)
                SetItemMasterFilters();
        }

        private void tsbtnShowDeleted_Click(object sender, EventArgs e)
        {
            SetItemMasterFilters();
        }

        /// <summary>
        /// Runs on every keystroke in the code box, so the view narrows as the prefix is typed.
        /// </summary>
        private void tstxtCode_TextChanged(object sender, EventArgs e)
        {
            SetItemMasterFilters();
        }
        #endregion

        #region ItemMaster Relations Event Handlers
        /// <summary>
        /// CheckOnClick has already flipped Checked. If the button is now checked, the open panel
        /// is validated first. On success the other buttons are unchecked, the pane opens and only
        /// the item locations panel is shown, filling it. On failure the button is unchecked again
        /// and the open panel stays. Unchecking the button collapses the pane.
        /// </summary>
        private void tsbtnItemLocations_Click(object sender, EventArgs e)
        {
            if (tsbtnItemLocations.Checked)
            {
                if (CheckForPanelValidation(tsbtnItemLocations))
                {
                    tsbtnVendorParts.Checked = false;
                    tsbtnUnitsOfMeasure.Checked = false;
                    tsbtnStandardCosting.Checked = false;
                    tsbtnPartTreeInfo.Checked = false;
                    splitItemMastersLocations.Panel2Collapsed = false;
                    pnlItemLocations.Visible = true;
                    pnlItemLocations.Dock = DockStyle.Fill;
                    pnlVendorParts.Visible = false;
                    pnlUnitsOfMeasure.Visible = false;
                    pnlStandardCosting.Visible = false;
                    pnlParadigmPlusParts.Visible = false;
                }
                else
                    tsbtnItemLocations.Checked = false;
            }
            else
                splitItemMastersLocations.Panel2Collapsed = true;
        }

        /// <summary>
        /// Same switching as item locations, showing the vendor parts panel.
        /// </summary>
        private void tsbtnVendorParts_Click(object sender, EventArgs e)
        {
            if (tsbtnVendorParts.Checked)
            {
                if (CheckForPanelValidation(tsbtnVendorParts))
                {
                    tsbtnItemLocations.Checked = false;
                    tsbtnUnitsOfMeasure.Checked = false;
                    tsbtnStandardCosting.Checked = false;
                    tsbtnPartTreeInfo.Checked = false;
                    splitItemMastersLocations.Panel2Collapsed = false;
                    pnlItemLocations.Visible = false;
                    pnlVendorParts.Visible = true;
                    pnlVendorParts.Dock = DockStyle.Fill;
                    pnlUnitsOfMeasure.Visible = false;
                    pnlStandardCosting.Visible = false;
                    pnlParadigmPlusParts.Visible = false;
                }
                else
                    tsbtnVendorParts.Checked = false;
            }
            else
                splitItemMastersLocations.Panel2Collapsed = true;
        }

        /// <summary>
        /// Same switching, showing the units of measure panel.
        /// </summary>
        private void tsbtnUnitsOfMeasure_Click(object sender, EventArgs e)
        {
            if (tsbtnUnitsOfMeasure.Checked)
            {
                if (CheckForPanelValidation(tsbtnUnitsOfMeasure))
                {
                    tsbtnVendorParts.Checked = false;
                    tsbtnItemLocations.Checked = false;
                    tsbtnStandardCosting.Checked = false;
                    tsbtnPartTreeInfo.Checked = false;
                    splitItemMastersLocations.Panel2Collapsed = false;
                    pnlItemLocations.Visible = false;
                    pnlVendorParts.Visible = false;
                    pnlUnitsOfMeasure.Visible = true;
                    pnlUnitsOfMeasure.Dock = DockStyle.Fill;
                    pnlStandardCosting.Visible = false;
                    pnlParadigmPlusParts.Visible = false;
                }
                else
                    tsbtnUnitsOfMeasure.Checked = false;
            }
            else
                splitItemMastersLocations.Panel2Collapsed = true;
        }

        /// <summary>
        /// Same switching, showing the standard costing panel.
        /// </summary>
        private void tsbtnStandardCosting_Click(object sender, EventArgs e)
        {
            if (tsbtnStandardCosting.Checked)
            {
                if (CheckForPanelValidation(tsbtnStandardCosting))
                {
                    tsbtnVendorParts.Checked = false;
                    tsbtnUnitsOfMeasure.Checked = false;
                    tsbtnItemLocations.Checked = false;
                    tsbtnPartTreeInfo.Checked = false;
                    splitItemMastersLocations.Panel2Collapsed = false;
                    pnlItemLocations.Visible = false;
                    pnlVendorParts.Visible = false;
                    pnlUnitsOfMeasure.Visible = false;
                    pnlStandardCosting.Visible = true;
                    pnlStandardCosting.Dock = DockStyle.Fill;
                    pnlParadigmPlusParts.Visible = false;
                }
                else
                    tsbtnStandardCosting.Checked = false;
            }
            else
                splitItemMastersLocations.Panel2Collapsed = true;
        }

        /// <summary>
        /// Unlike the other relation buttons, this one switches without calling
        /// CheckForPanelValidation, so the panel being left is not committed or checked first.
        /// </summary>
        private void tsbtnPartTreeInfo_Click(object sender, EventArgs e)
        {
            if (tsbtnPartTreeInfo.Checked)
            {
                tsbtnStandardCosting.Checked = false;
                tsbtnVendorParts.Checked = false;
                tsbtnUnitsOfMeasure.Checked = false;
                tsbtnItemLocations.Checked = false;
                splitItemMastersLocations.Panel2Collapsed = false;
                pnlItemLocations.Visible = false;
                pnlVendorParts.Visible = false;
                pnlUnitsOfMeasure.Visible = false;
                pnlStandardCosting.Visible = false;
                pnlParadigmPlusParts.Visible = true;
                pnlParadigmPlusParts.Dock = DockStyle.Fill;
            }
            else
                splitItemMastersLocations.Panel2Collapsed = true;
        }
        #endregion

        #region Button Event Handlers
        /// <summary>
        /// Shared by the toolbar button and the context menu item; it copies the grid selection.
        /// </summary>
        private void tsbtnCopy_Click(object sender, EventArgs e)
        {
            SharedFunctions.CopyFromDataGrid(dgvItemMasters);
        }

        private void tsbtnPaste_Click(object sender, EventArgs e)
        {
            // Pasting goes through SharedFunctions, which receives the underlying item masters
            // table alongside the grid.
            SharedFunctions.PasteToDataGrid(dgvItemMasters, m_dsTrackPoint.Tables[SharedConstants.ITEMMASTERS_TABLE]);
        }

        private void tsbtnSelectAll_Click(object sender, EventArgs e)
        {
            dgvItemMasters.SelectAll();
        }

        /// <summary>
        /// Acts on the first visible panel in this order; paste and select all below use the same
        /// order.
        /// </summary>
        private void tsbtnBottomCopy_Click(object sender, EventArgs e)
        {
            if (pnlItemLocations.Visible)
                itemLocationsControl1.CopySelected();
            else if (pnlVendorParts.Visible)
                vendorPartLocationsControl1.CopySelected();
            else if (pnlUnitsOfMeasure.Visible)
                unitsOfMeasureControl1.CopySelected();
            else if (pnlStandardCosting.Visible)
                standardCostingControl1.CopySelected();
            else if (pnlParadigmPlusParts.Visible)
                paradigmPlusPartsControl1.CopySelected();
        }

        private void tsbtnBottomPaste_Click(object sender, EventArgs e)
        {
            if (pnlItemLocations.Visible)
                itemLocationsControl1.PasteToGrid();
            else if (pnlVendorParts.Visible)
                vendorPartLocationsControl1.PasteToGrid();
            else if (pnlUnitsOfMeasure.Visible)
                unitsOfMeasureControl1.PasteToGrid();
            else if (pnlStandardCosting.Visible)
                standardCostingControl1.PasteToGrid();
            else if (pnlParadigmPlusParts.Visible)
                paradigmPlusPartsControl1.PasteToGrid();
        }

        private void tsbtnBottomSelectAll_Click(object sender, EventArgs e)
        {
            if (pnlItemLocations.Visible)
                itemLocationsControl1.SelectAll();
            else if (pnlVendorParts.Visible)
                vendorPartLocationsControl1.SelectAll();
            else if (pnlUnitsOfMeasure.Visible)
                unitsOfMeasureControl1.SelectAll();
            else if (pnlStandardCosting.Visible)
                standardCostingControl1.SelectAll();
            else if (pnlParadigmPlusParts.Visible)
                paradigmPlusPartsControl1.SelectAll();
        }
        #endregion

        #region Dataset Event Handlers
        /// <summary>
        /// Fills every new item master row with defaults, writing through each grid column's
        /// DataPropertyName; enum-backed columns get byte values. Obsolete date and replacement
        /// part start as null, which keeps the replacement cell locked until a date is entered.
        /// </summary>
        private void ItemMastersControl_TableNewRow(object sender, DataTableNewRowEventArgs e)
        {
            e.Row[chCode.DataPropertyName] = "";
            e.Row[chGroup.DataPropertyName] = 0;
            e.Row[chCategory.DataPropertyName] = "";
            e.Row[chItemType.DataPropertyName] = Convert.ToByte(ItemTypes.Hardware);
            e.Row[chDescription.DataPropertyName] = "";
            e.Row[chUOM.DataPropertyName] = "";
            e.Row[chResellUOM.DataPropertyName] = "";
            e.Row[chPurchaseUOM.DataPropertyName] = "";
            e.Row[chCostMethod.DataPropertyName] = Convert.ToByte(default(CostMethods));
            e.Row[chCost.DataPropertyName] = 0;
            e.Row[chPurchaseCost.DataPropertyName] = 0;
            e.Row[chOnHandQty.DataPropertyName] = 0;
            e.Row[chOrderedQty.DataPropertyName] = 0;
            e.Row[chAllocatedQty.DataPropertyName] = 0;
            e.Row[chReorderPoint.DataPropertyName] = 0;
            e.Row[chUsagePerWeek.DataPropertyName] = 0;
            e.Row[chPurchaseLeadTime.DataPropertyName] = 0;
            e.Row[chSalesTax.DataPropertyName] = 0;
            e.Row[chPurchaseTax.DataPropertyName] = 0;
            e.Row[chPerpetual.DataPropertyName] = 0;
            e.Row[chResell.DataPropertyName] = 0;
            e.Row[chPurchase.DataPropertyName] = 0;
            e.Row[chSpecialOrder.DataPropertyName] = 0;
            e.Row[chResellPrice.DataPropertyName] = 0;
            e.Row[chResellLeadTime.DataPropertyName] = 0;
            e.Row[chQuantityCanHaveDecimal.DataPropertyName] = 0;
            e.Row[chLength.DataPropertyName] = 0;
            e.Row[chWasteFactor.DataPropertyName] = 0;
            e.Row[chField1.DataPropertyName] = "";
            e.Row[chField2.DataPropertyName] = "";
            e.Row[chWeight.DataPropertyName] = 0;
            e.Row[chVolume.DataPropertyName] = 0;
            e.Row[chHasOwner.DataPropertyName] = 0;
            e.Row[chOwnerName.DataPropertyName] = "";
            e.Row[chPurchaseDescription1.DataPropertyName] = "";
            e.Row[chPurchaseDescription2.DataPropertyName] = "";
            e.Row[chPlanner.DataPropertyName] = "";
            e.Row[chClass.DataPropertyName] = "";
            e.Row[chAvailableQuantity.DataPropertyName] = 0;
            e.Row[chWIPQuantity.DataPropertyName] = 0;
            e.Row[chCommittedQuantity.DataPropertyName] = 0;
            e.Row[chReceivedQuantity.DataPropertyName] = 0;
            e.Row[chInventoryMethod.DataPropertyName] = Convert.ToByte(InventoryMethods.Batch);
            e.Row[chMultiLevelBOM.DataPropertyName] = "";
            e.Row[chIsDeleted.DataPropertyName] = 0;
            e.Row[chManufactured.DataPropertyName] = 0;
            e.Row[chReorderPointQty.DataPropertyName] = 0;
            e.Row[chMaterialCost.DataPropertyName] = 0;
            e.Row[chLaborCost.DataPropertyName] = 0;
            e.Row[chOverheadCost.DataPropertyName] = 0;
            e.Row[chOverheadPercentage.DataPropertyName] = 0;
            e.Row[chOverheadMethod.DataPropertyName] = Convert.ToByte(OverheadMethod.PercentageOfMaterial);
            e.Row[chInternal.DataPropertyName] = 0;
            e.Row[chAutoGenerated.DataPropertyName] = 0;
            e.Row[chBoneyard.DataPropertyName] = 0;
            e.Row[chLotStockDepletionType.DataPropertyName] = Convert.ToByte(LotStockDepletionType.FIFO);
            e.Row[chObsoleteDate.DataPropertyName] = DBNull.Value;
            e.Row[chReplacementItem.DataPropertyName] = DBNull.Value;
        }

        /// <summary>
        /// When a part-tree connection exists and the changed row is not Unchanged, pushes the
        /// master's values into each related part-tree row through the data access object. Rows
        /// made Unchanged, for example by AcceptChanges, are skipped.
        /// </summary>
        private void ItemMastersControl_RowChanged(object sender, DataRowChangeEventArgs e)
        {
            #region paradigmplusparts
            if (m_oDataAccess.HasParadigmPlusPartsConnection && e.Row.RowState != DataRowState.Unchanged)
            {
                // Child rows are found through the relation named by
                // ITEMMASTERS_TO_PARADIGMPLUSPARTS_PARTS_RELATION, and the loop runs over a cloned
                // array.
                DataRow[] drs = (DataRow[])e.Row.GetChildRows(SharedConstants.ITEMMASTERS_TO_PARADIGMPLUSPARTS_PARTS_RELATION).Clone();
                if (drs != null)
                {
                    for (int iRowIndex = 0; iRowIndex < drs.Length; iRowIndex++)
                    {
                        DataRow drChild = drs[iRowIndex];
                        // drChild is a local variable, so a row the ref call hands back replaces
                        // only the local, not the array entry.
                        m_oDataAccess.UpdateParadigmPlusPartFromItemMaster(ref drChild, m_dsTrackPoint, false);
                    }
                }
            }
            #endregion
        }
        #endregion

        /// <summary>
        /// Unhooks the table handlers so the shared DataSet no longer calls into this control. It
        /// then disposes the designer components and also the data access object given to
        /// Initialize, so that object is not usable after this control is disposed.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (m_dsTrackPoint != null)
            {
                // A new delegate instance removes the earlier one, because delegates compare equal
                // by target and method.
                m_dsTrackPoint.Tables[SharedConstants.ITEMMASTERS_TABLE].TableNewRow -= new DataTableNewRowEventHandler(ItemMastersControl_TableNewRow);
                m_dsTrackPoint.Tables[SharedConstants.ITEMMASTERS_TABLE].RowChanged -= new DataRowChangeEventHandler(ItemMastersControl_RowChanged);
            }

            if (disposing && (components != null))
            {
                components.Dispose();
            }

            if (m_oDataAccess != null)
            {
                m_oDataAccess.Dispose();
            }

            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ItemMastersControl));
            this.tsContainerItemMasters = new System.Windows.Forms.ToolStripContainer();
            this.tsItemMasterRelations = new System.Windows.Forms.ToolStrip();
            this.tsbtnItemLocations = new System.Windows.Forms.ToolStripButton();
            this.tsbtnVendorParts = new System.Windows.Forms.ToolStripButton();
            this.tsbtnUnitsOfMeasure = new System.Windows.Forms.ToolStripButton();
            this.tsbtnStandardCosting = new System.Windows.Forms.ToolStripButton();
            this.tsbtnPartTreeInfo = new System.Windows.Forms.ToolStripButton();
            this.splitItemMastersLocations = new System.Windows.Forms.SplitContainer();
            this.dgvItemMasters = new System.Windows.Forms.DataGridView();
            this.chCode = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chItemMasterID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chGroup = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.chCategory = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chIsDeleted = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.chDescription = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chPurchaseDescription1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chPurchaseDescription2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chItemType = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.chCost = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chCostMethod = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.chMaterialCost = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chLaborCost = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chOverheadCost = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chOverheadPercentage = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chOverheadMethod = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.chResell = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.chResellPrice = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chQuantityCanHaveDecimal = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.chResellLeadTime = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chDiscount = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.chPurchase = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.chSpecialOrder = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.chManufactured = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.chManufacturedType = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.chInventoryMethod = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.chPerpetual = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.chHasOwner = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.chOwnerName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chWasteFactor = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chField1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chField2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chPlanner = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chTaxable = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.chInternal = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.chPurchaseLeadTime = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chWeight = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chLength = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chVolume = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chClass = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chLotStockDepletionType = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.chBrandID = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.chResellUOM = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chUOM = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chPurchaseUOM = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chRUOMConvFactor = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.PUOMConvFactor = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chPurchaseCost = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chOnHandQty = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chOrderedQty = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chAllocatedQty = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chAvailableQuantity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chCommittedQuantity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chReceivedQuantity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chWIPQuantity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chReorderPoint = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chUsagePerWeek = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chSalesTax = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chPurchaseTax = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chReorderPointQty = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chMaxOrderQuantity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chAutoGenerated = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.chBoneyardConfigurationHashesID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chUnitDrawing = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chBoneyard = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.chMultiLevelBOM = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chObsoleteDate = new ZALDETIA.CommonLibrary.CalendarColumn();
            this.chReplacementItem = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.cmsItemMasters = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsmnuCopy = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmnuPaste = new System.Windows.Forms.ToolStripMenuItem();
            this.tsContainerBottom = new System.Windows.Forms.ToolStripContainer();
            this.pnlParadigmPlusParts = new System.Windows.Forms.Panel();
            this.cmsBottom = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsmnuBottomCopy = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmnuBottomPaste = new System.Windows.Forms.ToolStripMenuItem();
            this.pnlStandardCosting = new System.Windows.Forms.Panel();
            this.pnlUnitsOfMeasure = new System.Windows.Forms.Panel();
            this.pnlVendorParts = new System.Windows.Forms.Panel();
            this.pnlItemLocations = new System.Windows.Forms.Panel();
            this.tsBottom = new System.Windows.Forms.ToolStrip();
            this.tsbtnBottomCopy = new System.Windows.Forms.ToolStripButton();
            this.tsbtnBottomPaste = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.tsbtnBottomSelectAll = new System.Windows.Forms.ToolStripButton();
            this.tsItemMasters = new System.Windows.Forms.ToolStrip();
            this.tsbtnCopy = new System.Windows.Forms.ToolStripButton();
            this.tsbtnPaste = new System.Windows.Forms.ToolStripButton();
            this.tssepPaste = new System.Windows.Forms.ToolStripSeparator();
            this.tsbtnSelectAll = new System.Windows.Forms.ToolStripButton();
            this.tsFilters = new System.Windows.Forms.ToolStrip();
            this.tslblFilters = new System.Windows.Forms.ToolStripLabel();
            this.tssepFilters = new System.Windows.Forms.ToolStripSeparator();
            this.tslblGroup = new System.Windows.Forms.ToolStripLabel();
            this.tscboGroup = new System.Windows.Forms.ToolStripComboBox();
            this.tslblCategory = new System.Windows.Forms.ToolStripLabel();
            this.tscboCategory = new System.Windows.Forms.ToolStripComboBox();
            this.tslblCode = new System.Windows.Forms.ToolStripLabel();
            this.tstxtCode = new System.Windows.Forms.ToolStripTextBox();
            this.tsbtnShowDeleted = new System.Windows.Forms.ToolStripButton();
            this.paradigmPlusPartsControl1 = new TrackPointMaintenance.ParadigmPlusPartsControl();
            this.standardCostingControl1 = new TrackPointMaintenance.StandardCostingControl();
            this.unitsOfMeasureControl1 = new TrackPointMaintenance.UnitsOfMeasureControl();
            this.vendorPartLocationsControl1 = new TrackPointMaintenance.VendorPartLocationsControl();
            this.itemLocationsControl1 = new TrackPointMaintenance.ItemLocationsControl();
            this.tsContainerItemMasters.BottomToolStripPanel.SuspendLayout();
            this.tsContainerItemMasters.ContentPanel.SuspendLayout();
            this.tsContainerItemMasters.TopToolStripPanel.SuspendLayout();
            this.tsContainerItemMasters.SuspendLayout();
            this.tsItemMasterRelations.SuspendLayout();
            this.splitItemMastersLocations.Panel1.SuspendLayout();
            this.splitItemMastersLocations.Panel2.SuspendLayout();
            this.splitItemMastersLocations.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvItemMasters)).BeginInit();
            this.cmsItemMasters.SuspendLayout();
            this.tsContainerBottom.ContentPanel.SuspendLayout();
            this.tsContainerBottom.TopToolStripPanel.SuspendLayout();
            this.tsContainerBottom.SuspendLayout();
            this.pnlParadigmPlusParts.SuspendLayout();
            this.cmsBottom.SuspendLayout();
            this.pnlStandardCosting.SuspendLayout();
            this.pnlUnitsOfMeasure.SuspendLayout();
            this.pnlVendorParts.SuspendLayout();
            this.pnlItemLocations.SuspendLayout();
            this.tsBottom.SuspendLayout();
            this.tsItemMasters.SuspendLayout();
            this.tsFilters.SuspendLayout();
            this.SuspendLayout();
            // 
            // tsContainerItemMasters
            // 
            // 
            // tsContainerItemMasters.BottomToolStripPanel
            // 
            this.tsContainerItemMasters.BottomToolStripPanel.Controls.Add(this.tsItemMasterRelations);
            // 
            // tsContainerItemMasters.ContentPanel
            // 
            this.tsContainerItemMasters.ContentPanel.Controls.Add(this.splitItemMastersLocations);
            this.tsContainerItemMasters.ContentPanel.Size = new System.Drawing.Size(868, 718);
            this.tsContainerItemMasters.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tsContainerItemMasters.Location = new System.Drawing.Point(0, 0);
            this.tsContainerItemMasters.Name = "tsContainerItemMasters";
            this.tsContainerItemMasters.Size = new System.Drawing.Size(868, 793);
            this.tsContainerItemMasters.TabIndex = 0;
            this.tsContainerItemMasters.Text = "toolStripContainer1";
            // 
            // tsContainerItemMasters.TopToolStripPanel
            // 
            this.tsContainerItemMasters.TopToolStripPanel.Controls.Add(this.tsItemMasters);
            this.tsContainerItemMasters.TopToolStripPanel.Controls.Add(this.tsFilters);
            // 
            // tsItemMasterRelations
            // 
            this.tsItemMasterRelations.Dock = System.Windows.Forms.DockStyle.None;
            this.tsItemMasterRelations.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tsItemMasterRelations.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbtnItemLocations,
            this.tsbtnVendorParts,
            this.tsbtnUnitsOfMeasure,
            this.tsbtnStandardCosting,
            this.tsbtnPartTreeInfo});
            this.tsItemMasterRelations.Location = new System.Drawing.Point(0, 0);
            this.tsItemMasterRelations.Name = "tsItemMasterRelations";
            this.tsItemMasterRelations.Size = new System.Drawing.Size(868, 25);
            this.tsItemMasterRelations.Stretch = true;
            this.tsItemMasterRelations.TabIndex = 0;
            // 
            // tsbtnItemLocations
            // 
            this.tsbtnItemLocations.CheckOnClick = true;
            this.tsbtnItemLocations.Image = global::TrackPointMaintenance.Properties.Resources.XPFacility;
            this.tsbtnItemLocations.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbtnItemLocations.Name = "tsbtnItemLocations";
            this.tsbtnItemLocations.Size = new System.Drawing.Size(105, 22);
            this.tsbtnItemLocations.Text = "Item Locations";
            this.tsbtnItemLocations.Click += new System.EventHandler(this.tsbtnItemLocations_Click);
            // 
            // tsbtnVendorParts
            // 
            this.tsbtnVendorParts.CheckOnClick = true;
            this.tsbtnVendorParts.Image = global::TrackPointMaintenance.Properties.Resources.XPPurchasing;
            this.tsbtnVendorParts.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbtnVendorParts.Name = "tsbtnVendorParts";
            this.tsbtnVendorParts.Size = new System.Drawing.Size(94, 22);
            this.tsbtnVendorParts.Text = "Vendor Parts";
            this.tsbtnVendorParts.Click += new System.EventHandler(this.tsbtnVendorParts_Click);
            // 
            // tsbtnUnitsOfMeasure
            // 
            this.tsbtnUnitsOfMeasure.CheckOnClick = true;
            this.tsbtnUnitsOfMeasure.Image = global::TrackPointMaintenance.Properties.Resources.XPWip;
            this.tsbtnUnitsOfMeasure.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbtnUnitsOfMeasure.Name = "tsbtnUnitsOfMeasure";
            this.tsbtnUnitsOfMeasure.Size = new System.Drawing.Size(116, 22);
            this.tsbtnUnitsOfMeasure.Text = "Units of Measure";
            this.tsbtnUnitsOfMeasure.Click += new System.EventHandler(this.tsbtnUnitsOfMeasure_Click);
            // 
            // tsbtnStandardCosting
            // 
            this.tsbtnStandardCosting.CheckOnClick = true;
            this.tsbtnStandardCosting.Image = global::TrackPointMaintenance.Properties.Resources.XPPricing;
            this.tsbtnStandardCosting.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbtnStandardCosting.Name = "tsbtnStandardCosting";
            this.tsbtnStandardCosting.Size = new System.Drawing.Size(118, 22);
            this.tsbtnStandardCosting.Text = "Standard Costing";
            this.tsbtnStandardCosting.Click += new System.EventHandler(this.tsbtnStandardCosting_Click);
            // 
            // tsbtnPartTreeInfo
            // 
            this.tsbtnPartTreeInfo.CheckOnClick = true;
            this.tsbtnPartTreeInfo.Name = "tsbtnPartTreeInfo";
            this.tsbtnPartTreeInfo.Size = new System.Drawing.Size(82, 22);
            this.tsbtnPartTreeInfo.Text = "Part Tree Info";
            this.tsbtnPartTreeInfo.Visible = false;
            this.tsbtnPartTreeInfo.Click += new System.EventHandler(this.tsbtnPartTreeInfo_Click);
            // 
            // splitItemMastersLocations
            // 
            this.splitItemMastersLocations.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitItemMastersLocations.Location = new System.Drawing.Point(0, 0);
            this.splitItemMastersLocations.Name = "splitItemMastersLocations";
            this.splitItemMastersLocations.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // splitItemMastersLocations.Panel1
            // 
            this.splitItemMastersLocations.Panel1.Controls.Add(this.dgvItemMasters);
            // 
            // splitItemMastersLocations.Panel2
            // 
            this.splitItemMastersLocations.Panel2.Controls.Add(this.tsContainerBottom);
            this.splitItemMastersLocations.Size = new System.Drawing.Size(868, 718);
            this.splitItemMastersLocations.SplitterDistance = 359;
            this.splitItemMastersLocations.TabIndex = 1;
            // 
            // dgvItemMasters
            // 
            this.dgvItemMasters.AllowUserToResizeRows = false;
            this.dgvItemMasters.BackgroundColor = System.Drawing.Color.White;
            this.dgvItemMasters.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText;
            this.dgvItemMasters.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dgvItemMasters.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.chCode,
            this.chItemMasterID,
            this.chGroup,
            this.chCategory,
            this.chIsDeleted,
            this.chDescription,
            this.chPurchaseDescription1,
            this.chPurchaseDescription2,
            this.chItemType,
            this.chCost,
            this.chCostMethod,
            this.chMaterialCost,
            this.chLaborCost,
            this.chOverheadCost,
            this.chOverheadPercentage,
            this.chOverheadMethod,
            this.chResell,
            this.chResellPrice,
            this.chQuantityCanHaveDecimal,
            this.chResellLeadTime,
            this.chDiscount,
            this.chPurchase,
            this.chSpecialOrder,
            this.chManufactured,
            this.chManufacturedType,
            this.chInventoryMethod,
            this.chPerpetual,
            this.chHasOwner,
            this.chOwnerName,
            this.chWasteFactor,
            this.chField1,
            this.chField2,
            this.chPlanner,
            this.chTaxable,
            this.chInternal,
            this.chPurchaseLeadTime,
            this.chWeight,
            this.chLength,
            this.chVolume,
            this.chClass,
            this.chLotStockDepletionType,
            this.chBrandID,
            this.chResellUOM,
            this.chUOM,
            this.chPurchaseUOM,
            this.chRUOMConvFactor,
            this.PUOMConvFactor,
            this.chPurchaseCost,
            this.chOnHandQty,
            this.chOrderedQty,
            this.chAllocatedQty,
            this.chAvailableQuantity,
            this.chCommittedQuantity,
            this.chReceivedQuantity,
            this.chWIPQuantity,
            this.chReorderPoint,
            this.chUsagePerWeek,
            this.chSalesTax,
            this.chPurchaseTax,
            this.chReorderPointQty,
            this.chMaxOrderQuantity,
            this.chAutoGenerated,
            this.chBoneyardConfigurationHashesID,
            this.chUnitDrawing,
            this.chBoneyard,
            this.chMultiLevelBOM,
            this.chObsoleteDate,
            this.chReplacementItem});
            this.dgvItemMasters.ContextMenuStrip = this.cmsItemMasters;
            this.dgvItemMasters.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvItemMasters.Location = new System.Drawing.Point(0, 0);
            this.dgvItemMasters.Name = "dgvItemMasters";
            this.dgvItemMasters.Size = new System.Drawing.Size(868, 359);
            this.dgvItemMasters.TabIndex = 0;
            this.dgvItemMasters.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvItemMasters_CellValueChanged);
            this.dgvItemMasters.UserDeletingRow += new System.Windows.Forms.DataGridViewRowCancelEventHandler(this.dgvItemMasters_UserDeletingRow);
            this.dgvItemMasters.CellBeginEdit += new System.Windows.Forms.DataGridViewCellCancelEventHandler(this.dgvItemMasters_CellBeginEdit);
            this.dgvItemMasters.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.dgvItemMasters_CellFormatting);
            this.dgvItemMasters.CellValidating += new System.Windows.Forms.DataGridViewCellValidatingEventHandler(this.dgvItemMasters_CellValidating);
            this.dgvItemMasters.CellEndEdit += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvItemMasters_CellEndEdit);
            this.dgvItemMasters.CurrentCellDirtyStateChanged += new System.EventHandler(this.dgvItemMasters_CurrentCellDirtyStateChanged);
            this.dgvItemMasters.DataError += new System.Windows.Forms.DataGridViewDataErrorEventHandler(this.dgvItemMasters_DataError);
            // 
            // chCode
            // 
            this.chCode.DataPropertyName = "Code";
            this.chCode.Frozen = true;
            this.chCode.HeaderText = "Code";
            this.chCode.Name = "chCode";
            this.chCode.Width = 120;
            // 
            // chItemMasterID
            // 
            this.chItemMasterID.DataPropertyName = "ID";
            this.chItemMasterID.HeaderText = "ItemMasterID";
            this.chItemMasterID.Name = "chItemMasterID";
            this.chItemMasterID.ReadOnly = true;
            this.chItemMasterID.Visible = false;
            // 
            // chGroup
            // 
            this.chGroup.DataPropertyName = "GroupID";
            this.chGroup.HeaderText = "Group";
            this.chGroup.Name = "chGroup";
            this.chGroup.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chGroup.Width = 150;
            // 
            // chCategory
            // 
            this.chCategory.DataPropertyName = "Category";
            this.chCategory.HeaderText = "Category";
            this.chCategory.Name = "chCategory";
            this.chCategory.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // chIsDeleted
            // 
            this.chIsDeleted.DataPropertyName = "IsDeleted";
            this.chIsDeleted.HeaderText = "Deleted?";
            this.chIsDeleted.Name = "chIsDeleted";
            this.chIsDeleted.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.chIsDeleted.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chIsDeleted.Width = 60;
            // 
            // chDescription
            // 
            this.chDescription.DataPropertyName = "Description";
            this.chDescription.HeaderText = "Description";
            this.chDescription.MaxInputLength = 200;
            this.chDescription.Name = "chDescription";
            this.chDescription.Width = 250;
            // 
            // chPurchaseDescription1
            // 
            this.chPurchaseDescription1.DataPropertyName = "PurchaseDescription1";
            this.chPurchaseDescription1.HeaderText = "Purchase Description1";
            this.chPurchaseDescription1.MaxInputLength = 250;
            this.chPurchaseDescription1.Name = "chPurchaseDescription1";
            this.chPurchaseDescription1.Width = 150;
            // 
            // chPurchaseDescription2
            // 
            this.chPurchaseDescription2.DataPropertyName = "PurchaseDescription2";
            this.chPurchaseDescription2.HeaderText = "Purchase Description2";
            this.chPurchaseDescription2.MaxInputLength = 250;
            this.chPurchaseDescription2.Name = "chPurchaseDescription2";
            this.chPurchaseDescription2.Width = 150;
            // 
            // chItemType
            // 
            this.chItemType.DataPropertyName = "ItemType";
            this.chItemType.HeaderText = "Item Type";
            this.chItemType.Name = "chItemType";
            this.chItemType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chItemType.Width = 80;
            // 
            // chCost
            // 
            this.chCost.DataPropertyName = "Cost";
            this.chCost.HeaderText = "Cost";
            this.chCost.Name = "chCost";
            this.chCost.Width = 70;
            // 
            // chCostMethod
            // 
            this.chCostMethod.DataPropertyName = "CostMethod";
            this.chCostMethod.HeaderText = "Cost Method";
            this.chCostMethod.Name = "chCostMethod";
            this.chCostMethod.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chCostMethod.Width = 80;
            // 
            // chMaterialCost
            // 
            this.chMaterialCost.DataPropertyName = "MaterialCost";
            this.chMaterialCost.HeaderText = "Material Cost";
            this.chMaterialCost.Name = "chMaterialCost";
            this.chMaterialCost.Width = 80;
            // 
            // chLaborCost
            // 
            this.chLaborCost.DataPropertyName = "LaborCost";
            this.chLaborCost.HeaderText = "Labor Cost";
            this.chLaborCost.Name = "chLaborCost";
            this.chLaborCost.Width = 70;
            // 
            // chOverheadCost
            // 
            this.chOverheadCost.DataPropertyName = "OverheadCost";
            this.chOverheadCost.HeaderText = "Overhead Cost";
            this.chOverheadCost.Name = "chOverheadCost";
            this.chOverheadCost.Width = 90;
            // 
            // chOverheadPercentage
            // 
            this.chOverheadPercentage.DataPropertyName = "OverheadPercentage";
            this.chOverheadPercentage.HeaderText = "Overhead %";
            this.chOverheadPercentage.Name = "chOverheadPercentage";
            this.chOverheadPercentage.Width = 80;
            // 
            // chOverheadMethod
            // 
            this.chOverheadMethod.DataPropertyName = "OverheadMethod";
            this.chOverheadMethod.HeaderText = "Overhead Method";
            this.chOverheadMethod.Name = "chOverheadMethod";
            this.chOverheadMethod.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            // 
            // chResell
            // 
            this.chResell.DataPropertyName = "Resell";
            this.chResell.HeaderText = "Resell";
            this.chResell.Name = "chResell";
            this.chResell.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chResell.Width = 50;
            // 
            // chResellPrice
            // 
            this.chResellPrice.DataPropertyName = "ResellPrice";
            this.chResellPrice.HeaderText = "Resell Price";
            this.chResellPrice.Name = "chResellPrice";
            this.chResellPrice.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.chResellPrice.ToolTipText = "Enter the List Price for the part if it is a Resell part. If not Resell, leave at" +
                " 0. Format as a number with two decimal places, with no dollar sign.";
            this.chResellPrice.Width = 70;
            // 
            // chQuantityCanHaveDecimal
            // 
            this.chQuantityCanHaveDecimal.DataPropertyName = "QuantityCanHaveDecimal";
            this.chQuantityCanHaveDecimal.HeaderText = "Qty Can Have Decimal";
            this.chQuantityCanHaveDecimal.Name = "chQuantityCanHaveDecimal";
            this.chQuantityCanHaveDecimal.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chQuantityCanHaveDecimal.ToolTipText = "If part is Resell, check this if part will be permitted to be ordered in decimal" +
                " quantities, otherwise leave blank";
            this.chQuantityCanHaveDecimal.Width = 130;
            // 
            // chResellLeadTime
            // 
            this.chResellLeadTime.DataPropertyName = "ResellLeadTime";
            this.chResellLeadTime.HeaderText = "Resell Lead Time";
            this.chResellLeadTime.Name = "chResellLeadTime";
            this.chResellLeadTime.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // chDiscount
            // 
            this.chDiscount.DataPropertyName = "DiscountID";
            this.chDiscount.HeaderText = "Discount";
            this.chDiscount.Name = "chDiscount";
            this.chDiscount.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chDiscount.Width = 120;
            // 
            // chPurchase
            // 
            this.chPurchase.DataPropertyName = "Purchase";
            this.chPurchase.HeaderText = "Purchase";
            this.chPurchase.Name = "chPurchase";
            this.chPurchase.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chPurchase.Width = 60;
            // 
            // chSpecialOrder
            // 
            this.chSpecialOrder.DataPropertyName = "SpecialOrder";
            this.chSpecialOrder.HeaderText = "Special Order";
            this.chSpecialOrder.Name = "chSpecialOrder";
            this.chSpecialOrder.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chSpecialOrder.Width = 80;
            // 
            // chManufactured
            // 
            this.chManufactured.DataPropertyName = "Manufactured";
            this.chManufactured.HeaderText = "Manufactured";
            this.chManufactured.Name = "chManufactured";
            this.chManufactured.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chManufactured.Width = 80;
            // 
            // chManufacturedType
            // 
            this.chManufacturedType.DataPropertyName = "ManufacturedType";
            this.chManufacturedType.HeaderText = "Manufactured Type";
            this.chManufacturedType.Name = "chManufacturedType";
            this.chManufacturedType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chManufacturedType.Width = 110;
            // 
            // chInventoryMethod
            // 
            this.chInventoryMethod.DataPropertyName = "InventoryMethod";
            this.chInventoryMethod.HeaderText = "Inventory Method";
            this.chInventoryMethod.Name = "chInventoryMethod";
            this.chInventoryMethod.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            // 
            // chPerpetual
            // 
            this.chPerpetual.DataPropertyName = "Perpetual";
            this.chPerpetual.HeaderText = "Perpetual";
            this.chPerpetual.Name = "chPerpetual";
            this.chPerpetual.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chPerpetual.Width = 60;
            // 
            // chHasOwner
            // 
            this.chHasOwner.DataPropertyName = "HasOwner";
            this.chHasOwner.HeaderText = "Has Owner?";
            this.chHasOwner.Name = "chHasOwner";
            this.chHasOwner.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chHasOwner.Width = 80;
            // 
            // chOwnerName
            // 
            this.chOwnerName.DataPropertyName = "OwnerName";
            this.chOwnerName.HeaderText = "Owner Name";
            this.chOwnerName.MaxInputLength = 50;
            this.chOwnerName.Name = "chOwnerName";
            // 
            // chWasteFactor
            // 
            this.chWasteFactor.DataPropertyName = "WasteFactor";
            this.chWasteFactor.HeaderText = "Waste Factor";
            this.chWasteFactor.Name = "chWasteFactor";
            this.chWasteFactor.Width = 80;
            // 
            // chField1
            // 
            this.chField1.DataPropertyName = "Field1";
            this.chField1.HeaderText = "Field1";
            this.chField1.MaxInputLength = 50;
            this.chField1.Name = "chField1";
            // 
            // chField2
            // 
            this.chField2.DataPropertyName = "Field2";
            this.chField2.HeaderText = "Field2";
            this.chField2.MaxInputLength = 50;
            this.chField2.Name = "chField2";
            // 
            // chPlanner
            // 
            this.chPlanner.DataPropertyName = "Planner";
            this.chPlanner.HeaderText = "Planner";
            this.chPlanner.MaxInputLength = 50;
            this.chPlanner.Name = "chPlanner";
            this.chPlanner.ToolTipText = "Enter the name of the individual responsible to maintaining this part. This can " +
                "be used as a search criteria when looking for parts in the Inventory Management" +
                " routine. Leave blank if not used.";
            // 
            // chTaxable
            // 
            this.chTaxable.DataPropertyName = "Taxable";
            this.chTaxable.HeaderText = "Taxable";
            this.chTaxable.Name = "chTaxable";
            this.chTaxable.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chTaxable.Width = 60;
            // 
            // chInternal
            // 
            this.chInternal.DataPropertyName = "Internal";
            this.chInternal.HeaderText = "Internal";
            this.chInternal.Name = "chInternal";
            this.chInternal.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.chInternal.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chInternal.Width = 60;
            // 
            // chPurchaseLeadTime
            // 
            this.chPurchaseLeadTime.DataPropertyName = "PurchaseLeadTime";
            this.chPurchaseLeadTime.HeaderText = "Purchase Lead Time";
            this.chPurchaseLeadTime.Name = "chPurchaseLeadTime";
            this.chPurchaseLeadTime.ToolTipText = "Enter in the purchasing lead time for this part in days. Whole numbers only, no d" +
                "ecimals.";
            this.chPurchaseLeadTime.Width = 115;
            // 
            // chWeight
            // 
            this.chWeight.DataPropertyName = "Weight";
            this.chWeight.HeaderText = "Weight";
            this.chWeight.Name = "chWeight";
            this.chWeight.Width = 70;
            // 
            // chLength
            // 
            this.chLength.DataPropertyName = "Length";
            this.chLength.HeaderText = "Length";
            this.chLength.Name = "chLength";
            this.chLength.Width = 70;
            // 
            // chVolume
            // 
            this.chVolume.DataPropertyName = "Volume";
            this.chVolume.HeaderText = "Volume";
            this.chVolume.Name = "chVolume";
            this.chVolume.Width = 70;
            // 
            // chClass
            // 
            this.chClass.DataPropertyName = "Class";
            this.chClass.HeaderText = "Class";
            this.chClass.MaxInputLength = 50;
            this.chClass.Name = "chClass";
            this.chClass.ToolTipText = "Enter the Class that this part belongs to. Note: If the Inventory Classification" +
                " routine is run, whatever is in this field will be overwritten with the calculat" +
                "ed Class for this part.";
            // 
            // chLotStockDepletionType
            // 
            this.chLotStockDepletionType.DataPropertyName = "LotStockDepletionType";
            this.chLotStockDepletionType.HeaderText = "Lot Stock Depletion Type";
            this.chLotStockDepletionType.Name = "chLotStockDepletionType";
            this.chLotStockDepletionType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chLotStockDepletionType.Width = 135;
            // 
            // chBrandID
            // 
            this.chBrandID.DataPropertyName = "BrandID";
            this.chBrandID.HeaderText = "Brand";
            this.chBrandID.Name = "chBrandID";
            this.chBrandID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chBrandID.Width = 120;
            // 
            // chResellUOM
            // 
            this.chResellUOM.DataPropertyName = "ResellUOM";
            this.chResellUOM.HeaderText = "Resell UOM";
            this.chResellUOM.Name = "chResellUOM";
            this.chResellUOM.Visible = false;
            // 
            // chUOM
            // 
            this.chUOM.DataPropertyName = "UOM";
            this.chUOM.HeaderText = "UOM";
            this.chUOM.Name = "chUOM";
            this.chUOM.Visible = false;
            // 
            // chPurchaseUOM
            // 
            this.chPurchaseUOM.DataPropertyName = "PurchaseUOM";
            this.chPurchaseUOM.HeaderText = "Purchase UOM";
            this.chPurchaseUOM.Name = "chPurchaseUOM";
            this.chPurchaseUOM.Visible = false;
            // 
            // chRUOMConvFactor
            // 
            this.chRUOMConvFactor.DataPropertyName = "RUOMConvFactor";
            this.chRUOMConvFactor.HeaderText = "RUOM Conv Factor";
            this.chRUOMConvFactor.Name = "chRUOMConvFactor";
            this.chRUOMConvFactor.Visible = false;
            // 
            // PUOMConvFactor
            // 
            this.PUOMConvFactor.DataPropertyName = "PUOMConvFactor";
            this.PUOMConvFactor.HeaderText = "PUOM Conv Factor";
            this.PUOMConvFactor.Name = "PUOMConvFactor";
            this.PUOMConvFactor.Visible = false;
            // 
            // chPurchaseCost
            // 
            this.chPurchaseCost.DataPropertyName = "PurchaseCost";
            this.chPurchaseCost.HeaderText = "Purchase Cost";
            this.chPurchaseCost.Name = "chPurchaseCost";
            this.chPurchaseCost.Visible = false;
            // 
            // chOnHandQty
            // 
            this.chOnHandQty.DataPropertyName = "OnHandQuantity";
            this.chOnHandQty.HeaderText = "OnHandQuantity";
            this.chOnHandQty.Name = "chOnHandQty";
            this.chOnHandQty.Visible = false;
            // 
            // chOrderedQty
            // 
            this.chOrderedQty.DataPropertyName = "OrderedQuantity";
            this.chOrderedQty.HeaderText = "Ordered Quantity";
            this.chOrderedQty.Name = "chOrderedQty";
            this.chOrderedQty.Visible = false;
            // 
            // chAllocatedQty
            // 
            this.chAllocatedQty.DataPropertyName = "AllocatedQuantity";
            this.chAllocatedQty.HeaderText = "Allocated Quantity";
            this.chAllocatedQty.Name = "chAllocatedQty";
            this.chAllocatedQty.Visible = false;
            // 
            // chAvailableQuantity
            // 
            this.chAvailableQuantity.DataPropertyName = "AvailableQuantity";
            this.chAvailableQuantity.HeaderText = "Available Qty";
            this.chAvailableQuantity.Name = "chAvailableQuantity";
            this.chAvailableQuantity.Visible = false;
            // 
            // chCommittedQuantity
            // 
            this.chCommittedQuantity.DataPropertyName = "CommittedQuantity";
            this.chCommittedQuantity.HeaderText = "CommittedQuantity";
            this.chCommittedQuantity.Name = "chCommittedQuantity";
            this.chCommittedQuantity.Visible = false;
            // 
            // chReceivedQuantity
            // 
            this.chReceivedQuantity.DataPropertyName = "ReceivedQuantity";
            this.chReceivedQuantity.HeaderText = "Received Quantity";
            this.chReceivedQuantity.Name = "chReceivedQuantity";
            this.chReceivedQuantity.Visible = false;
            // 
            // chWIPQuantity
            // 
            this.chWIPQuantity.DataPropertyName = "WIPQuantity";
            this.chWIPQuantity.HeaderText = "WIP Qty";
            this.chWIPQuantity.Name = "chWIPQuantity";
            this.chWIPQuantity.Visible = false;
            // 
            // chReorderPoint
            // 
            this.chReorderPoint.DataPropertyName = "ReorderPoint";
            this.chReorderPoint.HeaderText = "Reorder Point";
            this.chReorderPoint.Name = "chReorderPoint";
            this.chReorderPoint.Visible = false;
            // 
            // chUsagePerWeek
            // 
            this.chUsagePerWeek.DataPropertyName = "UsagePerWeek";
            this.chUsagePerWeek.HeaderText = "UsagePerWeek";
            this.chUsagePerWeek.Name = "chUsagePerWeek";
            this.chUsagePerWeek.Visible = false;
            // 
            // chSalesTax
            // 
            this.chSalesTax.DataPropertyName = "SalesTax";
            this.chSalesTax.HeaderText = "Sales Tax";
            this.chSalesTax.Name = "chSalesTax";
            this.chSalesTax.Visible = false;
            // 
            // chPurchaseTax
            // 
            this.chPurchaseTax.DataPropertyName = "PurchaseTax";
            this.chPurchaseTax.HeaderText = "Purchase Tax";
            this.chPurchaseTax.Name = "chPurchaseTax";
            this.chPurchaseTax.Visible = false;
            // 
            // chReorderPointQty
            // 
            this.chReorderPointQty.DataPropertyName = "ReorderPointQty";
            this.chReorderPointQty.HeaderText = "Reorder Point Qty";
            this.chReorderPointQty.Name = "chReorderPointQty";
            this.chReorderPointQty.Visible = false;
            // 
            // chMaxOrderQuantity
            // 
            this.chMaxOrderQuantity.DataPropertyName = "MaxOrderQuantity";
            this.chMaxOrderQuantity.HeaderText = "Max Order Qty";
            this.chMaxOrderQuantity.Name = "chMaxOrderQuantity";
            this.chMaxOrderQuantity.Visible = false;
            // 
            // chAutoGenerated
            // 
            this.chAutoGenerated.DataPropertyName = "AutoGenerated";
            this.chAutoGenerated.HeaderText = "Auto Generated";
            this.chAutoGenerated.Name = "chAutoGenerated";
            this.chAutoGenerated.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chAutoGenerated.Visible = false;
            // 
            // chBoneyardConfigurationHashesID
            // 
            this.chBoneyardConfigurationHashesID.DataPropertyName = "BoneyardUnitConfigurationHashesID";
            this.chBoneyardConfigurationHashesID.HeaderText = "Boneyard Config Hash ID";
            this.chBoneyardConfigurationHashesID.Name = "chBoneyardConfigurationHashesID";
            this.chBoneyardConfigurationHashesID.Visible = false;
            // 
            // chUnitDrawing
            // 
            this.chUnitDrawing.DataPropertyName = "UnitDrawing";
            this.chUnitDrawing.HeaderText = "UnitDrawing";
            this.chUnitDrawing.Name = "chUnitDrawing";
            this.chUnitDrawing.Visible = false;
            // 
            // chBoneyard
            // 
            this.chBoneyard.DataPropertyName = "Boneyard";
            this.chBoneyard.HeaderText = "Boneyard";
            this.chBoneyard.Name = "chBoneyard";
            this.chBoneyard.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chBoneyard.Visible = false;
            // 
            // chMultiLevelBOM
            // 
            this.chMultiLevelBOM.DataPropertyName = "MultiLevelBOM";
            this.chMultiLevelBOM.HeaderText = "MultiLevelBOM";
            this.chMultiLevelBOM.Name = "chMultiLevelBOM";
            this.chMultiLevelBOM.Visible = false;
            // 
            // chObsoleteDate
            // 
            this.chObsoleteDate.DataPropertyName = "ObsoleteDate";
            this.chObsoleteDate.HeaderText = "Obsolete date";
            this.chObsoleteDate.MaxDate = new System.DateTime(((long)(0)));
            this.chObsoleteDate.MinDate = new System.DateTime(((long)(0)));
            this.chObsoleteDate.Name = "chObsoleteDate";
            this.chObsoleteDate.ShowCheckbox = true;
            this.chObsoleteDate.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            // 
            // chReplacementItem
            // 
            this.chReplacementItem.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells;
            this.chReplacementItem.DataPropertyName = "ReplacementItemMasterID";
            this.chReplacementItem.HeaderText = "Replacement part";
            this.chReplacementItem.Name = "chReplacementItem";
            this.chReplacementItem.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.chReplacementItem.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chReplacementItem.Width = 116;
            // 
            // cmsItemMasters
            // 
            this.cmsItemMasters.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmnuCopy,
            this.tsmnuPaste});
            this.cmsItemMasters.Name = "cmsItemMasters";
            this.cmsItemMasters.Size = new System.Drawing.Size(145, 48);
            // 
            // tsmnuCopy
            // 
            this.tsmnuCopy.Image = global::TrackPointMaintenance.Properties.Resources.XPCopy;
            this.tsmnuCopy.Name = "tsmnuCopy";
            this.tsmnuCopy.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.C)));
            this.tsmnuCopy.Size = new System.Drawing.Size(144, 22);
            this.tsmnuCopy.Text = "Copy";
            this.tsmnuCopy.Click += new System.EventHandler(this.tsbtnCopy_Click);
            // 
            // tsmnuPaste
            // 
            this.tsmnuPaste.Image = global::TrackPointMaintenance.Properties.Resources.XPPaste;
            this.tsmnuPaste.Name = "tsmnuPaste";
            this.tsmnuPaste.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.V)));
            this.tsmnuPaste.Size = new System.Drawing.Size(144, 22);
            this.tsmnuPaste.Text = "Paste";
            this.tsmnuPaste.Click += new System.EventHandler(this.tsbtnPaste_Click);
            // 
            // tsContainerBottom
            // 
            // 
            // tsContainerBottom.ContentPanel
            // 
            this.tsContainerBottom.ContentPanel.Controls.Add(this.pnlParadigmPlusParts);
            this.tsContainerBottom.ContentPanel.Controls.Add(this.pnlStandardCosting);
            this.tsContainerBottom.ContentPanel.Controls.Add(this.pnlUnitsOfMeasure);
            this.tsContainerBottom.ContentPanel.Controls.Add(this.pnlVendorParts);
            this.tsContainerBottom.ContentPanel.Controls.Add(this.pnlItemLocations);
            this.tsContainerBottom.ContentPanel.Size = new System.Drawing.Size(868, 330);
            this.tsContainerBottom.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tsContainerBottom.Location = new System.Drawing.Point(0, 0);
            this.tsContainerBottom.Name = "tsContainerBottom";
            this.tsContainerBottom.Size = new System.Drawing.Size(868, 355);
            this.tsContainerBottom.TabIndex = 2;
            this.tsContainerBottom.Text = "toolStripContainer1";
            // 
            // tsContainerBottom.TopToolStripPanel
            // 
            this.tsContainerBottom.TopToolStripPanel.Controls.Add(this.tsBottom);
            // 
            // pnlParadigmPlusParts
            // 
            this.pnlParadigmPlusParts.ContextMenuStrip = this.cmsBottom;
            this.pnlParadigmPlusParts.Controls.Add(this.paradigmPlusPartsControl1);
            this.pnlParadigmPlusParts.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlParadigmPlusParts.Location = new System.Drawing.Point(0, 286);
            this.pnlParadigmPlusParts.Name = "pnlParadigmPlusParts";
            this.pnlParadigmPlusParts.Size = new System.Drawing.Size(868, 58);
            this.pnlParadigmPlusParts.TabIndex = 6;
            // 
            // cmsBottom
            // 
            this.cmsBottom.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmnuBottomCopy,
            this.tsmnuBottomPaste});
            this.cmsBottom.Name = "cmsItemMasters";
            this.cmsBottom.Size = new System.Drawing.Size(145, 48);
            // 
            // tsmnuBottomCopy
            // 
            this.tsmnuBottomCopy.Image = global::TrackPointMaintenance.Properties.Resources.XPCopy;
            this.tsmnuBottomCopy.Name = "tsmnuBottomCopy";
            this.tsmnuBottomCopy.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.C)));
            this.tsmnuBottomCopy.Size = new System.Drawing.Size(144, 22);
            this.tsmnuBottomCopy.Text = "Copy";
            this.tsmnuBottomCopy.Click += new System.EventHandler(this.tsbtnBottomCopy_Click);
            // 
            // tsmnuBottomPaste
            // 
            this.tsmnuBottomPaste.Image = global::TrackPointMaintenance.Properties.Resources.XPPaste;
            this.tsmnuBottomPaste.Name = "tsmnuBottomPaste";
            this.tsmnuBottomPaste.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.V)));
            this.tsmnuBottomPaste.Size = new System.Drawing.Size(144, 22);
            this.tsmnuBottomPaste.Text = "Paste";
            this.tsmnuBottomPaste.Click += new System.EventHandler(this.tsbtnBottomPaste_Click);
            // 
            // pnlStandardCosting
            // 
            this.pnlStandardCosting.ContextMenuStrip = this.cmsBottom;
            this.pnlStandardCosting.Controls.Add(this.standardCostingControl1);
            this.pnlStandardCosting.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlStandardCosting.Location = new System.Drawing.Point(0, 228);
            this.pnlStandardCosting.Name = "pnlStandardCosting";
            this.pnlStandardCosting.Size = new System.Drawing.Size(868, 58);
            this.pnlStandardCosting.TabIndex = 5;
            // 
            // pnlUnitsOfMeasure
            // 
            this.pnlUnitsOfMeasure.ContextMenuStrip = this.cmsBottom;
            this.pnlUnitsOfMeasure.Controls.Add(this.unitsOfMeasureControl1);
            this.pnlUnitsOfMeasure.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlUnitsOfMeasure.Location = new System.Drawing.Point(0, 170);
            this.pnlUnitsOfMeasure.Name = "pnlUnitsOfMeasure";
            this.pnlUnitsOfMeasure.Size = new System.Drawing.Size(868, 58);
            this.pnlUnitsOfMeasure.TabIndex = 4;
            // 
            // pnlVendorParts
            // 
            this.pnlVendorParts.ContextMenuStrip = this.cmsBottom;
            this.pnlVendorParts.Controls.Add(this.vendorPartLocationsControl1);
            this.pnlVendorParts.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlVendorParts.Location = new System.Drawing.Point(0, 100);
            this.pnlVendorParts.Name = "pnlVendorParts";
            this.pnlVendorParts.Size = new System.Drawing.Size(868, 70);
            this.pnlVendorParts.TabIndex = 3;
            // 
            // pnlItemLocations
            // 
            this.pnlItemLocations.ContextMenuStrip = this.cmsBottom;
            this.pnlItemLocations.Controls.Add(this.itemLocationsControl1);
            this.pnlItemLocations.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlItemLocations.Location = new System.Drawing.Point(0, 0);
            this.pnlItemLocations.Name = "pnlItemLocations";
            this.pnlItemLocations.Size = new System.Drawing.Size(868, 100);
            this.pnlItemLocations.TabIndex = 2;
            // 
            // tsBottom
            // 
            this.tsBottom.Dock = System.Windows.Forms.DockStyle.None;
            this.tsBottom.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tsBottom.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbtnBottomCopy,
            this.tsbtnBottomPaste,
            this.toolStripSeparator2,
            this.tsbtnBottomSelectAll});
            this.tsBottom.Location = new System.Drawing.Point(3, 0);
            this.tsBottom.Name = "tsBottom";
            this.tsBottom.Size = new System.Drawing.Size(194, 25);
            this.tsBottom.TabIndex = 1;
            // 
            // tsbtnBottomCopy
            // 
            this.tsbtnBottomCopy.Image = global::TrackPointMaintenance.Properties.Resources.XPCopy;
            this.tsbtnBottomCopy.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbtnBottomCopy.Name = "tsbtnBottomCopy";
            this.tsbtnBottomCopy.Size = new System.Drawing.Size(55, 22);
            this.tsbtnBottomCopy.Text = "Copy";
            this.tsbtnBottomCopy.Click += new System.EventHandler(this.tsbtnBottomCopy_Click);
            // 
            // tsbtnBottomPaste
            // 
            this.tsbtnBottomPaste.Image = global::TrackPointMaintenance.Properties.Resources.XPPaste;
            this.tsbtnBottomPaste.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbtnBottomPaste.Name = "tsbtnBottomPaste";
            this.tsbtnBottomPaste.Size = new System.Drawing.Size(55, 22);
            this.tsbtnBottomPaste.Text = "Paste";
            this.tsbtnBottomPaste.Click += new System.EventHandler(this.tsbtnBottomPaste_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(6, 25);
            // 
            // tsbtnBottomSelectAll
            // 
            this.tsbtnBottomSelectAll.Image = global::TrackPointMaintenance.Properties.Resources.XPSelect;
            this.tsbtnBottomSelectAll.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbtnBottomSelectAll.Name = "tsbtnBottomSelectAll";
            this.tsbtnBottomSelectAll.Size = new System.Drawing.Size(75, 22);
            this.tsbtnBottomSelectAll.Text = "Select All";
            this.tsbtnBottomSelectAll.Click += new System.EventHandler(this.tsbtnBottomSelectAll_Click);
            // 
            // tsItemMasters
            // 
            this.tsItemMasters.Dock = System.Windows.Forms.DockStyle.None;
            this.tsItemMasters.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tsItemMasters.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbtnCopy,
            this.tsbtnPaste,
            this.tssepPaste,
            this.tsbtnSelectAll});
            this.tsItemMasters.Location = new System.Drawing.Point(3, 0);
            this.tsItemMasters.Name = "tsItemMasters";
            this.tsItemMasters.Size = new System.Drawing.Size(194, 25);
            this.tsItemMasters.TabIndex = 0;
            // 
            // tsbtnCopy
            // 
            this.tsbtnCopy.Image = global::TrackPointMaintenance.Properties.Resources.XPCopy;
            this.tsbtnCopy.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbtnCopy.Name = "tsbtnCopy";
            this.tsbtnCopy.Size = new System.Drawing.Size(55, 22);
            this.tsbtnCopy.Text = "Copy";
            this.tsbtnCopy.Click += new System.EventHandler(this.tsbtnCopy_Click);
            // 
            // tsbtnPaste
            // 
            this.tsbtnPaste.Image = global::TrackPointMaintenance.Properties.Resources.XPPaste;
            this.tsbtnPaste.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbtnPaste.Name = "tsbtnPaste";
            this.tsbtnPaste.Size = new System.Drawing.Size(55, 22);
            this.tsbtnPaste.Text = "Paste";
            this.tsbtnPaste.Click += new System.EventHandler(this.tsbtnPaste_Click);
            // 
            // tssepPaste
            // 
            this.tssepPaste.Name = "tssepPaste";
            this.tssepPaste.Size = new System.Drawing.Size(6, 25);
            // 
            // tsbtnSelectAll
            // 
            this.tsbtnSelectAll.Image = global::TrackPointMaintenance.Properties.Resources.XPSelect;
            this.tsbtnSelectAll.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbtnSelectAll.Name = "tsbtnSelectAll";
            this.tsbtnSelectAll.Size = new System.Drawing.Size(75, 22);
            this.tsbtnSelectAll.Text = "Select All";
            this.tsbtnSelectAll.Click += new System.EventHandler(this.tsbtnSelectAll_Click);
            // 
            // tsFilters
            // 
            this.tsFilters.Dock = System.Windows.Forms.DockStyle.None;
            this.tsFilters.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tsFilters.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tslblFilters,
            this.tssepFilters,
            this.tslblGroup,
            this.tscboGroup,
            this.tslblCategory,
            this.tscboCategory,
            this.tslblCode,
            this.tstxtCode,
            this.tsbtnShowDeleted});
            this.tsFilters.Location = new System.Drawing.Point(0, 25);
            this.tsFilters.Name = "tsFilters";
            this.tsFilters.Size = new System.Drawing.Size(868, 25);
            this.tsFilters.Stretch = true;
            this.tsFilters.TabIndex = 1;
            // 
            // tslblFilters
            // 
            this.tslblFilters.Name = "tslblFilters";
            this.tslblFilters.Size = new System.Drawing.Size(41, 22);
            this.tslblFilters.Text = "Filters:";
            // 
            // tssepFilters
            // 
            this.tssepFilters.Name = "tssepFilters";
            this.tssepFilters.Size = new System.Drawing.Size(6, 25);
            // 
            // tslblGroup
            // 
            this.tslblGroup.Name = "tslblGroup";
            this.tslblGroup.Size = new System.Drawing.Size(43, 22);
            this.tslblGroup.Text = "Group:";
            // 
            // tscboGroup
            // 
            this.tscboGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.tscboGroup.Name = "tscboGroup";
            this.tscboGroup.Size = new System.Drawing.Size(121, 25);
            this.tscboGroup.SelectedIndexChanged += new System.EventHandler(this.tscboGroup_SelectedIndexChanged);
            // 
            // tslblCategory
            // 
            this.tslblCategory.Name = "tslblCategory";
            this.tslblCategory.Size = new System.Drawing.Size(58, 22);
            this.tslblCategory.Text = "Category:";
            // 
            // tscboCategory
            // 
            this.tscboCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.tscboCategory.Name = "tscboCategory";
            this.tscboCategory.Size = new System.Drawing.Size(121, 25);
            this.tscboCategory.SelectedIndexChanged += new System.EventHandler(this.tscboCategory_SelectedIndexChanged);
            // 
            // tslblCode
            // 
            this.tslblCode.Name = "tslblCode";
            this.tslblCode.Size = new System.Drawing.Size(38, 22);
            this.tslblCode.Text = "Code:";
            // 
            // tstxtCode
            // 
            this.tstxtCode.Name = "tstxtCode";
            this.tstxtCode.Size = new System.Drawing.Size(100, 25);
            this.tstxtCode.TextChanged += new System.EventHandler(this.tstxtCode_TextChanged);
            // 
            // tsbtnShowDeleted
            // 
            this.tsbtnShowDeleted.CheckOnClick = true;
            this.tsbtnShowDeleted.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.tsbtnShowDeleted.Image = ((System.Drawing.Image)(resources.GetObject("tsbtnShowDeleted.Image")));
            this.tsbtnShowDeleted.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbtnShowDeleted.Name = "tsbtnShowDeleted";
            this.tsbtnShowDeleted.Size = new System.Drawing.Size(88, 22);
            this.tsbtnShowDeleted.Text = "Show Deleted?";
            this.tsbtnShowDeleted.Click += new System.EventHandler(this.tsbtnShowDeleted_Click);
            // 
            // paradigmPlusPartsControl1
            // 
            this.paradigmPlusPartsControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.paradigmPlusPartsControl1.Location = new System.Drawing.Point(0, 0);
            this.paradigmPlusPartsControl1.Name = "paradigmPlusPartsControl1";
            this.paradigmPlusPartsControl1.Size = new System.Drawing.Size(868, 58);
            this.paradigmPlusPartsControl1.TabIndex = 6;
            // 
            // standardCostingControl1
            // 
            this.standardCostingControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.standardCostingControl1.Location = new System.Drawing.Point(0, 0);
            this.standardCostingControl1.Name = "standardCostingControl1";
            this.standardCostingControl1.Size = new System.Drawing.Size(868, 58);
            this.standardCostingControl1.TabIndex = 0;
            this.standardCostingControl1.ValidationCancel = false;
            // 
            // unitsOfMeasureControl1
            // 
            this.unitsOfMeasureControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.unitsOfMeasureControl1.Location = new System.Drawing.Point(0, 0);
            this.unitsOfMeasureControl1.Name = "unitsOfMeasureControl1";
            this.unitsOfMeasureControl1.Size = new System.Drawing.Size(868, 58);
            this.unitsOfMeasureControl1.TabIndex = 0;
            this.unitsOfMeasureControl1.ValidationCancel = false;
            // 
            // vendorPartLocationsControl1
            // 
            this.vendorPartLocationsControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.vendorPartLocationsControl1.Location = new System.Drawing.Point(0, 0);
            this.vendorPartLocationsControl1.Name = "vendorPartLocationsControl1";
            this.vendorPartLocationsControl1.Size = new System.Drawing.Size(868, 70);
            this.vendorPartLocationsControl1.TabIndex = 0;
            this.vendorPartLocationsControl1.ValidationCancel = false;
            // 
            // itemLocationsControl1
            // 
            this.itemLocationsControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.itemLocationsControl1.Location = new System.Drawing.Point(0, 0);
            this.itemLocationsControl1.Name = "itemLocationsControl1";
            this.itemLocationsControl1.Size = new System.Drawing.Size(868, 100);
            this.itemLocationsControl1.TabIndex = 0;
            this.itemLocationsControl1.ValidationCancel = false;
            // 
            // ItemMastersControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tsContainerItemMasters);
            this.Name = "ItemMastersControl";
            this.Size = new System.Drawing.Size(868, 793);
            this.tsContainerItemMasters.BottomToolStripPanel.ResumeLayout(false);
            this.tsContainerItemMasters.BottomToolStripPanel.PerformLayout();
            this.tsContainerItemMasters.ContentPanel.ResumeLayout(false);
            this.tsContainerItemMasters.TopToolStripPanel.ResumeLayout(false);
            this.tsContainerItemMasters.TopToolStripPanel.PerformLayout();
            this.tsContainerItemMasters.ResumeLayout(false);
            this.tsContainerItemMasters.PerformLayout();
            this.tsItemMasterRelations.ResumeLayout(false);
            this.tsItemMasterRelations.PerformLayout();
            this.splitItemMastersLocations.Panel1.ResumeLayout(false);
            this.splitItemMastersLocations.Panel2.ResumeLayout(false);
            this.splitItemMastersLocations.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvItemMasters)).EndInit();
            this.cmsItemMasters.ResumeLayout(false);
            this.tsContainerBottom.ContentPanel.ResumeLayout(false);
            this.tsContainerBottom.TopToolStripPanel.ResumeLayout(false);
            this.tsContainerBottom.TopToolStripPanel.PerformLayout();
            this.tsContainerBottom.ResumeLayout(false);
            this.tsContainerBottom.PerformLayout();
            this.pnlParadigmPlusParts.ResumeLayout(false);
            this.cmsBottom.ResumeLayout(false);
            this.pnlStandardCosting.ResumeLayout(false);
            this.pnlUnitsOfMeasure.ResumeLayout(false);
            this.pnlVendorParts.ResumeLayout(false);
            this.pnlItemLocations.ResumeLayout(false);
            this.tsBottom.ResumeLayout(false);
            this.tsBottom.PerformLayout();
            this.tsItemMasters.ResumeLayout(false);
            this.tsItemMasters.PerformLayout();
            this.tsFilters.ResumeLayout(false);
            this.tsFilters.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion

        /// <summary>
        /// Container for components created with it in InitializeComponent, here the two context
        /// menus; Dispose disposes it when disposing is true.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.ToolStripContainer tsContainerItemMasters;
        /// <summary>
        /// Main item master grid. Initialize binds it to m_bsItemMasters, and the cell event
        /// handlers above enforce its rules.
        /// </summary>
        private System.Windows.Forms.DataGridView dgvItemMasters;
        private System.Windows.Forms.ToolStrip tsItemMasters;
        /// <summary>
        /// Toolbar holding the five relation buttons that choose the lower panel.
        /// </summary>
        private System.Windows.Forms.ToolStrip tsItemMasterRelations;
        private System.Windows.Forms.ToolStripButton tsbtnItemLocations;
        private System.Windows.Forms.ToolStripButton tsbtnVendorParts;
        /// <summary>
        /// The upper panel holds the grid and the lower panel the relation editors. It starts
        /// collapsed and collapses again when a relation button is unchecked.
        /// </summary>
        private System.Windows.Forms.SplitContainer splitItemMastersLocations;
        private System.Windows.Forms.ToolStripButton tsbtnCopy;
        private System.Windows.Forms.ToolStripButton tsbtnPaste;
        private System.Windows.Forms.ToolStripButton tsbtnSelectAll;
        private System.Windows.Forms.ToolStripSeparator tssepPaste;
        private System.Windows.Forms.ToolStrip tsFilters;
        private System.Windows.Forms.ToolStripLabel tslblFilters;
        private System.Windows.Forms.ToolStripSeparator tssepFilters;
        /// <summary>
        /// Drop-down list of item groups; each selection change refilters the grid.
        /// </summary>
        private System.Windows.Forms.ToolStripComboBox tscboGroup;
        private System.Windows.Forms.ToolStripLabel tslblGroup;
        private System.Windows.Forms.ToolStripLabel tslblCategory;
        private System.Windows.Forms.ToolStripLabel tslblCode;
        /// <summary>
        /// Text box whose trimmed contents become the code prefix filter.
        /// </summary>
        private System.Windows.Forms.ToolStripTextBox tstxtCode;
        private System.Windows.Forms.ToolStripButton tsbtnUnitsOfMeasure;
        private System.Windows.Forms.ToolStripButton tsbtnStandardCosting;
        /// <summary>
        /// Holds the five relation panels plus the copy, paste and select-all toolbar that acts on
        /// the visible one.
        /// </summary>
        private System.Windows.Forms.ToolStripContainer tsContainerBottom;
        private System.Windows.Forms.ToolStrip tsBottom;
        private System.Windows.Forms.ToolStripButton tsbtnBottomCopy;
        private System.Windows.Forms.ToolStripButton tsbtnBottomPaste;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripButton tsbtnBottomSelectAll;
        /// <summary>
        /// Docked Top by the designer; the relation button that shows this panel sets its Dock to
        /// Fill.
        /// </summary>
        private System.Windows.Forms.Panel pnlVendorParts;
        private System.Windows.Forms.Panel pnlItemLocations;
        private ItemLocationsControl itemLocationsControl1;
        private VendorPartLocationsControl vendorPartLocationsControl1;
        private System.Windows.Forms.Panel pnlStandardCosting;
        private System.Windows.Forms.Panel pnlUnitsOfMeasure;
        private StandardCostingControl standardCostingControl1;
        private UnitsOfMeasureControl unitsOfMeasureControl1;
        /// <summary>
        /// Part-tree editor. It is initialized only with a part-tree connection, but
        /// CommitCurrentChanges commits it in every case.
        /// </summary>
        private ParadigmPlusPartsControl paradigmPlusPartsControl1;
        private System.Windows.Forms.Panel pnlParadigmPlusParts;
        /// <summary>
        /// Its checked state decides whether the IsDeleted condition is left out of the filter.
        /// </summary>
        private System.Windows.Forms.ToolStripButton tsbtnShowDeleted;
        private System.Windows.Forms.ContextMenuStrip cmsItemMasters;
        private System.Windows.Forms.ToolStripMenuItem tsmnuCopy;
        private System.Windows.Forms.ToolStripMenuItem tsmnuPaste;
        private System.Windows.Forms.ContextMenuStrip cmsBottom;
        private System.Windows.Forms.ToolStripMenuItem tsmnuBottomCopy;
        private System.Windows.Forms.ToolStripMenuItem tsmnuBottomPaste;
        /// <summary>
        /// Category filter; RetrieveCategoryView rebuilds its list when a new category is typed in
        /// the grid.
        /// </summary>
        private System.Windows.Forms.ToolStripComboBox tscboCategory;
        /// <summary>
        /// Bound to Code and frozen so it stays in view while scrolling; CellValidating checks it
        /// for blanks and duplicates.
        /// </summary>
        private System.Windows.Forms.DataGridViewTextBoxColumn chCode;
        /// <summary>
        /// Hidden, read-only column bound to ID. Every lookup by master ID in this control reads
        /// it.
        /// </summary>
        private System.Windows.Forms.DataGridViewTextBoxColumn chItemMasterID;
        private System.Windows.Forms.DataGridViewComboBoxColumn chGroup;
        private System.Windows.Forms.DataGridViewTextBoxColumn chCategory;
        private System.Windows.Forms.DataGridViewCheckBoxColumn chIsDeleted;
        private System.Windows.Forms.DataGridViewTextBoxColumn chDescription;
        private System.Windows.Forms.DataGridViewTextBoxColumn chPurchaseDescription1;
        private System.Windows.Forms.DataGridViewTextBoxColumn chPurchaseDescription2;
        private System.Windows.Forms.DataGridViewComboBoxColumn chItemType;
        private System.Windows.Forms.DataGridViewTextBoxColumn chCost;
        private System.Windows.Forms.DataGridViewComboBoxColumn chCostMethod;
        private System.Windows.Forms.DataGridViewTextBoxColumn chMaterialCost;
        private System.Windows.Forms.DataGridViewTextBoxColumn chLaborCost;
        private System.Windows.Forms.DataGridViewTextBoxColumn chOverheadCost;
        private System.Windows.Forms.DataGridViewTextBoxColumn chOverheadPercentage;
        private System.Windows.Forms.DataGridViewComboBoxColumn chOverheadMethod;
        private System.Windows.Forms.DataGridViewCheckBoxColumn chResell;
        private System.Windows.Forms.DataGridViewTextBoxColumn chResellPrice;
        private System.Windows.Forms.DataGridViewCheckBoxColumn chQuantityCanHaveDecimal;
        private System.Windows.Forms.DataGridViewTextBoxColumn chResellLeadTime;
        private System.Windows.Forms.DataGridViewComboBoxColumn chDiscount;
        private System.Windows.Forms.DataGridViewCheckBoxColumn chPurchase;
        private System.Windows.Forms.DataGridViewCheckBoxColumn chSpecialOrder;
        private System.Windows.Forms.DataGridViewCheckBoxColumn chManufactured;
        /// <summary>
        /// Editable only while Manufactured is checked; its per-cell list is swapped during
        /// editing.
        /// </summary>
        private System.Windows.Forms.DataGridViewComboBoxColumn chManufacturedType;
        private System.Windows.Forms.DataGridViewComboBoxColumn chInventoryMethod;
        private System.Windows.Forms.DataGridViewCheckBoxColumn chPerpetual;
        private System.Windows.Forms.DataGridViewCheckBoxColumn chHasOwner;
        private System.Windows.Forms.DataGridViewTextBoxColumn chOwnerName;
        private System.Windows.Forms.DataGridViewTextBoxColumn chWasteFactor;
        private System.Windows.Forms.DataGridViewTextBoxColumn chField1;
        private System.Windows.Forms.DataGridViewTextBoxColumn chField2;
        private System.Windows.Forms.DataGridViewTextBoxColumn chPlanner;
        private System.Windows.Forms.DataGridViewCheckBoxColumn chTaxable;
        private System.Windows.Forms.DataGridViewCheckBoxColumn chInternal;
        private System.Windows.Forms.DataGridViewTextBoxColumn chPurchaseLeadTime;
        private System.Windows.Forms.DataGridViewTextBoxColumn chWeight;
        private System.Windows.Forms.DataGridViewTextBoxColumn chLength;
        private System.Windows.Forms.DataGridViewTextBoxColumn chVolume;
        private System.Windows.Forms.DataGridViewTextBoxColumn chClass;
        private System.Windows.Forms.DataGridViewComboBoxColumn chLotStockDepletionType;
        private System.Windows.Forms.DataGridViewComboBoxColumn chBrandID;
        private System.Windows.Forms.DataGridViewTextBoxColumn chResellUOM;
        private System.Windows.Forms.DataGridViewTextBoxColumn chUOM;
        private System.Windows.Forms.DataGridViewTextBoxColumn chPurchaseUOM;
        private System.Windows.Forms.DataGridViewTextBoxColumn chRUOMConvFactor;
        private System.Windows.Forms.DataGridViewTextBoxColumn PUOMConvFactor;
        private System.Windows.Forms.DataGridViewTextBoxColumn chPurchaseCost;
        private System.Windows.Forms.DataGridViewTextBoxColumn chOnHandQty;
        private System.Windows.Forms.DataGridViewTextBoxColumn chOrderedQty;
        private System.Windows.Forms.DataGridViewTextBoxColumn chAllocatedQty;
        private System.Windows.Forms.DataGridViewTextBoxColumn chAvailableQuantity;
        private System.Windows.Forms.DataGridViewTextBoxColumn chCommittedQuantity;
        private System.Windows.Forms.DataGridViewTextBoxColumn chReceivedQuantity;
        private System.Windows.Forms.DataGridViewTextBoxColumn chWIPQuantity;
        private System.Windows.Forms.DataGridViewTextBoxColumn chReorderPoint;
        private System.Windows.Forms.DataGridViewTextBoxColumn chUsagePerWeek;
        private System.Windows.Forms.DataGridViewTextBoxColumn chSalesTax;
        private System.Windows.Forms.DataGridViewTextBoxColumn chPurchaseTax;
        private System.Windows.Forms.DataGridViewTextBoxColumn chReorderPointQty;
        private System.Windows.Forms.DataGridViewTextBoxColumn chMaxOrderQuantity;
        private System.Windows.Forms.DataGridViewCheckBoxColumn chAutoGenerated;
        private System.Windows.Forms.DataGridViewTextBoxColumn chBoneyardConfigurationHashesID;
        private System.Windows.Forms.DataGridViewTextBoxColumn chUnitDrawing;
        private System.Windows.Forms.DataGridViewCheckBoxColumn chBoneyard;
        private System.Windows.Forms.DataGridViewTextBoxColumn chMultiLevelBOM;
        /// <summary>
        /// Calendar column bound to ObsoleteDate; a value here unlocks the replacement part cell.
        /// </summary>
        private ZALDETIA.CommonLibrary.CalendarColumn chObsoleteDate;
        /// <summary>
        /// Bound to ReplacementItemMasterID; it stores an item master ID chosen by Code.
        /// </summary>
        private System.Windows.Forms.DataGridViewComboBoxColumn chReplacementItem;
        /// <summary>
        /// Hidden by the designer; Initialize shows it only when a part-tree connection exists.
        /// </summary>
        private System.Windows.Forms.ToolStripButton tsbtnPartTreeInfo;
    }
}
