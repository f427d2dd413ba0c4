using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.Errorhandler;

namespace TrackPointMaintenance
{
    public partial class ParadigmPlusPartsControl : UserControl
    {
        #region variables

        //variables used to populate comboboxes
        DataSet m_oTrackPointData;

        //bindinsource for paradigm plus parts
        private BindingSource m_bsParadigmPlusParts;

        //used for database operations
        private TrackPointMaintenanceDataAccess m_oDataAccess;

        //flag indicating invalid data
        private bool m_InvalidData;

        #endregion

        #region constructor

        public ParadigmPlusPartsControl()
        {
            InitializeComponent();
        }

        #endregion

        #region public methods

        /// <summary>
        /// Initializes the user control for paradigm plus paart maintenance
        /// </summary>
        /// <param name="TrackPointData">Dataset containing combobox values</param>
        /// <param name="DataAccess">Database operation object</param>
        public void Initialize(DataSet TrackPointData, BindingSource ItemMasterData, TrackPointMaintenanceDataAccess DataAccess)
        {
            //set global variables
            m_oTrackPointData = TrackPointData;

            m_oDataAccess = DataAccess;

            //turn off autogenerate for the grid
            dgvParadigmPlusParts.AutoGenerateColumns = false;

            //set null value for comboboxes to null if value not found
            chBrand.DefaultCellStyle.NullValue = null;
            // Without a null NullValue an unmatched ID would show a placeholder instead of an
            // empty combobox cell.
            chCatalog.DefaultCellStyle.NullValue = null;
            chProduct.DefaultCellStyle.NullValue = null;
            chStyleShape.DefaultCellStyle.NullValue = null;

            //set combobox data sources
            SetupComboboxColumns();

            //initialize the datasource bindingsource
            m_bsParadigmPlusParts = new BindingSource();
            // Binding through the item master relation shows only the parts of the current item
            // master; the grid follows the selection on ItemMasterData.
            m_bsParadigmPlusParts.DataSource = ItemMasterData;
            m_bsParadigmPlusParts.DataMember = SharedConstants.ITEMMASTERS_TO_PARADIGMPLUSPARTS_PARTS_RELATION;

            //set the datasource for the grid
            dgvParadigmPlusParts.DataSource = m_bsParadigmPlusParts;

            //create an event handler for the table newrow event
            m_oTrackPointData.Tables[SharedConstants.PARADIGMPLUSPARTS_PARTS_TABLE].TableNewRow += new DataTableNewRowEventHandler(ParadigmPlusPartsControl_TableNewRow);
        }

        /// <summary>
        /// Ends the editing on the current cell and pushes any changes to the grid's datasource, used before saving data.
        /// </summary>
        public void CommitCurrentChanges()
        {
            this.Validate();

            if (dgvParadigmPlusParts != null && dgvParadigmPlusParts.DataSource != null)
            {
                // EndCurrentEdit pushes the pending row edit into the DataTable, which Validate
                // alone does not do for a row that is still being edited.
                dgvParadigmPlusParts.BindingContext[dgvParadigmPlusParts.DataSource, dgvParadigmPlusParts.DataMember].EndCurrentEdit();
            }
        }

