/*
 * Edits the vendor part location rows that belong to the current item master, shown in a grid with
 * toolbar combos that filter those rows by location and vendor. Initialize must be called once,
 * with the shared DataSet and the item master BindingSource, before anything else, because every
 * other method reads the fields it fills. The grid is bound through the
 * item-master-to-vendor-part-locations relation, so its rows follow the item master position.
 * While a location, vendor or unit combo cell is edited, CellBeginEdit gives that cell a filtered
 * list and CellEndEdit gives back the full one. CheckColumnValues sets error text during
 * formatting and also decides whether validation blocks the edit.
 */
using System;
using System.Data;
using System.Windows.Forms;

namespace TrackPointMaintenance
{
    public partial class VendorPartLocationsControl : UserControl
    {
        #region Member Variables

        /// <summary>
        /// The shared DataSet passed to Initialize. Every lookup table, the filter combos and the
        /// new-row handler read from it.
        /// </summary>
        private DataSet m_dsTrackPoint;
        /// <summary>
        /// Child BindingSource over the item master BindingSource, following the relation. Its
        /// Filter is set by SetVendorPartLocationFilters, and its CurrencyManager supplies the
        /// parent ID for new rows.
        /// </summary>
        private BindingSource m_bsVendorPartLocations;

        /// <summary>
        /// Each lookup column has two BindingSources, each over its own new DataView. The
        /// unfiltered one is the column's list, so every row can still show names for any stored
        /// ID. The filtered one is handed only to the cell being edited, and because the DataViews
        /// are separate its Filter never touches the column's list.
        /// </summary>
        private BindingSource m_bsBranchesUnFiltered;
        private BindingSource m_bsBranchesFiltered;
        private BindingSource m_bsVendorsUnFiltered;
        private BindingSource m_bsVendorsFiltered;

        /// <summary>
        /// The four unit columns each get their own pair. Filtering one unit column's list during
        /// an edit therefore leaves the other three unchanged.
        /// </summary>
        private BindingSource m_bsMaxOrderQuantityUnitsUnfiltered;
        private BindingSource m_bsMaxOrderQuantityUnitsFiltered;
        private BindingSource m_bsMinReorderQuantityUnitsUnfiltered;
        private BindingSource m_bsMinReorderQuantityUnitsFiltered;
        private BindingSource m_bsFixedReorderQuantityUnitsUnfiltered;
        private BindingSource m_bsFixedReorderQuantityUnitsFiltered;
        private BindingSource m_bsBaseCostUnitsFiltered;
        private BindingSource m_bsBaseCostUnitsUnfiltered;

        #endregion

        #region Constructor

        public VendorPartLocationsControl()
        {
            InitializeComponent();
        }

        #endregion

        #region Public Properties

        /// <summary>
        /// Set to true only when CellValidating blocks a numeric cell, and reset to false at the
        /// start of every cell validation. Callers can read it after validation to see whether the
        /// last attempt was refused.
        /// </summary>
        public bool ValidationCancel { get; set; }

        #endregion

        #region Public Methods

        /// <summary>
        /// Binds the grid and its lookups. The order matters: m_bsVendorPartLocations must exist
        /// before SetupFilters binds the combos, because their SelectedIndexChanged handlers filter
        /// it. The TableNewRow hook is added last.
        /// </summary>
        public void Initialize(DataSet dsTrackPoint, BindingSource bsItemMasters)
        {
            m_dsTrackPoint = dsTrackPoint;

            // Columns come only from the designer, whose DataPropertyName values map them to table
            // fields.
            dgvVendorPartLocations.AutoGenerateColumns = false;

            m_bsVendorPartLocations = new BindingSource();
            m_bsVendorPartLocations.DataSource = bsItemMasters;
            // Binding through the relation name makes the grid list only the child rows of the
            // item master currently selected in bsItemMasters.
            m_bsVendorPartLocations.DataMember = SharedConstants.ITEMMASTERS_TO_VENDORPARTLOCATIONS_RELATION;
            dgvVendorPartLocations.DataSource = m_bsVendorPartLocations;

            SetupVendorPartLocationsGrid();
            SetupFilters();

            m_dsTrackPoint.Tables[SharedConstants.VENDORPARTLOCATIONS_TABLE].TableNewRow += new DataTableNewRowEventHandler(VendorPartLocationsControl_TableNewRow);
        }

