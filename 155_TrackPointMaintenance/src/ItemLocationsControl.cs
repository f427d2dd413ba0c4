/*
 * Shows the item-location rows that belong to the item master currently selected in a
 * caller-supplied BindingSource, and lets the user edit them in a grid. Initialize must be called
 * once before use: it binds the grid through the item-master relation, builds the lookup lists for
 * the combo columns, and subscribes to new-row creation so each new row gets its defaults. Each
 * lookup combo has two BindingSources over the same table. CellBeginEdit swaps the edited cell
 * onto the filtered one and sets a filter built from the other rows of the same item; CellEndEdit
 * swaps the cell back and clears the filter. CellValueChanged keeps dependent columns consistent,
 * while CellValidating and CheckColumnValues enforce non-negative numbers and set error text.
 */
using System;
using System.Windows.Forms;
using System.Data;
using ZALDETIA.SchedulerNET;

namespace TrackPointMaintenance
{
    public partial class ItemLocationsControl : UserControl
    {
        /// <summary>
        /// DataSet passed to Initialize. The item-location rows and every lookup table are read
        /// from it, and Dispose unsubscribes from its item-locations table only when this field was
        /// set.
        /// </summary>
        private DataSet m_dsTrackPoint;
        /// <summary>
        /// Child source chained to the item-master source through the relation name, so it lists
        /// only the current item's location rows. TableNewRow reads its CurrencyManager to find
        /// that item.
        /// </summary>
        private BindingSource m_bsItemLocations;
        /// <summary>
        /// Each lookup has an unfiltered/filtered pair. The unfiltered source stays as the column's
        /// DataSource, so every row can show the display name of whatever value it holds. The
        /// filtered source is put only on the cell being edited. Each pair wraps separate
        /// DataViews, so filtering one never narrows the other.
        /// </summary>
        private BindingSource m_bsDefaultVendorsUnfiltered;
        private BindingSource m_bsDefaultVendorsFiltered;
        /// <summary>
        /// Location pair over the branches table, used by the location column.
        /// </summary>
        private BindingSource m_bsLocationUnfiltered;
        private BindingSource m_bsLocationFiltered;
        /// <summary>
        /// Source-location pair, created only when InventoryTransferRequest is enabled; otherwise
        /// these stay null and the column is hidden.
        /// </summary>
        private BindingSource m_bsSourceLocationUnfiltered;
        private BindingSource m_bsSourceLocationFiltered;
        /// <summary>
        /// Reorder-point unit pair over the units-of-measure table.
        /// </summary>
        private BindingSource m_bsReorderPointUnitsUnfiltered;
        private BindingSource m_bsReorderPointUnitsFiltered;
        /// <summary>
        /// Configuration from Initialize. SetupItemLocationsGrid and the source-location check in
        /// CheckColumnValues read it.
        /// </summary>
        private SchedulerConfiguration m_oSchedulerConfiguration;

        /// <summary>
        /// Only builds the designer controls. The grid has no data source until Initialize is
        /// called.
        /// </summary>
        public ItemLocationsControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Initializes the control.
        /// </summary>
        /// <param name="dsTrackPoint"></param>
        /// <param name="bsItemMasters"></param>
        /// <param name="oConfig"></param>
        public void Initialize(DataSet dsTrackPoint, BindingSource bsItemMasters, SchedulerConfiguration oConfig)
        {
            // Precondition: dsTrackPoint must contain the item-locations, branches, vendors,
            // vendor-part-locations and units tables and the item-master relation named in
            // SharedConstants, because later code indexes them by name without checks.
            m_dsTrackPoint = dsTrackPoint;
            m_oSchedulerConfiguration = oConfig;
            // With auto-generation off, only the designer columns appear, and each is bound
            // through its DataPropertyName.
            dgvItemLocations.AutoGenerateColumns = false;

            m_bsItemLocations = new BindingSource();
            // Using the parent BindingSource plus the relation name as DataMember makes this
            // source follow the parent's current item. Changing the selected item master therefore
            // reloads the grid with that item's rows.
            m_bsItemLocations.DataSource = bsItemMasters;
            m_bsItemLocations.DataMember = SharedConstants.ITEMMASTERS_TO_ITEMLOCATIONS_RELATION;
            dgvItemLocations.DataSource = m_bsItemLocations;

            // Must run after m_dsTrackPoint is assigned, because it builds DataViews from its
            // tables.
            SetupItemLocationsGrid();
            // DataTable.NewRow raises TableNewRow, so rows added through the grid and rows created
            // by code for this table both get the defaults.
            m_dsTrackPoint.Tables[SharedConstants.ITEMLOCATIONS_TABLE].TableNewRow += new DataTableNewRowEventHandler(ItemLocationsControl_TableNewRow);
        }

        /// <summary>
        /// Set the ItemLocation Grid spcific options based on configuration
        /// </summary>
        private void SetupItemLocationsGrid()
        {
            // The filtered view is shown only while a location cell is being edited. It hides
            // branches already used by this item.
            m_bsLocationFiltered = new BindingSource();
            m_bsLocationFiltered.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.BRANCHES_TABLE]);