        /// <summary>
        /// Determines if the specified part is valid for export to Paradigm Plus.
        /// </summary>
        /// <param name="Part">The part (DataRow) for which to check validity.</param>
        /// <returns>True if the part is valid for export, false otherwise.</returns>
        public bool IsPartValid(DataRow Part)
        {
            bool bPartIsValid = true;
            string sError = null;

            DateTime? dtAvailableDate = Part["AvailableDate"] as DateTime?;
            DateTime? dtEndMfgDate = Part["EndMfgDate"] as DateTime?;
            DateTime? dtObsoleteDate = Part["ObsoleteDate"] as DateTime?;

            //check if extended description is valid
            bPartIsValid = ((Part["PartExtendedDescription"] != null) && (Part["PartExtendedDescription"] != System.DBNull.Value)) && (Part["PartExtendedDescription"].ToString().Trim() != String.Empty);

            //check if there are valid delivery dates
            if (bPartIsValid)
            {
                // Both date orders are checked here, and a missing date on either side of a pair
                // passes. Example: Available 5 March with End Mfg 1 March fails, and Available 5
                // March with no End Mfg passes.
                bPartIsValid = PartHasValidDates(dtAvailableDate, dtEndMfgDate, dtObsoleteDate, true, true);
            }

            //check if node string is valid
            if (bPartIsValid && Part["NodeString"] != null && Part["NodeString"] != System.DBNull.Value && Part["NodeString"].ToString().Trim() != String.Empty)
            {
                // An empty or blank node string is allowed and skips this check; only a non-empty
                // path must have well-formed nodes.
                bPartIsValid = IsNodeStringValid(Part["NodeString"].ToString(), ref sError);
            }

            //check that the cut length unit of measure is not null for the pricing source of UOM
            if (bPartIsValid && Part["PricingUnitOfMeasureSource"] != null && Part["PricingUnitOfMeasureSource"] != System.DBNull.Value && (PartUnitOfMeasureSource)Part["PricingUnitOfMeasureSource"] == PartUnitOfMeasureSource.CutLength)
            {
                // When pricing is per cut length, the cut length unit must be set; a value of only
                // spaces counts as missing.
                if (Part["CutLengthUnitOfMeasure"] == null || Part["CutLengthUnitOfMeasure"] == System.DBNull.Value || ((string)Part["CutLengthUnitOfMeasure"]).Trim() == String.Empty)
                {
                    bPartIsValid = false;
                }
            }

            // Validity stops at the first failed check, so later checks are skipped once one
            // fails.
            return bPartIsValid;
        }

        /// <summary>
        /// Copies the selected rows to the clipboard.
        /// </summary>
        public void CopySelected()
        {
            //copy the rows that are selected
            SharedFunctions.CopyFromDataGrid(dgvParadigmPlusParts);
        }

        /// <summary>
        /// Pastes the data from the clipboard to the grid
        /// </summary>
        public void PasteToGrid()
        {
            //paste to the datagrid
            SharedFunctions.PasteToDataGrid(dgvParadigmPlusParts, m_oTrackPointData.Tables[SharedConstants.PARADIGMPLUSPARTS_PARTS_TABLE], new List<string>(), true);
        }

        /// <summary>
        /// Selects all rows in the data grid.
        /// </summary>
        public void SelectAll()
        {
            //select all the rows in the data grid
            dgvParadigmPlusParts.SelectAll();
        }

        #endregion

        #region public properties

        /// <summary>
        /// Gets the invalid data flag.
        /// </summary>
        public bool InvalidData
        {
            get
            {
                return m_InvalidData;
            }
        }

        #endregion