        /// <summary>
        /// Validate runs validation on the focused control. EndCurrentEdit then pushes any pending
        /// row edit from the grid's currency manager into the DataTable, so callers see the
        /// committed values.
        /// </summary>
        public void CommitCurrentChanges()
        {
            Validate();

            if (dgvVendorPartLocations != null && dgvVendorPartLocations.DataSource != null)
            {
                dgvVendorPartLocations.BindingContext[dgvVendorPartLocations.DataSource, dgvVendorPartLocations.DataMember].EndCurrentEdit();
            }
        }

        /// <summary>
        /// Copying and pasting are done by SharedFunctions. The paste call also receives the vendor
        /// part locations table along with the grid.
        /// </summary>
        public void CopySelected()
        {
            SharedFunctions.CopyFromDataGrid(dgvVendorPartLocations);
        }

        public void PasteToGrid()
        {
            SharedFunctions.PasteToDataGrid(dgvVendorPartLocations, m_dsTrackPoint.Tables[SharedConstants.VENDORPARTLOCATIONS_TABLE]);
        }

        public void SelectAll()
        {
            dgvVendorPartLocations.SelectAll();
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Builds the filtered and unfiltered lookup sources for the six combo columns and attaches
        /// the unfiltered ones to the columns. Each column shows the Name or UnitName field and
        /// stores the ID field.
        /// </summary>
        private void SetupVendorPartLocationsGrid()
        {
            m_bsBranchesUnFiltered = new BindingSource();
            m_bsBranchesUnFiltered.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.BRANCHES_TABLE]);