            m_bsLocationUnfiltered = new BindingSource();
            m_bsLocationUnfiltered.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.BRANCHES_TABLE]);

            // Cells display the branch Name but store BranchID in the row.
            chLocation.DataSource = m_bsLocationUnfiltered;
            chLocation.DisplayMember = "Name";
            chLocation.ValueMember = "BranchID";

            m_bsDefaultVendorsUnfiltered = new BindingSource();
            m_bsDefaultVendorsUnfiltered.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.VENDORS_TABLE]);

            m_bsDefaultVendorsFiltered = new BindingSource();
            m_bsDefaultVendorsFiltered.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.VENDORS_TABLE]);

            // Vendor cells display Name and store VendorID. CellBeginEdit narrows the filtered
            // copy to vendors listed for this item.
            chILDefaultVendorID.DataSource = m_bsDefaultVendorsUnfiltered;
            chILDefaultVendorID.DisplayMember = "Name";
            chILDefaultVendorID.ValueMember = "VendorID";

         

            // Unit cells display UnitName and store UnitID. The filtered copy is limited to units
            // of the current item with Status 1.
            m_bsReorderPointUnitsUnfiltered = new BindingSource();
            m_bsReorderPointUnitsUnfiltered.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.UNITSOFMEASURE_TABLE]);

            m_bsReorderPointUnitsFiltered = new BindingSource();
            m_bsReorderPointUnitsFiltered.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.UNITSOFMEASURE_TABLE]);

            chILReorderPointUnitID.DataSource = m_bsReorderPointUnitsUnfiltered;
            chILReorderPointUnitID.DisplayMember = "UnitName";
            chILReorderPointUnitID.ValueMember = "UnitID";

            // The request method, trigger, source location and amount columns get lookups only
            // when transfer requests are enabled. Otherwise they are hidden, though TableNewRow
            // still writes their defaults.
            if (m_oSchedulerConfiguration.InventoryTransferRequest)
            {
                // Builds a table of enum names and values, so the combo shows TypeName and stores
                // TypeValue.
                DataTable dt = SharedFunctions.ConvertEnumIntoDataTable(typeof(ZALDETIA.InventoryManager.InventoryRequestMethods), "TypeName", "TypeValue", false);
                chInventoryRequestMethod.DataSource = dt;
                chInventoryRequestMethod.DisplayMember = "TypeName";
                chInventoryRequestMethod.ValueMember = "TypeValue";

                dt = SharedFunctions.ConvertEnumIntoDataTable(typeof(ZALDETIA.InventoryManager.InventoryRequestTrigger), "TypeName", "TypeValue", false);
                chRequestTrigger.DataSource = dt;
                chRequestTrigger.DisplayMember = "TypeName";
                chRequestTrigger.ValueMember = "TypeValue";

                // Both source-location views read the same branches table as the location column.
                // They are separate objects so that filtering here does not change the location
                // list.
                m_bsSourceLocationFiltered = new BindingSource();
                m_bsSourceLocationFiltered.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.BRANCHES_TABLE]);

                m_bsSourceLocationUnfiltered = new BindingSource();
                m_bsSourceLocationUnfiltered.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.BRANCHES_TABLE]);

                chSourceLocation.DataSource = m_bsSourceLocationUnfiltered;
                chSourceLocation.DisplayMember = "Name";
                chSourceLocation.ValueMember = "BranchID";
            }
            else
            {
                // Hiding the columns removes them from the user's reach. CellBeginEdit and
                // CellValueChanged still contain branches for them.
                chInventoryRequestMethod.Visible = false;
                chRequestTrigger.Visible = false;
                chSourceLocation.Visible = false;
                chReplenishAmount.Visible = false;
                chKanBanMaxQty.Visible = false;
                chKanBanMinQty.Visible = false;
            }

        }

        #region Events

        /// <summary>
        /// Handles the TableNewRow event of the ItemLocationsControl control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Data.DataTableNewRowEventArgs"/> instance containing the event data.</param>
        private void ItemLocationsControl_TableNewRow(object sender, DataTableNewRowEventArgs e)
        {
            // A new location row takes the ItemMasterID of the item that is current in the grid's
            // binding. With an empty child list, the row is tied to the current item master
            // through the relation instead.
            CurrencyManager cm = this.m_bsItemLocations.CurrencyManager;
            if (cm.Position >= 0)
            {
                // The current item is a DataRowView from the relation's view. Copying its
                // ItemMasterID gives the new row the same parent as its sibling rows.
                e.Row[chItemLocationItemMasterID.DataPropertyName] = ((DataRowView)cm.Current).Row[chItemLocationItemMasterID.DataPropertyName];
            }
            else
            {
                SharedFunctions.SetParentToCurrentItemMaster(this.m_bsItemLocations, e.Row, m_dsTrackPoint.Relations[SharedConstants.ITEMMASTERS_TO_ITEMLOCATIONS_RELATION]);
            }

            // BranchID starts at 0. CheckColumnValues only rejects a null or blank location, so 0
            // passes, and the location and source filters always keep BranchID 0 available.
            e.Row[chLocation.DataPropertyName] = 0;
            e.Row[chILAvailableQuantity.DataPropertyName] = 0;
            e.Row[chOnHandQuantity.DataPropertyName] = 0;
            e.Row[chILOrderedQuantity.DataPropertyName] = 0;
            e.Row[chILCommitedQuantity.DataPropertyName] = 0;
            e.Row[chILAllocatedQuantity.DataPropertyName] = 0;
            e.Row[chILReorderPoint.DataPropertyName] = 0;
            e.Row[chILUsagePerWeek.DataPropertyName] = 0;
            e.Row[chILRecentCost.DataPropertyName] = 0;
            e.Row[chILDefaultLocation.DataPropertyName] = false;
            e.Row[chILMaximumOnHandQuantity.DataPropertyName] = 0;
            e.Row[chILWIPQuantity.DataPropertyName] = 0;
            e.Row[chILReceivedQuantity.DataPropertyName] = 0;
            // The GL account starts as an empty string, while the unit and source location below
            // start as DBNull, so those combos show blank until the user picks a value.
            e.Row[chILGLAccountNumber.DataPropertyName] = "";
            e.Row[chILFixedReorderQuantity.DataPropertyName] = 0;
            e.Row[chILMinimumReorderQuantity.DataPropertyName] = 0;
            e.Row[chILScrapQty.DataPropertyName] = 0;
            e.Row[chILReorderPointUnitID.DataPropertyName] = DBNull.Value;
            // Method and trigger start at None. CellBeginEdit treats None as locking the dependent
            // source-location, trigger and amount cells.
            e.Row[chInventoryRequestMethod.DataPropertyName] = ZALDETIA.InventoryManager.InventoryRequestMethods.None;
            e.Row[chSourceLocation.DataPropertyName] = DBNull.Value;
            e.Row[chRequestTrigger.DataPropertyName] = ZALDETIA.InventoryManager.InventoryRequestTrigger.None;
            e.Row[chReplenishAmount.DataPropertyName] = 0;
            e.Row[chKanBanMaxQty.DataPropertyName] = 0;
            e.Row[chKanBanMinQty.DataPropertyName] = 0;
            
        }

        /// <summary>
        /// Raised when the user has changed the value in a cell
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void dgvItemLocations_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            // The event can come with index -1 for header cells, which have no data to act on.
            if (e.RowIndex >= 0 && e.ColumnIndex >= 0)
            {

                // Default-location branch. CurrentCellDirtyStateChanged commits the checkbox
                // immediately, so this runs on the click itself.
                if (dgvItemLocations.Rows[e.RowIndex].Cells[e.ColumnIndex].Value != null && e.ColumnIndex == chILDefaultLocation.Index)
                {
                    bool blnDefaultLocation = false;
                    if (dgvItemLocations.Rows[e.RowIndex].Cells[e.ColumnIndex].Value != null && dgvItemLocations.Rows[e.RowIndex].Cells[e.ColumnIndex].Value != System.DBNull.Value)
                    {
                        blnDefaultLocation = (bool)dgvItemLocations.Rows[e.RowIndex].Cells[e.ColumnIndex].Value;
                    }
                    // Only a checked box clears the others. Example: with three rows and row 1
                    // checked, rows 0 and 2 are set to false. Each of those assignments raises
                    // this handler again, but with false nothing further is cleared, so there is
                    // no loop.
                    if (blnDefaultLocation)
                    {
                        for (int i = 0; i < dgvItemLocations.Rows.Count; i++)
                        {
                            if (i != e.RowIndex)
                            {
                                dgvItemLocations.Rows[i].Cells[e.ColumnIndex].Value = false;
                            }
                        }
                    }
                }
                else if(e.ColumnIndex == chRequestTrigger.Index)
                {
                    // A null or DBNull trigger is read as None. Otherwise the stored value is
                    // converted to int and cast to the trigger enum.
                    ZALDETIA.InventoryManager.InventoryRequestTrigger irtRequestTrigger = ZALDETIA.InventoryManager.InventoryRequestTrigger.None;
                    if (dgvItemLocations.Rows[e.RowIndex].Cells[this.chRequestTrigger.Index].Value != null && dgvItemLocations.Rows[e.RowIndex].Cells[this.chRequestTrigger.Index].Value != System.DBNull.Value)
                    {
                        irtRequestTrigger = (ZALDETIA.InventoryManager.InventoryRequestTrigger)Convert.ToInt32(dgvItemLocations.Rows[e.RowIndex].Cells[this.chRequestTrigger.Index].Value);
                    }
                    // Trigger None clears the replenish and KanBan amounts. Any other trigger
                    // unlocks those cells, and CellBeginEdit re-evaluates their lock on every
                    // edit.
                    if(irtRequestTrigger == ZALDETIA.InventoryManager.InventoryRequestTrigger.None)
                    {
                        dgvItemLocations.Rows[e.RowIndex].Cells[this.chReplenishAmount.Index].Value = DBNull.Value;
                        dgvItemLocations.Rows[e.RowIndex].Cells[this.chKanBanMinQty.Index].Value = DBNull.Value;
                        dgvItemLocations.Rows[e.RowIndex].Cells[this.chKanBanMaxQty.Index].Value = DBNull.Value;
                    }
                    else
                    {
                        dgvItemLocations.Rows[e.RowIndex].Cells[this.chReplenishAmount.Index].ReadOnly = false;
                        dgvItemLocations.Rows[e.RowIndex].Cells[this.chKanBanMinQty.Index].ReadOnly = false;
                        dgvItemLocations.Rows[e.RowIndex].Cells[this.chKanBanMaxQty.Index].ReadOnly = false;
                    }
                }
                else if(e.ColumnIndex == chInventoryRequestMethod.Index)
                {
                    // Method None clears the source location, the trigger and all three amounts.
                    // KanBan clears only the source location, which CheckColumnValues requires
                    // only for InternalTransfer. Setting the trigger to DBNull raises this handler
                    // for the trigger column, which reads it as None and clears the amounts again.
                    ZALDETIA.InventoryManager.InventoryRequestMethods irmRequestMethod = ZALDETIA.InventoryManager.InventoryRequestMethods.None;
                    if (dgvItemLocations.Rows[e.RowIndex].Cells[e.ColumnIndex].Value != null && dgvItemLocations.Rows[e.RowIndex].Cells[e.ColumnIndex].Value != System.DBNull.Value)
                    {
                        irmRequestMethod = (ZALDETIA.InventoryManager.InventoryRequestMethods)Convert.ToInt32(dgvItemLocations.Rows[e.RowIndex].Cells[e.ColumnIndex].Value);
                    }
                    if (irmRequestMethod == ZALDETIA.InventoryManager.InventoryRequestMethods.None)
                    {
                        dgvItemLocations.Rows[e.RowIndex].Cells[this.chSourceLocation.Index].Value = DBNull.Value;
                        dgvItemLocations.Rows[e.RowIndex].Cells[this.chRequestTrigger.Index].Value = DBNull.Value;
                        dgvItemLocations.Rows[e.RowIndex].Cells[this.chKanBanMaxQty.Index].Value = DBNull.Value;
                        dgvItemLocations.Rows[e.RowIndex].Cells[this.chKanBanMinQty.Index].Value = DBNull.Value;
                        dgvItemLocations.Rows[e.RowIndex].Cells[this.chReplenishAmount.Index].Value = DBNull.Value;

                    }
                    else if (irmRequestMethod == ZALDETIA.InventoryManager.InventoryRequestMethods.KanBan)
                    {
                        dgvItemLocations.Rows[e.RowIndex].Cells[this.chSourceLocation.Index].Value = DBNull.Value;
                    }

                    // Any method other than None unlocks the trigger cell for this row.
                    if (irmRequestMethod != ZALDETIA.InventoryManager.InventoryRequestMethods.None)
                    {
                        dgvItemLocations.Rows[e.RowIndex].Cells[this.chRequestTrigger.Index].ReadOnly = false;
                    }

                }
            }
        }

        /// <summary>
        /// Handles cell validation after modifications have occured in the cell
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void dgvItemLocations_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            // Reset on every validation, so the public property always reflects the most recent
            // cell validated.
            ValidationCancel = false;

            bool ValidateCells = true;

            // For the six stock-quantity columns, a row whose ItemMasterID is zero or more skips
            // validation. CellBeginEdit cancels editing of those cells and CellFormatting greys
            // them, so only rows with a negative ItemMasterID are checked here.
            if ((e.ColumnIndex == chILScrapQty.Index) || (e.ColumnIndex == chILAvailableQuantity.Index) || (e.ColumnIndex == chILCommitedQuantity.Index) || (e.ColumnIndex == chILOrderedQuantity.Index) || (e.ColumnIndex == chILWIPQuantity.Index) || (e.ColumnIndex == chOnHandQuantity.Index))
            {
                if (dgvItemLocations.Rows[e.RowIndex].Cells[this.chItemLocationItemMasterID.Index].Value != null)
                {
                    int iItemMasterId = Convert.ToInt32(dgvItemLocations.Rows[e.RowIndex].Cells[this.chItemLocationItemMasterID.Index].Value);
                    if (iItemMasterId >= 0)
                    {
                        ValidateCells = false;
                    }
                }

            }
            // CheckColumnValues runs for every column and sets error text as a side effect. Only
            // the numeric columns listed below cancel the edit, so a blank location or missing
            // source location is marked with error text but not blocked.
            if (ValidateCells && !CheckColumnValues(e.RowIndex, e.ColumnIndex, e.FormattedValue))
            {
                if (e.ColumnIndex == chOnHandQuantity.Index ||
                    e.ColumnIndex == chILOrderedQuantity.Index ||
                    e.ColumnIndex == chILCommitedQuantity.Index ||
                    e.ColumnIndex == chILReorderPoint.Index ||
                    e.ColumnIndex == chILUsagePerWeek.Index ||
                    e.ColumnIndex == chILWIPQuantity.Index ||
                    e.ColumnIndex == chILAvailableQuantity.Index ||
                    e.ColumnIndex == chILScrapQty.Index ||
                    e.ColumnIndex == chReplenishAmount.Index ||
                    e.ColumnIndex == chKanBanMaxQty.Index ||
                    e.ColumnIndex == chKanBanMinQty.Index)
                {
                    // e.Cancel keeps focus in the cell until a valid number is typed, and
                    // ValidationCancel lets callers of this control see that the last validation
                    // failed.
                    MessageBox.Show("Please enter a properly formatted numeric value", SharedConstants.MESSAGE_BOX_TITLE, MessageBoxButtons.OK);
                    e.Cancel = true;
                    ValidationCancel = true;
                }

            }
        }
        /// <summary>
        /// CheckBox Columns are not commited until the focus leaves the grid.
        /// This changes it to occur immediately
        /// So we can catch the change fast enough
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void dgvItemLocations_CurrentCellDirtyStateChanged(object sender, EventArgs e)
        {
            // Only the default-location checkbox is committed immediately; other columns keep the
            // grid's normal commit on leaving the cell.
            if (dgvItemLocations.CurrentCell.ColumnIndex == chILDefaultLocation.Index)
            {
                dgvItemLocations.CommitEdit(DataGridViewDataErrorContexts.Commit);
            }

        }

        #region Custom Editing

        /// <summary>
        /// Validates the values on the cells
        /// </summary>
        /// <param name="iRowIndex"></param>
        /// <param name="iColumnIndex"></param>
        /// <param name="oValue"></param>
        /// <returns></returns>
        private bool CheckColumnValues(int iRowIndex, int iColumnIndex, object oValue)
        {
            // Returns false when a message was produced. It always writes the cell's ErrorText,
            // empty when valid, so calling it also clears old errors. CellValidating passes the
            // text being typed, and CellFormatting passes the stored value.
            bool b_IsValid = true;
            string s_ErrorMessage = "";

            // The location only has to be present: null or whitespace-only text fails, while 0 or
            // any branch ID passes.
            if (iColumnIndex == chLocation.Index)
            {
                if (oValue == null || oValue.ToString().Trim().Length == 0)
                {
                    s_ErrorMessage = string.Format(SharedConstants.REQUIRED_FORMAT, "location");
                }
            }
            else if (iColumnIndex == chOnHandQuantity.Index)
            {                
                // Blank input (null, DBNull or empty text) counts as valid for every numeric
                // column. Non-blank text is judged by
                // SharedFunctions.IsDecimalGreaterThanOrEqualTo0, and a false result sets the
                // column's message from the shared format string.
                if (oValue != null && oValue != System.DBNull.Value && oValue.ToString() != "")
                {
                    if (!SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    {
                        s_ErrorMessage = string.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "OnHand quantity");
                    }
                }
            }
            else if (iColumnIndex == chILOrderedQuantity.Index)
            {
                if (oValue != null && oValue != System.DBNull.Value && oValue.ToString() != "")
                {
                    if (!SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    {
                        s_ErrorMessage = string.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "ordered quantity");
                    }
                }
            }
            else if (iColumnIndex == chILCommitedQuantity.Index)
            {
                if (oValue != null && oValue != System.DBNull.Value && oValue.ToString() != "")
                {
                    if (!SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    {
                        s_ErrorMessage = string.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "committed quantity");
                    }
                }
            }
            else if (iColumnIndex == chILReorderPoint.Index)
            {
                if (oValue != null && oValue != System.DBNull.Value && oValue.ToString() != "")
                {
                    if (!SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    {
                        s_ErrorMessage = string.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "reorder point");
                    }
                }
            }
            else if (iColumnIndex == chILUsagePerWeek.Index)
            {
                if (oValue != null && oValue != System.DBNull.Value && oValue.ToString() != "")
                {
                    if (!SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    {
                        s_ErrorMessage = string.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "usage per week");
                    }
                }
            }
            else if (iColumnIndex == chILWIPQuantity.Index)
            {
                if (oValue != null && oValue != System.DBNull.Value && oValue.ToString() != "")
                {
                    if (!SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    {
                        s_ErrorMessage = string.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "WIP quantity");
                    }
                }
            }
            else if (iColumnIndex == chILAvailableQuantity.Index)
            {
                if (oValue != null && oValue != System.DBNull.Value && oValue.ToString() != "")
                {
                    if (!SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    {
                        s_ErrorMessage = string.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "available quantity");
                    }
                }
            }
            else if (iColumnIndex == chILScrapQty.Index)
            {
                if (oValue != null && oValue != System.DBNull.Value && oValue.ToString() != "")
                {
                    if (!SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    {
                        s_ErrorMessage = string.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "scrap quantity");
                    }
                }
            }
            else if (iColumnIndex == chReplenishAmount.Index)
            {
                if (oValue != null && oValue != System.DBNull.Value && oValue.ToString() != "")
                {
                    if (!SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    {
                        s_ErrorMessage = string.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "replenish amount");
                    }
                }
            }
            else if (iColumnIndex == chKanBanMaxQty.Index)
            {
                if (oValue != null && oValue != System.DBNull.Value && oValue.ToString() != "")
                {
                    if (!SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    {
                        s_ErrorMessage = string.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "KanBan max quantity");
                    }
                }
            }
            else if (iColumnIndex == chKanBanMinQty.Index)
            {
                if (oValue != null && oValue != System.DBNull.Value && oValue.ToString() != "")
                {
                    if (!SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    {
                        s_ErrorMessage = string.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "KanBan min quantity");
                    }
                }
            }

            else if (iColumnIndex == chSourceLocation.Index)
            {
                // The source location is required only when transfer requests are enabled and the
                // row's method is InternalTransfer. An empty value is recognized as null, DBNull
                // or text equal to a single space.
                if (this.m_oSchedulerConfiguration.InventoryTransferRequest)
                {
                    if (this.dgvItemLocations.Rows[iRowIndex].Cells[this.chInventoryRequestMethod.Index].Value != null && this.dgvItemLocations.Rows[iRowIndex].Cells[this.chInventoryRequestMethod.Index].Value != DBNull.Value)
                    {
                        ZALDETIA.InventoryManager.InventoryRequestMethods irm = (ZALDETIA.InventoryManager.InventoryRequestMethods)this.dgvItemLocations.Rows[iRowIndex].Cells[this.chInventoryRequestMethod.Index].Value;
                        if (irm == ZALDETIA.InventoryManager.InventoryRequestMethods.InternalTransfer)
                        {
                            if (oValue == null || oValue == System.DBNull.Value || oValue.ToString() == " ")
                            {
                                s_ErrorMessage = "A source location is required for a request method of transfer";
                            }

                        }
                    }
                }
            }

            // Assigning the message unconditionally removes an earlier error from this cell once
            // the value is valid.
            dgvItemLocations.Rows[iRowIndex].Cells[iColumnIndex].ErrorText = s_ErrorMessage;
            if (!String.IsNullOrEmpty(s_ErrorMessage))
            {
                // Any cell failure marks the whole row with the shared missing-data text. When
                // this cell is valid, SharedFunctions.CheckRowErrorText decides the row-level
                // text.
                dgvItemLocations.Rows[iRowIndex].ErrorText = SharedConstants.ROW_MISSING_DATA;
                b_IsValid = false;
            }
            else
            {
                SharedFunctions.CheckRowErrorText(dgvItemLocations, iRowIndex);
            }
            return b_IsValid;
        }

        /// <summary>
        /// Handles cell formatting to clear out errors when text changes
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void dgvItemLocations_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            // CellFormatting runs each time a cell is painted, so re-checking the stored value
            // here keeps error icons in step with the data, for example after a paste or a change
            // made in code.
            if (e.ColumnIndex >= 0 && e.RowIndex >= 0)
            {
                CheckColumnValues(e.RowIndex, e.ColumnIndex, e.Value);

                SharedFunctions.FormatModifiedRows(dgvItemLocations, e.RowIndex);
            }
            // Stock-quantity cells of rows with an ItemMasterID of zero or more get a grey
            // background, matching the rows that CellBeginEdit refuses to edit.
            if ((e.ColumnIndex == chILScrapQty.Index) || (e.ColumnIndex == chILAvailableQuantity.Index) || (e.ColumnIndex == chILCommitedQuantity.Index) || (e.ColumnIndex == chILOrderedQuantity.Index) || (e.ColumnIndex == chILWIPQuantity.Index) || (e.ColumnIndex == chOnHandQuantity.Index))
            {
                if (dgvItemLocations.Rows[e.RowIndex].Cells[this.chItemLocationItemMasterID.Index].Value != null)
                {
                    int iItemMasterId = Convert.ToInt32(dgvItemLocations.Rows[e.RowIndex].Cells[this.chItemLocationItemMasterID.Index].Value);
                    if (iItemMasterId >= 0)
                    {
                        e.CellStyle.BackColor = System.Drawing.SystemColors.GrayText;
                    }
                }
            }
        }
        /// <summary>
        /// Adjusts the behavior of the combobox columns
        /// The filtered combo boxes drop down values are affected by changes in other columns
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void dgvItemLocations_CellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
            // A DataSource set on the cell overrides the column's, so only the cell being edited
            // shows the narrowed list. CellEndEdit restores the column's source.
            if (e.ColumnIndex == chILDefaultVendorID.Index)
            {
                DataGridViewComboBoxCell dgvCell = (DataGridViewComboBoxCell)dgvItemLocations[e.ColumnIndex, e.RowIndex];
                dgvCell.DataSource = m_bsDefaultVendorsFiltered;

                // Example filter for item 12 at location 3: "ItemMasterID = 12 AND
                // (ApplyToAllLocationsForItemMaster = 1 OR 3=0 OR BranchID = 3)". With location 0
                // the middle term becomes 0=0, so every vendor row for the item matches.
                int iItemMasterId = Convert.ToInt32(dgvItemLocations.Rows[e.RowIndex].Cells[this.chItemLocationItemMasterID.Index].Value);
                int iLocation = 0;
                if (dgvItemLocations.Rows[e.RowIndex].Cells[chLocation.Index].Value != null)
                {
                    iLocation = Convert.ToInt32(dgvItemLocations.Rows[e.RowIndex].Cells[chLocation.Index].Value);
                }
                string strFilter = "ItemMasterID = " + iItemMasterId.ToString() + " AND (ApplyToAllLocationsForItemMaster = 1 OR " + iLocation.ToString() + "=0 OR BranchID = " + iLocation.ToString() + ")";
                DataRow[] drArray = m_dsTrackPoint.Tables[SharedConstants.VENDORPARTLOCATIONS_TABLE].Select(strFilter);

                // With no matching vendor-part rows, the IN list content becomes 1=0 instead of a
                // list of IDs.
                if (drArray.Length == 0)
                {
                    strFilter = "1=0";
                }
                else
                {
                    strFilter = "";
                    // Builds a comma list of VendorIDs. For example, rows with vendors 4 and 9
                    // give "VendorID IN (4,9)". A vendor listed twice just appears twice in the
                    // list.
                    for (int i = 0; i < drArray.Length; i++)
                    {
                        if (strFilter.Length > 0)
                        {
                            strFilter += ",";
                        }
                        strFilter += drArray[i]["VendorID"].ToString();
                    }
                }

                m_bsDefaultVendorsFiltered.Filter = "VendorID IN (" + strFilter + ")";
            }
            else if (e.ColumnIndex == chLocation.Index)
            {
                DataGridViewComboBoxCell dgvCell = (DataGridViewComboBoxCell)dgvItemLocations[e.ColumnIndex, e.RowIndex];
                dgvCell.DataSource = m_bsLocationFiltered;

                // The location list hides branches already used by other rows of the same item,
                // but keeps this row's own branch. It also keeps only active branches plus
                // BranchID 0.
                int iItemMasterId = Convert.ToInt32(dgvItemLocations.Rows[e.RowIndex].Cells[this.chItemLocationItemMasterID.Index].Value);
                int iLocation = 0;
                if (dgvItemLocations.Rows[e.RowIndex].Cells[chLocation.Index].Value != null && dgvItemLocations.Rows[e.RowIndex].Cells[chLocation.Index].Value != System.DBNull.Value)
                {
                    iLocation = Convert.ToInt32(dgvItemLocations.Rows[e.RowIndex].Cells[chLocation.Index].Value);
                }

                string strFilter = "";
                // DataTable.Select returns current rows only, so a location row deleted but not
                // yet saved frees its branch for reuse.
                DataRow[] drArray = m_dsTrackPoint.Tables[SharedConstants.ITEMLOCATIONS_TABLE].Select("ItemMasterID = " + iItemMasterId.ToString());
                if (drArray.Length > 0)
                {
                    for (int i = 0; i < drArray.Length; i++)
                    {
                        // The int cast requires BranchID to hold an Int32 in every row of this
                        // item. TableNewRow gives new rows 0.
                        if ((int)drArray[i]["BranchID"] != iLocation)
                        {
                            if (strFilter.Length > 0)
                            {
                                strFilter += ",";
                            }
                            strFilter += drArray[i]["BranchID"].ToString();
                        }
                    }
                }
                if (strFilter.Length > 0)
                {
                    // Example: the item has branches 2, 5 and 7 and this row is at 5, giving
                    // "(IsActive = 1 OR BranchID = 0) AND  (BranchID = 5 OR BranchID NOT IN (
                    // 2,7))". Branch 5 still has to be active, unless it is 0, to stay listed.
                    strFilter = "(IsActive = 1 OR BranchID = 0) AND " + " (BranchID = " + iLocation.ToString() + " OR BranchID NOT IN ( " + strFilter + "))";
                }
                else
                {
                    strFilter = "IsActive = 1 OR BranchID = 0";
                }
                m_bsLocationFiltered.Filter = strFilter;
            }
            else if (e.ColumnIndex == chSourceLocation.Index)
            {
                // The source location can be edited only when a request method is set. With None
                // the cell is locked and the edit is cancelled.
                ZALDETIA.InventoryManager.InventoryRequestMethods irmRequestMethod = ZALDETIA.InventoryManager.InventoryRequestMethods.None;
                if (dgvItemLocations.Rows[e.RowIndex].Cells[chInventoryRequestMethod.Index].Value != null && dgvItemLocations.Rows[e.RowIndex].Cells[chInventoryRequestMethod.Index].Value != System.DBNull.Value)
                {
                    irmRequestMethod = (ZALDETIA.InventoryManager.InventoryRequestMethods)Convert.ToInt32(dgvItemLocations.Rows[e.RowIndex].Cells[chInventoryRequestMethod.Index].Value);
                }
                dgvItemLocations.Rows[e.RowIndex].Cells[e.ColumnIndex].ReadOnly =(irmRequestMethod == ZALDETIA.InventoryManager.InventoryRequestMethods.None); 
                if (irmRequestMethod == ZALDETIA.InventoryManager.InventoryRequestMethods.None)
                {
                    e.Cancel = true;
                }
                else
                {
                    DataGridViewComboBoxCell dgvCell = (DataGridViewComboBoxCell)dgvItemLocations[e.ColumnIndex, e.RowIndex];
                    dgvCell.DataSource = m_bsSourceLocationFiltered;

                    int iItemMasterId = Convert.ToInt32(dgvItemLocations.Rows[e.RowIndex].Cells[chItemLocationItemMasterID.Index].Value);
                    int iDestinationLocation = 0;
                    if (dgvItemLocations.Rows[e.RowIndex].Cells[chLocation.Index].Value != null && dgvItemLocations.Rows[e.RowIndex].Cells[chLocation.Index].Value != System.DBNull.Value)
                    {
                        iDestinationLocation = Convert.ToInt32(dgvItemLocations.Rows[e.RowIndex].Cells[chLocation.Index].Value);
                    }
                    // The list starts with "0", so BranchID 0 is always offered. Then the item's
                    // other branches are added, apart from the destination. Example: branches 2, 5
                    // and 7 with destination 5 give "BranchID IN ( 0,2,7)".
                    string strFilter = "0";
                    DataRow[] drArray = m_dsTrackPoint.Tables[SharedConstants.ITEMLOCATIONS_TABLE].Select("ItemMasterID = " + iItemMasterId.ToString());
                    if (drArray.Length > 0)
                    {
                        for (int i = 0; i < drArray.Length; i++)
                        {
                            if ((int)drArray[i]["BranchID"] != iDestinationLocation)
                            {
                                if (strFilter.Length > 0)
                                {
                                    strFilter += ",";
                                }
                                strFilter += drArray[i]["BranchID"].ToString();
                            }
                        }
                    }
                    if (strFilter.Length > 0)
                    {
                        strFilter = "BranchID IN ( " + strFilter + ")";
                    }
                    else
                    {
                        strFilter = "BranchID = 0";
                    }
                    m_bsSourceLocationFiltered.Filter = strFilter;
                }
            }
            else if (e.ColumnIndex == chInventoryRequestMethod.Index || e.ColumnIndex == chRequestTrigger.Index)
            {
                // The trigger needs a request method first. The method itself, and a trigger once
                // a method exists, can be edited only when the parent item master is flagged
                // Manufactured or Purchase. A null or DBNull flag counts as false.
                ZALDETIA.InventoryManager.InventoryRequestMethods irmRequestMethod = ZALDETIA.InventoryManager.InventoryRequestMethods.None;
                if (dgvItemLocations.Rows[e.RowIndex].Cells[chInventoryRequestMethod.Index].Value != null && dgvItemLocations.Rows[e.RowIndex].Cells[chInventoryRequestMethod.Index].Value != System.DBNull.Value)
                {
                    irmRequestMethod = (ZALDETIA.InventoryManager.InventoryRequestMethods)Convert.ToInt32(dgvItemLocations.Rows[e.RowIndex].Cells[chInventoryRequestMethod.Index].Value);
                }

                if (e.ColumnIndex == chRequestTrigger.Index && irmRequestMethod == ZALDETIA.InventoryManager.InventoryRequestMethods.None)
                {
                    dgvItemLocations.Rows[e.RowIndex].Cells[chRequestTrigger.Index].ReadOnly = (irmRequestMethod == ZALDETIA.InventoryManager.InventoryRequestMethods.None);
                    e.Cancel = true;
                }
                else
                {

                    // The new-row placeholder has no DataBoundItem, so the parent check is skipped
                    // there and the edit goes ahead.
                    if (dgvItemLocations.Rows[e.RowIndex].DataBoundItem != null)
                    {
                        DataRowView drv = (DataRowView)dgvItemLocations.Rows[e.RowIndex].DataBoundItem;
                        if (drv != null)
                        {
                            DataRow dr = drv.Row;
                            if (dr != null)
                            {
                                // The parent is found through the same relation that feeds the
                                // grid, so it is the item master whose rows are shown.
                                DataRow drParent = dr.GetParentRow(SharedConstants.ITEMMASTERS_TO_ITEMLOCATIONS_RELATION);
                                if (drParent != null)
                                {
                                    if ((drParent["Manufactured"] != null && drParent["Manufactured"] != System.DBNull.Value && (bool)drParent["Manufactured"]) || (drParent["Purchase"] != null && drParent["Purchase"] != System.DBNull.Value && (bool)drParent["Purchase"]))
                                    {
                                        dgvItemLocations.Rows[e.RowIndex].Cells[e.ColumnIndex].ReadOnly = false;
                                    }
                                    else
                                    {
                                        dgvItemLocations.Rows[e.RowIndex].Cells[e.ColumnIndex].ReadOnly = true;
                                        e.Cancel = true;
                                    }
                                }
                            }
                        }
                    }

                }
            }
            else if (e.ColumnIndex == chReplenishAmount.Index || e.ColumnIndex == chKanBanMinQty.Index || e.ColumnIndex == chKanBanMaxQty.Index)
            {
                // The replenish amount and KanBan min and max can be edited only while the row's
                // trigger is something other than None. A null or DBNull trigger counts as None.
                ZALDETIA.InventoryManager.InventoryRequestTrigger irtRequestTriger = ZALDETIA.InventoryManager.InventoryRequestTrigger.None;
                if (dgvItemLocations.Rows[e.RowIndex].Cells[chRequestTrigger.Index].Value != null && dgvItemLocations.Rows[e.RowIndex].Cells[chRequestTrigger.Index].Value != System.DBNull.Value)
                {
                    irtRequestTriger = (ZALDETIA.InventoryManager.InventoryRequestTrigger)Convert.ToInt32(dgvItemLocations.Rows[e.RowIndex].Cells[chRequestTrigger.Index].Value);
                }
                dgvItemLocations.Rows[e.RowIndex].Cells[e.ColumnIndex].ReadOnly = (irtRequestTriger == ZALDETIA.InventoryManager.InventoryRequestTrigger.None);
                if (irtRequestTriger == ZALDETIA.InventoryManager.InventoryRequestTrigger.None)
                {
                    e.Cancel = true;
                }

            }
            else if (e.ColumnIndex == chILReorderPointUnitID.Index)
            {
                // Units are limited to those whose ItemMasterID is this item's and whose Status is
                // 1. Example: units 3 and 8 give "UnitID IN (3,8) AND Status = 1". With no units
                // the list is "0" and the cell is made read-only.
                DataGridViewComboBoxCell dgvCell = (DataGridViewComboBoxCell)dgvItemLocations[e.ColumnIndex, e.RowIndex];
                dgvCell.DataSource = m_bsReorderPointUnitsFiltered;
                int iItemMasterId = Convert.ToInt32(dgvItemLocations.Rows[e.RowIndex].Cells[chItemLocationItemMasterID.Index].Value);
                string filterString = string.Empty;
                DataRow[] drArray = m_dsTrackPoint.Tables[SharedConstants.UNITSOFMEASURE_TABLE].Select("ItemMasterID = " + iItemMasterId.ToString());
                if (drArray.Length > 0)
                {
                    foreach (DataRow dr in drArray)
                    {
                        if (filterString != string.Empty)
                        {
                            filterString += ",";
                        }
                        filterString += dr["UnitID"].ToString();
                    }
                    dgvCell.ReadOnly = false;
                }
                else
                {
                    filterString += "0";
                    dgvCell.ReadOnly = true;
                }
                dgvItemLocations.EndEdit();
                m_bsReorderPointUnitsFiltered.Filter = "UnitID IN (" + filterString + ") AND Status = 1";
            }
            else if ((e.ColumnIndex == chILScrapQty.Index) || (e.ColumnIndex == chILAvailableQuantity.Index) || (e.ColumnIndex == chILCommitedQuantity.Index) || (e.ColumnIndex == chILOrderedQuantity.Index) || (e.ColumnIndex == chILWIPQuantity.Index) || (e.ColumnIndex == chOnHandQuantity.Index))
            {
                // Stock-quantity cells of rows with an ItemMasterID of zero or more are never
                // edited in the grid. This matches the skipped validation and the grey formatting.
                if (dgvItemLocations.Rows[e.RowIndex].Cells[this.chItemLocationItemMasterID.Index].Value != null)
                {
                    int iItemMasterId = Convert.ToInt32(dgvItemLocations.Rows[e.RowIndex].Cells[this.chItemLocationItemMasterID.Index].Value);
                    if (iItemMasterId >= 0)
                    {
                        e.Cancel = true;
                    }
                }

            }
            
        }

        /// <summary>
        /// Removes the filter from the ComboBoxes after edits have been committed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void dgvItemLocations_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            // Putting the unfiltered source back lets the cell show its chosen value's name even
            // when the next filter would exclude it. Removing the filter leaves the shared
            // filtered source ready for the next edit.
            if (e.ColumnIndex == this.chILDefaultVendorID.Index)
            {
                DataGridViewComboBoxCell dgvCell = (DataGridViewComboBoxCell)dgvItemLocations[e.ColumnIndex, e.RowIndex];
                dgvCell.DataSource = m_bsDefaultVendorsUnfiltered;
                m_bsDefaultVendorsFiltered.RemoveFilter();
            }
            else if (e.ColumnIndex == chLocation.Index)
            {
                DataGridViewComboBoxCell dgvCell = (DataGridViewComboBoxCell)dgvItemLocations[e.ColumnIndex, e.RowIndex];
                dgvCell.DataSource = m_bsLocationUnfiltered;
                m_bsLocationFiltered.RemoveFilter();
            }
            else if (e.ColumnIndex == chSourceLocation.Index)
            {
                // When transfer requests are disabled, these sources are null, but the column is
                // then hidden, so this branch is not reached through user edits.
                DataGridViewComboBoxCell dgvCell = (DataGridViewComboBoxCell)dgvItemLocations[e.ColumnIndex, e.RowIndex];
                dgvCell.DataSource = m_bsSourceLocationUnfiltered;
                m_bsSourceLocationFiltered.RemoveFilter();
            }
            else if (e.ColumnIndex == chILReorderPointUnitID.Index)
            {
                DataGridViewComboBoxCell dgvCell = (DataGridViewComboBoxCell)dgvItemLocations[e.ColumnIndex, e.RowIndex];
                dgvCell.DataSource = m_bsReorderPointUnitsUnfiltered;
                m_bsReorderPointUnitsFiltered.RemoveFilter();
            }
        }
        #endregion
        /// <summary>
        /// Handles exceptions that occur in the datagridview
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void dgvItemLocations_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            // Handles grid conversion and binding failures. ThrowException is left at its default
            // of false, so the grid does not rethrow after the dialog.
            if (e.Exception != null)
            {
                string strColumnName = "";
                if (dgvItemLocations.Columns != null && dgvItemLocations.Columns.Count >= e.ColumnIndex)
                {
                    strColumnName = dgvItemLocations.Columns[e.ColumnIndex].HeaderText;
                }

                string strValue = "";
                if (dgvItemLocations.Rows != null && dgvItemLocations.Rows.Count >= e.RowIndex && dgvItemLocations.Rows[e.RowIndex].Cells[e.ColumnIndex].Value != null && dgvItemLocations.Rows[e.RowIndex].Cells[e.ColumnIndex].Value != System.DBNull.Value)
                {
                    strValue = dgvItemLocations.Rows[e.RowIndex].Cells[e.ColumnIndex].Value.ToString();
                }
                else
                {
                    // Used whenever the cell's value is null or DBNull, or the row bounds check
                    // fails.
                    strValue = "Not Available";
                }

                // The dialog gets a new exception naming the column header and the offending
                // value; the grid's original exception is not passed on.
                ZALDETIA.Errorhandler.ErrorHandler errorHandler = new ZALDETIA.Errorhandler.ErrorHandler(new Exception("The " + strColumnName + " column has an invalid value of: \"" + strValue + "\""));
                errorHandler.ShowDialog();
                // A form shown with ShowDialog is not disposed when it closes, so it is disposed
                // here.
                errorHandler.Dispose();
            }
        }
        #endregion

        #region Grid Clipboard Functions

        /// <summary>
        /// Copies the Selcted rows
        /// </summary>
        public void CopySelected()
        {
            // The designer sets ClipboardCopyMode to EnableWithoutHeaderText, so the copied cells
            // carry no column headers.
            SharedFunctions.CopyFromDataGrid(dgvItemLocations);
        }

        /// <summary>
        /// Pastes into selected Rows
        /// </summary>
        public void PasteToGrid()
        {
            // Only the location column's property name is given to the paste helper as a column to
            // validate.
            System.Collections.Generic.List<string> columnNamesToValidate = new System.Collections.Generic.List<string>();
            columnNamesToValidate.Add(chLocation.DataPropertyName);
            SharedFunctions.PasteToDataGrid(dgvItemLocations, m_dsTrackPoint.Tables[SharedConstants.ITEMLOCATIONS_TABLE], columnNamesToValidate);
        }

        public void SelectAll()
        {
            // Selects every cell the grid's selection mode allows.
            dgvItemLocations.SelectAll();
        }

        #endregion

        /// <summary>
        /// Validates and commits any pending edits in the grid
        /// </summary>
        public void CommitCurrentChanges()
        {
            // Validate raises validation for the focused control, which runs CellValidating on a
            // cell being edited. EndCurrentEdit then pushes the row's pending edit into its
            // DataRow. Validating first lets a typed value reach the row before the row edit is
            // ended.
            this.Validate();
            if (dgvItemLocations != null && dgvItemLocations.DataSource != null)
            {
                dgvItemLocations.BindingContext[dgvItemLocations.DataSource, dgvItemLocations.DataMember].EndCurrentEdit();
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether [validation cancel].
        /// </summary>
        /// <value><c>true</c> if [validation cancel]; otherwise, <c>false</c>.</value>
        public bool ValidationCancel { get; set; }
    }
}