        #region private methods
        /// <summary>
        /// Determines if the grid cell is valid
        /// </summary>
        /// <param name="RowIndex">Row Index</param>
        /// <param name="ColumnIndex">Column Index</param>
        /// <param name="CellValue">Cell Value</param>
        /// <returns>True if valid, false otherwise.</returns>
        private bool IsCellValid(int RowIndex, int ColumnIndex, Object CellValue)
        {
            string sErrorMessage = null;
            float fValue = 0;

            //check extended description
            if (ColumnIndex == chExtendedDescription.Index)
            {
                if (CellValue == null || CellValue == System.DBNull.Value || CellValue.ToString().Trim() == String.Empty)
                {
                    sErrorMessage = String.Format(SharedConstants.REQUIRED_FORMAT, "Extended Description") + ". Set the Description for the item master.";
                }
            }
            else if (ColumnIndex == chPricingUOMSource.Index)
            {
                //check if pricing uom souce is valid
                if (dgvParadigmPlusParts.Rows[RowIndex].Cells[ColumnIndex].Value != null && dgvParadigmPlusParts.Rows[RowIndex].Cells[ColumnIndex].Value != System.DBNull.Value
                    && (PartUnitOfMeasureSource)dgvParadigmPlusParts.Rows[RowIndex].Cells[ColumnIndex].Value == PartUnitOfMeasureSource.CutLength)
                {
                    object oCutLengthUOM = dgvParadigmPlusParts.Rows[RowIndex].Cells[chCutLengthUOM.Index].Value;

                    if (oCutLengthUOM == null || oCutLengthUOM == System.DBNull.Value || oCutLengthUOM.ToString().Trim() == String.Empty)
                    {
                        sErrorMessage = String.Format(SharedConstants.REQUIRED_FORMAT, "Cut Length Unit of Measure") + " when pricing per cut length unit. Set the Cut Length unit for the item master.";
                    }
                }
            }

            else if (ColumnIndex == chNodeString.Index)
            {
                //check if node string is valid
                if (CellValue != null && CellValue != System.DBNull.Value && CellValue.ToString().Trim() != String.Empty)
                {
                    IsNodeStringValid(CellValue.ToString(), ref sErrorMessage);
                }
            }
            else if (ColumnIndex == chAvailableDate.Index || ColumnIndex == chEndMfgDate.Index || ColumnIndex == chObsoleteDate.Index)
            {
                //get dates
                DateTime? dtAvailableDate = dgvParadigmPlusParts.Rows[RowIndex].Cells[chAvailableDate.Index].Value as DateTime?;
                DateTime? dtEndMfgDate = dgvParadigmPlusParts.Rows[RowIndex].Cells[chEndMfgDate.Index].Value as DateTime?;
                DateTime? dtObsoleteDate = dgvParadigmPlusParts.Rows[RowIndex].Cells[chObsoleteDate.Index].Value as DateTime?;

                //check if processed column
                if (ColumnIndex == chAvailableDate.Index || ColumnIndex == chEndMfgDate.Index)
                {
                    // The end manufacture date and the obsolete date are each checked only against
                    // the available date, never against each other, so End Mfg after Obsolete
                    // passes.
                    if (!PartHasValidDates(dtAvailableDate, dtEndMfgDate, dtObsoleteDate, true, false))
                    {
                        sErrorMessage = "The Available Date cannot be after the End Manufacture Date";
                    }
                }

                // The obsolete check runs only if the end manufacture check passed, so one message
                // is shown per cell; editing the available date checks both orders.
                if (sErrorMessage == null && (ColumnIndex == chAvailableDate.Index || ColumnIndex == chObsoleteDate.Index) && !PartHasValidDates(dtAvailableDate, dtEndMfgDate, dtObsoleteDate, false, true))
                {
                    sErrorMessage = "The Available Date cannot be after the Obsolete Date";
                }
            }
            else if (ColumnIndex == chListPrice.Index || ColumnIndex == chListPriceAdder.Index || ColumnIndex == chWeight.Index || ColumnIndex == chWidth.Index || ColumnIndex == chDepth.Index || ColumnIndex == chHeight.Index || ColumnIndex == chStockLength.Index || ColumnIndex == chShippingQuantity.Index)
            {
                // Blank numeric cells are allowed; only non-empty text that float.TryParse rejects
                // for the current culture is an error.
                if (CellValue != null && CellValue != System.DBNull.Value && CellValue.ToString().Trim() != String.Empty && !float.TryParse(CellValue.ToString().Trim(), out fValue))
                {
                    sErrorMessage = String.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT_ALLOW_ALL_VALUES, dgvParadigmPlusParts.Columns[ColumnIndex].HeaderText);
                }
            }

            //placing error message in the column might be inefficient, but it helps us place an icon in the error column to be able to see why it's invalid
            dgvParadigmPlusParts.Rows[RowIndex].Cells[ColumnIndex].ErrorText = sErrorMessage;

            //display error
            if (!String.IsNullOrEmpty(sErrorMessage))
            {
                dgvParadigmPlusParts.Rows[RowIndex].ErrorText = SharedConstants.ROW_MISSING_DATA;
                return false;
            }
            
            // Called only when this cell passes; it decides from the row's other cells whether the
            // row-level error text can be cleared.
            SharedFunctions.CheckRowErrorText(dgvParadigmPlusParts, RowIndex);

            return true;
        }