            m_bsBranchesFiltered = new BindingSource();
            m_bsBranchesFiltered.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.BRANCHES_TABLE]);

            chLocation.DataSource = m_bsBranchesUnFiltered;
            chLocation.DisplayMember = "Name";
            chLocation.ValueMember = "BranchID";

            m_bsVendorsFiltered = new BindingSource();
            m_bsVendorsFiltered.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.VENDORS_TABLE]);

            m_bsVendorsUnFiltered = new BindingSource();
            m_bsVendorsUnFiltered.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.VENDORS_TABLE]);

            chVendor.DataSource = m_bsVendorsUnFiltered;
            chVendor.DisplayMember = "Name";
            chVendor.ValueMember = "VendorID";

            m_bsMaxOrderQuantityUnitsFiltered = new BindingSource();
            m_bsMaxOrderQuantityUnitsFiltered.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.UNITSOFMEASURE_TABLE]);

            m_bsMaxOrderQuantityUnitsUnfiltered = new BindingSource();
            m_bsMaxOrderQuantityUnitsUnfiltered.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.UNITSOFMEASURE_TABLE]);

            chMaxOrderQuantityUnitID.DataSource = m_bsMaxOrderQuantityUnitsUnfiltered;
            chMaxOrderQuantityUnitID.DisplayMember = "UnitName";
            chMaxOrderQuantityUnitID.ValueMember = "UnitID";

            m_bsMinReorderQuantityUnitsFiltered = new BindingSource();
            m_bsMinReorderQuantityUnitsFiltered.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.UNITSOFMEASURE_TABLE]);

            m_bsMinReorderQuantityUnitsUnfiltered = new BindingSource();
            m_bsMinReorderQuantityUnitsUnfiltered.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.UNITSOFMEASURE_TABLE]);

            chMinReorderQuantityUnitID.DataSource = m_bsMinReorderQuantityUnitsUnfiltered;
            chMinReorderQuantityUnitID.DisplayMember = "UnitName";
            chMinReorderQuantityUnitID.ValueMember = "UnitID";

            m_bsFixedReorderQuantityUnitsFiltered = new BindingSource();
            m_bsFixedReorderQuantityUnitsFiltered.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.UNITSOFMEASURE_TABLE]);

            m_bsFixedReorderQuantityUnitsUnfiltered = new BindingSource();
            m_bsFixedReorderQuantityUnitsUnfiltered.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.UNITSOFMEASURE_TABLE]);

            chFixedReorderQuantityUnitID.DataSource = m_bsFixedReorderQuantityUnitsUnfiltered;
            chFixedReorderQuantityUnitID.DisplayMember = "UnitName";
            chFixedReorderQuantityUnitID.ValueMember = "UnitID";

            m_bsBaseCostUnitsFiltered = new BindingSource();
            m_bsBaseCostUnitsFiltered.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.UNITSOFMEASURE_TABLE]);

            m_bsBaseCostUnitsUnfiltered = new BindingSource();
            m_bsBaseCostUnitsUnfiltered.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.UNITSOFMEASURE_TABLE]);

            chBaseCostUnitID.DataSource = m_bsBaseCostUnitsUnfiltered;
            chBaseCostUnitID.DisplayMember = "UnitName";
            chBaseCostUnitID.ValueMember = "UnitID";
        }

        /// <summary>
        /// Binds the two toolbar filter combos straight to the Branches and Vendors tables. Their
        /// SelectedValue is the BranchID or VendorID that SetVendorPartLocationFilters and the
        /// new-row handler parse.
        /// </summary>
        private void SetupFilters()
        {
            BindingSource bsLocation = new BindingSource();
            bsLocation.DataSource = m_dsTrackPoint.Tables[SharedConstants.BRANCHES_TABLE];

            tscboLocation.ComboBox.DataSource = bsLocation;
            tscboLocation.ComboBox.DisplayMember = "Name";
            tscboLocation.ComboBox.ValueMember = "BranchID";

            BindingSource bsVendor = new BindingSource();
            bsVendor.DataSource = m_dsTrackPoint.Tables[SharedConstants.VENDORS_TABLE];

            tscboVendor.ComboBox.DataSource = bsVendor;
            tscboVendor.ComboBox.DisplayMember = "Name";
            tscboVendor.ComboBox.ValueMember = "VendorID";
        }

        /// <summary>
        /// Checks one cell value, writes its cell error text, and returns false if the value fails.
        /// Location, vendor and vendor part number are required. For these a null value, or one
        /// whose text is blank after Trim, fails; DBNull's text is empty, so it fails too. Lead
        /// time and the five decimal columns accept null, DBNull or empty text, and otherwise must
        /// pass the SharedFunctions non-negative check. Lead time uses the integer check and the
        /// others use the decimal check. Any other column gets its error text cleared.
        /// </summary>
        private bool CheckColumnValues(int iRowIndex, int iColumnIndex, object oValue)
        {
            bool bReturn = true;
            string sErrorMessage = "";

            if (iColumnIndex == chLocation.Index)
            {
                if (oValue == null || oValue.ToString().Trim().Length == 0)
                {
                    sErrorMessage = string.Format(SharedConstants.REQUIRED_FORMAT, "location");
                }
            }
            else if (iColumnIndex == chVendor.Index)
            {
                if (oValue == null || oValue.ToString().Trim().Length == 0)
                {
                    sErrorMessage = string.Format(SharedConstants.REQUIRED_FORMAT, "vendor");
                }
            }
            else if (iColumnIndex == chVendorPartNumber.Index)
            {
                if (oValue == null || string.IsNullOrEmpty(oValue.ToString().Trim()))
                {
                    sErrorMessage = string.Format(SharedConstants.REQUIRED_FORMAT, "vendor part number");
                }
            }
            else if (iColumnIndex == chLeadTime.Index)
            {
                if (oValue != null && oValue != DBNull.Value && oValue.ToString() != "")
                {
                    if (!SharedFunctions.IsIntGreaterThanOrEqualTo0(oValue.ToString()))
                    {
                        sErrorMessage = string.Format(SharedConstants.NUMERIC_INTEGER_FORMAT, "lead time");
                    }
                }
            }
            else if (iColumnIndex == chBaseCost.Index)
            {
                if (oValue != null && oValue != DBNull.Value && oValue.ToString() != "")
                {
                    if (!SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    {
                        sErrorMessage = string.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "base cost");
                    }
                }
            }
            else if (iColumnIndex == chMaxOrderQuantity.Index)
            {
                if (oValue != null && oValue != DBNull.Value && oValue.ToString() != "")
                {
                    if (!SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    {
                        sErrorMessage = string.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "maximum order quantity");
                    }
                }
            }
            else if (iColumnIndex == chMinReorderQuantity.Index)
            {
                if (oValue != null && oValue != DBNull.Value && oValue.ToString() != "")
                {
                    if (!SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    {
                        sErrorMessage = string.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "minimum reorder quantity");
                    }
                }
            }
            else if (iColumnIndex == chFixedReorderQuantity.Index)
            {
                if (oValue != null && oValue != DBNull.Value && oValue.ToString() != "")
                {
                    if (!SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    {
                        sErrorMessage = string.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "fixed reorder quantity");
                    }
                }
            }
            else if (iColumnIndex == chMaxPurchaseOrderCost.Index)
            {
                if (oValue != null && oValue != DBNull.Value && oValue.ToString() != "")
                {
                    if (!SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    {
                        sErrorMessage = string.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "maximum purchase order cost");
                    }
                }
            }

            // This runs even when the message is empty, so a corrected cell loses its old error
            // text.
            dgvVendorPartLocations.Rows[iRowIndex].Cells[iColumnIndex].ErrorText = sErrorMessage;

            // A failing cell marks the whole row as missing data. A passing cell hands the row to
            // SharedFunctions.CheckRowErrorText instead.
            if (!String.IsNullOrEmpty(sErrorMessage))
            {
                dgvVendorPartLocations.Rows[iRowIndex].ErrorText = SharedConstants.ROW_MISSING_DATA;
                bReturn = false;
            }
            else
            {
                SharedFunctions.CheckRowErrorText(dgvVendorPartLocations, iRowIndex);
            }

            return bReturn;
        }

        /// <summary>
        /// Builds the grid filter from the two toolbar combos. Only values that parse as integers
        /// greater than 0 add a clause. For example, location 5 and vendor 12 give "BranchID = 5
        /// AND VendorID = 12 ". If neither qualifies, the filter is an empty string, which shows
        /// every child row.
        /// </summary>
        private void SetVendorPartLocationFilters()
        {
            // Null until Initialize has run. Combo events raised earlier are ignored.
            if (m_bsVendorPartLocations != null)
            {
                // Commits the pending edit before the filter changes, because the new filter may
                // hide the row being edited.
                CommitCurrentChanges();

                string sFilter = "";

                if (tscboLocation.ComboBox.SelectedValue != null)
                {
                    int iLocationValue = -1;

                    if (int.TryParse(tscboLocation.ComboBox.SelectedValue.ToString(), out iLocationValue))
                    {
                        if (iLocationValue > 0)
                        {
                            sFilter += "BranchID = " + iLocationValue.ToString() + " ";
                        }
                    }
                }

                if (tscboVendor.ComboBox.SelectedValue != null)
                {
                    int iVendorValue = -1;

                    if (int.TryParse(tscboVendor.ComboBox.SelectedValue.ToString(), out iVendorValue))
                    {
                        if (iVendorValue > 0)
                        {
                            // AND is added only when a location clause already exists, so a
                            // vendor-only filter starts directly with VendorID.
                            if (sFilter.Length > 0)
                            {
                                sFilter += "AND ";
                            }

                            sFilter += "VendorID = " + iVendorValue.ToString() + " ";
                        }
                    }
                }

                m_bsVendorPartLocations.Filter = sFilter;
            }
        }

        #endregion

        #region Control Event Handlers

        /// <summary>
        /// Shows any grid data error in the ErrorHandler dialog and disposes the dialog once it
        /// closes. An event with no exception is ignored.
        /// </summary>
        private void dgvVendorPartLocations_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            if (e.Exception != null)
            {
                ZALDETIA.Errorhandler.ErrorHandler ehError = new ZALDETIA.Errorhandler.ErrorHandler(e.Exception);
                ehError.ShowDialog();
                ehError.Dispose();
            }
        }

        /// <summary>
        /// Runs for every cell that is painted, so error text is kept current on rows that have
        /// never been edited. Header cells have index -1 and are skipped.
        /// </summary>
        private void dgvVendorPartLocations_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            if (e.ColumnIndex >= 0 && e.RowIndex >= 0)
            {
                // Check the column(s) for errors - Display Text if there are any.
                CheckColumnValues(e.RowIndex, e.ColumnIndex, e.Value);
                // Format the cell(s) for changes
                SharedFunctions.FormatModifiedRows(dgvVendorPartLocations, e.RowIndex);
            }
        }

        /// <summary>
        /// Checks the text the user typed (FormattedValue). Only the six numeric columns block
        /// leaving the cell and show a message box. A missing location, vendor or part number shows
        /// error text only, and the user can move on.
        /// </summary>
        private void dgvVendorPartLocations_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            ValidationCancel = false;

            // Only check the column(s) for errors
            if (!CheckColumnValues(e.RowIndex, e.ColumnIndex, e.FormattedValue))
            {
                if (e.ColumnIndex == chLeadTime.Index || e.ColumnIndex == chBaseCost.Index || e.ColumnIndex == chMaxOrderQuantity.Index ||
                    e.ColumnIndex == chMinReorderQuantity.Index || e.ColumnIndex == chFixedReorderQuantity.Index || e.ColumnIndex == chMaxPurchaseOrderCost.Index)
                {
                    MessageBox.Show("Please enter a properly formatted numeric value", SharedConstants.MESSAGE_BOX_TITLE, MessageBoxButtons.OK);
                    e.Cancel = true;
                    ValidationCancel = true;
                }
            }
        }

        /// <summary>
        /// Replaces the edited combo cell's list with a filtered copy that CellEndEdit later
        /// restores. Location lists only branches that have an item location row for this row's
        /// item master. Vendor lists vendor 0 and vendors whose IsDeleted is null or 0. A unit
        /// column lists this item master's units with Status 1.
        /// </summary>
        private void dgvVendorPartLocations_CellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
            bool bMinReorderQuantityUnitID = (e.ColumnIndex == chMinReorderQuantityUnitID.Index);
            bool bFixedReorderQuantityUnitID = (e.ColumnIndex == chFixedReorderQuantityUnitID.Index);
            bool bMaxOrderQuantityUnitID = (e.ColumnIndex == chMaxOrderQuantityUnitID.Index);
            bool bBaseCostUnitID = (e.ColumnIndex == chBaseCostUnitID.Index);

            if (e.ColumnIndex == chLocation.Index)
            {
                DataGridViewComboBoxCell dgvcboLocation = (DataGridViewComboBoxCell)dgvVendorPartLocations[e.ColumnIndex, e.RowIndex];
                dgvcboLocation.DataSource = m_bsBranchesFiltered;

                // Filter the bindingsource for the combo box to only those locations that have an item location record
                // for the part we are working on.
                int iItemMasterID = Convert.ToInt32(dgvVendorPartLocations.Rows[e.RowIndex].Cells[chItemMasterID.Index].Value);

                string sLocationFilter = "ItemMasterID = " + iItemMasterID.ToString();

                DataRow[] rowArLocations = m_dsTrackPoint.Tables[SharedConstants.ITEMLOCATIONS_TABLE].Select(sLocationFilter);

                if (rowArLocations.Length == 0)
                {
                    sLocationFilter = "1=0";
                }
                else
                {
                    // The list starts with "0", so branch 0 is always allowed and every later ID
                    // is preceded by a comma. For example, item location rows with BranchID 3 and
                    // 7 give "BranchID IN (0,3,7)".
                    sLocationFilter = "0";

                    for (int iIndex = 0; iIndex < rowArLocations.Length; iIndex++)
                    {
                        if (sLocationFilter.Length > 0)
                        {
                            sLocationFilter += ",";
                        }
                        sLocationFilter += rowArLocations[iIndex]["BranchID"].ToString();
                    }
                }

                m_bsBranchesFiltered.Filter = "BranchID IN (" + sLocationFilter + ")";
            }
            else if (e.ColumnIndex == chVendor.Index)
            {
                DataGridViewComboBoxCell dgvcboVendor = (DataGridViewComboBoxCell)dgvVendorPartLocations[e.ColumnIndex, e.RowIndex];
                dgvcboVendor.DataSource = m_bsVendorsFiltered;

                // VendorID 0 stays selectable alongside non-deleted vendors. New rows can default
                // to VendorID 0 when the vendor filter combo's value does not parse.
                m_bsVendorsFiltered.Filter = "VendorID = 0 OR IsDeleted IS NULL OR IsDeleted = 0";
            }
            else if (bMinReorderQuantityUnitID || bFixedReorderQuantityUnitID || bMaxOrderQuantityUnitID || bBaseCostUnitID)
            {
                // All four unit columns share the code below. The flags choose which filtered
                // BindingSource the cell gets and which one is filtered.
                DataGridViewComboBoxCell dgvcbo = (DataGridViewComboBoxCell)dgvVendorPartLocations[e.ColumnIndex, e.RowIndex];

                if (bMinReorderQuantityUnitID)
                {
                    dgvcbo.DataSource = m_bsMinReorderQuantityUnitsFiltered;
                }
                else if (bFixedReorderQuantityUnitID)
                {
                    dgvcbo.DataSource = m_bsFixedReorderQuantityUnitsFiltered;
                }
                else if (bMaxOrderQuantityUnitID)
                {
                    dgvcbo.DataSource = m_bsMaxOrderQuantityUnitsFiltered;
                }
                else
                {
                    dgvcbo.DataSource = m_bsBaseCostUnitsFiltered;
                }


                int iItemMasterID = Convert.ToInt32(dgvVendorPartLocations.Rows[e.RowIndex].Cells[chItemMasterID.Index].Value);
                string sUnitsFilter = string.Empty;

                // Units are matched to the part by the ItemMasterID column of the units of measure
                // table.
                DataRow[] rowArUoMs = m_dsTrackPoint.Tables[SharedConstants.UNITSOFMEASURE_TABLE].Select("ItemMasterID = " + iItemMasterID.ToString());

                if (rowArUoMs.Length > 0)
                {
                    foreach (DataRow dr in rowArUoMs)
                    {
                        if (string.Empty != sUnitsFilter)
                        {
                            sUnitsFilter += ",";
                        }
                        // For example, unit rows with UnitID 4 and 9 give "UnitID IN (4,9) AND
                        // Status = 1".
                        sUnitsFilter += dr["UnitID"].ToString();
                    }

                    // Make sure the cell is read/write (not read-only) since it can have UoMs assigned to it.
                    dgvcbo.ReadOnly = false;
                }
                else
                {
                    // Make sure the cell is read-only since it has no UoMs assigned to it.
                    sUnitsFilter += "0";
                    // Without any units the list becomes "UnitID IN (0)". The cell is also made
                    // read-only so no choice can be made.
                    dgvcbo.ReadOnly = true;
                }

                // Force the current cell to "end/cancel" editing so CellBeginEdit fires again.
                // This is needed because CellBeginEdit obviously fires before binding takes place
                // and, therefore, the bindingsources are null at that point and have to be rebuilt
                // every time CellBeginEdit fires.
                dgvVendorPartLocations.EndEdit();

                if (bMinReorderQuantityUnitID)
                {
                    m_bsMinReorderQuantityUnitsFiltered.Filter = "UnitID IN (" + sUnitsFilter + ") AND Status = 1";
                }
                else if (bFixedReorderQuantityUnitID)
                {
                    m_bsFixedReorderQuantityUnitsFiltered.Filter = "UnitID IN (" + sUnitsFilter + ") AND Status = 1";
                }
                else if (bMaxOrderQuantityUnitID)
                {
                    m_bsMaxOrderQuantityUnitsFiltered.Filter = "UnitID IN (" + sUnitsFilter + ") AND Status = 1";
                }
                else if (bBaseCostUnitID)
                {
                    m_bsBaseCostUnitsFiltered.Filter = "UnitID IN (" + sUnitsFilter + ") AND Status = 1";
                }
            }
        }

        /// <summary>
        /// Gives the edited cell back its column's unfiltered list and clears the filtered source's
        /// filter. Each combo column is handled separately, and other columns fall through
        /// unchanged.
        /// </summary>
        private void dgvVendorPartLocations_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            if (e.ColumnIndex == chLocation.Index)
            {
                DataGridViewComboBoxCell dgvcboLocation = (DataGridViewComboBoxCell)dgvVendorPartLocations[e.ColumnIndex, e.RowIndex];
                dgvcboLocation.DataSource = m_bsBranchesUnFiltered;

                // RemoveFilter resets the filtered source so the next CellBeginEdit starts from
                // all branches before applying its own filter.
                m_bsBranchesFiltered.RemoveFilter();
            }
            else if (e.ColumnIndex == chVendor.Index)
            {
                DataGridViewComboBoxCell dgvcboVendor = (DataGridViewComboBoxCell)dgvVendorPartLocations[e.ColumnIndex, e.RowIndex];
                dgvcboVendor.DataSource = m_bsVendorsUnFiltered;

                m_bsVendorsFiltered.RemoveFilter();
            }
            else if (e.ColumnIndex == chMinReorderQuantityUnitID.Index)
            {
                DataGridViewComboBoxCell dgvcbo = (DataGridViewComboBoxCell)dgvVendorPartLocations[e.ColumnIndex, e.RowIndex];
                dgvcbo.DataSource = m_bsMinReorderQuantityUnitsUnfiltered;

                m_bsMinReorderQuantityUnitsFiltered.RemoveFilter();
            }
            else if (e.ColumnIndex == chMaxOrderQuantityUnitID.Index)
            {
                DataGridViewComboBoxCell dgvcbo = (DataGridViewComboBoxCell)dgvVendorPartLocations[e.ColumnIndex, e.RowIndex];
                dgvcbo.DataSource = m_bsMaxOrderQuantityUnitsUnfiltered;

                m_bsMaxOrderQuantityUnitsFiltered.RemoveFilter();
            }
            else if (e.ColumnIndex == chFixedReorderQuantityUnitID.Index)
            {
                DataGridViewComboBoxCell dgvcbo = (DataGridViewComboBoxCell)dgvVendorPartLocations[e.ColumnIndex, e.RowIndex];
                dgvcbo.DataSource = m_bsFixedReorderQuantityUnitsUnfiltered;

                m_bsFixedReorderQuantityUnitsFiltered.RemoveFilter();
            }
            else if (e.ColumnIndex == chBaseCostUnitID.Index)
            {
                DataGridViewComboBoxCell dgvcbo = (DataGridViewComboBoxCell)dgvVendorPartLocations[e.ColumnIndex, e.RowIndex];
                dgvcbo.DataSource = m_bsBaseCostUnitsUnfiltered;

                m_bsBaseCostUnitsFiltered.RemoveFilter();
            }
        }

        /// <summary>
        /// Fills defaults whenever any new row is created in the vendor part locations table,
        /// including rows made by paste or by the grid.
        /// </summary>
        private void VendorPartLocationsControl_TableNewRow(object sender, DataTableNewRowEventArgs e)
        {
            // Set the values for the new row that need set
            CurrencyManager cmMasters = (CurrencyManager)m_bsVendorPartLocations.CurrencyManager;
            // Position is -1 when the current list is empty. In that case the new row is tied to
            // the current item master through the relation instead.
            if (cmMasters.Position >= 0)
            {
                // The current row of the vendor part locations list is a sibling child of the same
                // item master. Copying its ItemMasterID ties the new row to that parent.
                e.Row[chItemMasterID.DataPropertyName] = ((DataRowView)cmMasters.Current).Row[chItemMasterID.DataPropertyName];
            }
            else
            {
                SharedFunctions.SetParentToCurrentItemMaster(m_bsVendorPartLocations, e.Row, m_dsTrackPoint.Relations[SharedConstants.ITEMMASTERS_TO_VENDORPARTLOCATIONS_RELATION]);
            }

            // Location starts at 0. Vendor starts at -1 and keeps that value only when the vendor
            // combo has no SelectedValue. If the text does not parse, int.TryParse sets the out
            // value to 0.
            int iLocationValue = 0;
            int iVendorValue = -1;

            if (tscboLocation.ComboBox.SelectedValue != null)
            {
                int.TryParse(tscboLocation.ComboBox.SelectedValue.ToString(), out iLocationValue);
            }

            if (tscboVendor.ComboBox.SelectedValue != null)
            {
                int.TryParse(tscboVendor.ComboBox.SelectedValue.ToString(), out iVendorValue);
            }

            // The new row takes whichever location and vendor the toolbar filters currently show,
            // so it remains visible under the active filter.
            e.Row[chLocation.DataPropertyName] = iLocationValue;
            e.Row[chVendor.DataPropertyName] = iVendorValue;
            e.Row[chVendorPartNumber.DataPropertyName] = "";
            // Lead time and base cost start at 0, and part number and description start empty.
            // Numeric checks pass for 0, but the required part number check flags the empty string
            // until it is filled.
            e.Row[chLeadTime.DataPropertyName] = 0;
            e.Row[chBaseCost.DataPropertyName] = 0;
            e.Row[chPartDescription.DataPropertyName] = "";
        }

        /// <summary>
        /// Either combo change rebuilds the grid filter from both combos.
        /// </summary>
        private void tscboLocation_SelectedIndexChanged(object sender, EventArgs e)
        {
            SetVendorPartLocationFilters();
        }

        private void tscboVendor_SelectedIndexChanged(object sender, EventArgs e)
        {
            SetVendorPartLocationFilters();
        }

        #endregion
    }
}