        /// <summary>
        /// Determines if the date values are valid for a paradigm plus part.
        /// </summary>
        /// <param name="AvailableDate">Available Date</param>
        /// <param name="EndMfgDate">End Mng Date</param>
        /// <param name="ObsoleteDate">Obsolete Date</param>
        /// <param name="CheckEndMfgDate">Flag to indicate whether or not to check the EndMfgDate</param>
        /// <param name="CheckObsoleteDate">Flag to indicate whether or not to check the ObsoleteDate</param>
        /// <returns>True if available date is not after end manufacture date or obsolete date.</returns>
        private bool PartHasValidDates(DateTime? AvailableDate, DateTime? EndMfgDate, DateTime? ObsoleteDate, bool CheckEndMfgDate, bool CheckObsoleteDate)
        {
            bool bPartIsValid = true;

            //check that available date is not later than the other dates provided
            if (CheckEndMfgDate && AvailableDate != null && EndMfgDate != null)
            {
                if (AvailableDate.Value.Date > EndMfgDate.Value.Date)
                {
                    bPartIsValid = false;
                }
            }

            if (CheckObsoleteDate && AvailableDate != null && ObsoleteDate != null)
            {
                if (AvailableDate.Value.Date > ObsoleteDate.Value.Date)
                {
                    bPartIsValid = false;
                }
            }

            return bPartIsValid;
        }

        /// <summary>
        /// Determines if the node string of a given node string is composed of valid nodes.
        /// </summary>
        /// <param name="NodeString">Node string to check.</param>
        /// <param name="Error">Out parameter for error.</param>
        /// <returns>True if the node string is valid, false otherwise.</returns>
        private bool IsNodeStringValid(string NodeString, ref string Error)
        {
            // Empty segments are dropped by the split, so "A||B" and a trailing "|" pass. A
            // segment of only spaces survives the split and is reported as having no name.
            // Example: "A| |B" fails at node 2.
            string[] sNodes = NodeString.ToString().Trim().Split("|".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);

            for (int i = 0; i < sNodes.Length; i++)
            {
                int iNodeNameLength = sNodes[i].Trim().Length;

                if (iNodeNameLength == 0)
                {
                    Error = "Node " + (i + 1).ToString() + " in the node string has no name";
                    return false;
                }

                // The 50-character limit is counted after trimming, so padding around a node name
                // does not count toward it.
                if (iNodeNameLength > 50)
                {
                    Error = "Node " + (i + 1).ToString() + " in the node string must have 50 characters or less";
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Sets the datasource for the comboboxes.
        /// </summary>
        private void SetupComboboxColumns()
        {
            BindingSource oSource = null;

            //brands
            oSource = new BindingSource();
            oSource.DataSource = m_oTrackPointData.Tables[SharedConstants.PARADIGMPLUSPARTS_BRANDS_TABLE];
            chBrand.DataSource = oSource;
            chBrand.DisplayMember = "BrandName";
            chBrand.ValueMember = "ID";

            //CATALOGS
            oSource = new BindingSource();
            oSource.DataSource = m_oTrackPointData.Tables[SharedConstants.PARADIGMPLUSPARTS_CATALOGS_TABLE];
            chCatalog.DataSource = oSource;
            chCatalog.DisplayMember = "CatalogName";
            chCatalog.ValueMember = "ID";

            //PRODUCT
            oSource = new BindingSource();
            oSource.DataSource = m_oTrackPointData.Tables[SharedConstants.PARADIGMPLUSPARTS_PRODUCTS_TABLE];
            chProduct.DataSource = oSource;
            chProduct.DisplayMember = "ProductName";
            chProduct.ValueMember = "ID";

            //Style/Shape
            oSource = new BindingSource();
            oSource.DataSource = m_oTrackPointData.Tables[SharedConstants.PARADIGMPLUSPARTS_STYLESSHAPES_TABLE];
            chStyleShape.DataSource = oSource;
            chStyleShape.DisplayMember = "StyleShapeName";
            chStyleShape.ValueMember = "ID";

            //Discounts
            oSource = new BindingSource();
            oSource.DataSource = m_oTrackPointData.Tables[SharedConstants.DISCOUNT_TABLE];
            chDiscountName.DataSource = oSource;
            chDiscountName.DisplayMember = "DiscountName";
            // Discounts bind by name rather than by ID, so the part row stores the discount name
            // itself.
            chDiscountName.ValueMember = "DiscountName";

            // UnitOfMeasureSource
            Dictionary<Byte, String> UOMSource = new Dictionary<Byte, String>();
            UOMSource.Add((byte)PartUnitOfMeasureSource.Resell, SharedConstants.PART_UNITOFMEASURE_SOURCE_RESELL);
            UOMSource.Add((byte)PartUnitOfMeasureSource.CutLength, SharedConstants.PART_UNITOFMEASURE_SOURCE_CUT_LENGTH);
            // The pricing source values are bytes, matching the byte cast in
            // CheckAllowCutLengthFlag, so the combobox can find the key when the cell is reset.
            chPricingUOMSource.DataSource = new BindingSource(UOMSource, null);
            chPricingUOMSource.DisplayMember = "Value";
            chPricingUOMSource.ValueMember = "Key";
        }

        /// <summary>
        /// Allows editing of cut length flag if the allow cut length flag is true and updates combobox columns.
        /// </summary>
        /// <param name="RowIndex">Row Index</param>
        private void CheckAllowCutLengthFlag(int RowIndex)
        {
            bool bResult = false;

            //try converting allow cut length flag to boolean
            Boolean.TryParse(dgvParadigmPlusParts.Rows[RowIndex].Cells[chAllowsCutLength.Index].Value.ToString(), out bResult);

            //clear cut length uom 
            if (!bResult)
            {
                dgvParadigmPlusParts.Rows[RowIndex].Cells[chCutLengthUOM.Index].Value = DBNull.Value;
                // Turning cut length off resets pricing to the resell unit, since a cut-length
                // price with no cut length unit fails IsPartValid and the cell check on the Price
                // Per column.
                dgvParadigmPlusParts.Rows[RowIndex].Cells[chPricingUOMSource.Index].Value = (byte)PartUnitOfMeasureSource.Resell;
            }

            //set cell read only or not
            dgvParadigmPlusParts.Rows[RowIndex].Cells[chCutLengthUOM.Index].ReadOnly = !bResult;
            // The per-cell read-only state is set on every change, so a row whose flag is turned
            // back on gets both cells editable again.
            dgvParadigmPlusParts.Rows[RowIndex].Cells[chPricingUOMSource.Index].ReadOnly = !bResult;
        }

        private void dgvParadigmPlusParts_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            string sPartNumber = null;
            string sValue = null;

            string sHeaderText = dgvParadigmPlusParts.Columns[e.ColumnIndex].HeaderText;
            if (dgvParadigmPlusParts.Rows[e.RowIndex].Cells[chPartNumber.Index].Value != null && dgvParadigmPlusParts.Rows[e.RowIndex].Cells[chPartNumber.Index].Value != System.DBNull.Value)
            {
                sPartNumber = dgvParadigmPlusParts.Rows[e.RowIndex].Cells[chPartNumber.Index].Value.ToString();
            }

            if (dgvParadigmPlusParts.Rows[e.RowIndex].Cells[e.ColumnIndex].Value != null && dgvParadigmPlusParts.Rows[e.RowIndex].Cells[e.ColumnIndex].Value != System.DBNull.Value)
            {
                sValue = dgvParadigmPlusParts.Rows[e.RowIndex].Cells[e.ColumnIndex].Value.ToString();
            }
            else
            {
                sValue = "Not Available";
            }

            Exception oException = new Exception("The " + sHeaderText + " column on the " + SharedConstants.PARADIGMPLUS_PARTS_TAB_NAME + " tab has an error for part number " + sPartNumber + "." + Environment.NewLine + Environment.NewLine + "Invalid value: " + sValue);
            ErrorHandler oErrorHandler = new ErrorHandler(oException);
            oErrorHandler.ShowDialog();
            oErrorHandler.Dispose();
        }

        /// <summary>
        /// Handles the current cell state changed event for the grid. This is used to force a commit for the AllowCutLength checkbox column. This will fire on every click, unlike the value
        /// changed event which only fires if the checkbox column changed.
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">Event Args</param>
        private void dgvParadigmPlusParts_CurrentCellDirtyStateChanged(object sender, EventArgs e)
        {
            //force commit on checkbox column
            if (dgvParadigmPlusParts.CurrentCell.ColumnIndex == chAllowsCutLength.Index)
            {
                // Commits the checkbox edit as soon as it is clicked so CellValueChanged fires
                // right away and the cut length cells are cleared and locked before the user
                // leaves the cell.
                dgvParadigmPlusParts.CommitEdit(DataGridViewDataErrorContexts.Commit);
            }
        }

        /// <summary>
        /// Handles the cell validating event for the grid.
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">Event Args</param>
        private void dgvParadigmPlusParts_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            // The flag only reflects the last validated cell: any later cell that passes clears
            // it, even if an earlier cell in the grid is still bad.
            m_InvalidData = false;

            //check for valid value
            if (!IsCellValid(e.RowIndex, e.ColumnIndex, e.FormattedValue))
            {
                // Only the numeric columns block leaving the cell; a missing description, a bad
                // node string, a date order error or a missing cut length unit only marks the row
                // through error text.
                if (e.ColumnIndex == chListPrice.Index || e.ColumnIndex == chWeight.Index || e.ColumnIndex == chHeight.Index || e.ColumnIndex == chDepth.Index || e.ColumnIndex == chShippingQuantity.Index || e.ColumnIndex == chStockLength.Index || e.ColumnIndex == chListPriceAdder.Index || e.ColumnIndex == chWidth.Index)
                {
                    MessageBox.Show("Please enter a properly formatted numeric value.", SharedConstants.MESSAGE_BOX_TITLE, MessageBoxButtons.OK);
                    e.Cancel = true;
                    m_InvalidData = true;
                }
            }
        }

        /// <summary>
        /// Handles the cell value changed event for the grid.
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">Event Args</param>
        private void dgvParadigmPlusParts_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex >= 0)
            {
                //check that the allow cut length value is true or false
                if (e.ColumnIndex == chAllowsCutLength.Index && dgvParadigmPlusParts.Rows[e.RowIndex].Cells[e.ColumnIndex].Value != null)
                {
                    CheckAllowCutLengthFlag(e.RowIndex);
                }
            }
        }

        /// <summary>
        /// Handles the cell formatting event for the grid, used to color the grid red if invalid and green if valid.
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">Event Args</param>
        private void dgvParadigmPlusParts_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            if (e.ColumnIndex >= 0 && e.RowIndex >= 0)
            {
                // Re-runs the cell check on every paint so error icons stay current for rows
                // changed outside the grid, such as pasted or defaulted rows. The return value is
                // ignored here.
                IsCellValid(e.RowIndex, e.ColumnIndex, dgvParadigmPlusParts.Rows[e.RowIndex].Cells[e.ColumnIndex].Value);

                SharedFunctions.FormatModifiedRows(dgvParadigmPlusParts, e.RowIndex);
            }
        }

        /// <summary>
        /// Handles the table new row event for the paradigm plus parts datatable, used to fill default values.
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">Event Args</param>
        private void ParadigmPlusPartsControl_TableNewRow(object sender, DataTableNewRowEventArgs e)
        {
            CurrencyManager oCurrency = m_bsParadigmPlusParts.CurrencyManager;

            //copy the part number from the current row
            if (oCurrency.Position >= 0)
            {
                // New rows take the part number of the row currently selected in the bound view,
                // so a new part stays tied to that item master; with no current row (Position -1)
                // the part number is left unset.
                e.Row[chPartNumber.DataPropertyName] = ((DataRowView)oCurrency.Current).Row[chPartNumber.DataPropertyName];
            }

            // New parts start priced per resell unit, which matches CheckAllowCutLengthFlag: cut
            // length is off by default, so the pricing source must not point at a cut length unit
            // that is empty.
            e.Row[chPricingUOMSource.DataPropertyName] = PartUnitOfMeasureSource.Resell;
            e.Row[chObsoleteDate.DataPropertyName] = System.DBNull.Value;
            e.Row[chAvailableDate.DataPropertyName] = System.DBNull.Value;
            e.Row[chEndMfgDate.DataPropertyName] = System.DBNull.Value;
            e.Row[chAllowsCutLength.DataPropertyName] = false;
            e.Row[chActive.DataPropertyName] = false;
            // New rows start inactive, without cut length and visible to parts-only dealers; the
            // three dates start empty so no date-order rule can fail on a fresh row.
            e.Row[chAvailableForPartsOnlyDealers.DataPropertyName] = true;
            e.Row["Configurable"] = false;

            DataRow oRow = e.Row;
            // Runs after the defaults above, so any value this call writes over Configurable, the
            // flags or the pricing source wins over them.
            m_oDataAccess.UpdateParadigmPlusPartFromItemMaster(ref oRow, m_oTrackPointData, false);
        }
        #endregion
    }
}
