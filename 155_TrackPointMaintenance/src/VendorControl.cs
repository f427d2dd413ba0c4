/*
 * Lets users view and edit the vendor rows of a shared DataSet in a grid, with drop-down lookups
 * for terms, PO fax/email method, currency and integration group. Initialize must be called once
 * after construction: it stores the DataSet and data-access object, binds the lookup columns, then
 * binds the grid through a BindingSource that hides VendorID 0 and soft-deleted rows. Grid events
 * check the name and max cost cells, turn deletion of saved rows into setting IsDeleted, and swap
 * in a filtered currency list while a currency cell is edited. Before saving, CommitCurrentChanges
 * pushes pending edits and ValidateData reports whether any grid error text remains.
 */
using System;
using System.Data;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Purchasing;
using ZALDETIA.Errorhandler;

namespace TrackPointMaintenance
{
    public partial class VendorControl : UserControl
    {
        /// <summary>
        /// Holds the vendor, vendor terms, currency and integration group tables that this control
        /// reads and edits.
        /// </summary>
        private DataSet m_dsTrackPoint;
        private BindingSource m_bsVendors;
        /// <summary>
        /// These stay null unless multiple currencies are enabled; the unfiltered source backs what
        /// the currency column shows, and the filtered one is given to a cell only while it is
        /// being edited.
        /// </summary>
        private BindingSource m_bsCurrenciesUnfiltered = null;
        private BindingSource m_bsCurrenciesFiltered = null;
        private TrackPointMaintenanceDataAccess m_oDataAccess;

        public VendorControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// A call to this function is required in order to
        /// initialize the control
        /// </summary>
        /// <param name="dsTrackPoint"></param>
        /// <param name="oDataAccess"></param>
        public void Initialize(DataSet dsTrackPoint, 
                               TrackPointMaintenanceDataAccess oDataAccess)
        {
            m_dsTrackPoint = dsTrackPoint;
            m_oDataAccess = oDataAccess;

            // Only the designer's columns are shown, each bound through its DataPropertyName.
            // SetupColumns reads both fields assigned just above, so it must run after them.
            dgvVendor.AutoGenerateColumns = false;
            SetupColumns();

            m_bsVendors = new BindingSource();
            // A new DataView of its own, so the filter set here applies only to this grid's view
            // of the table.
            m_bsVendors.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.VENDORS_TABLE]);
            // Same filter that tsbtnShowDeleted_Click restores when Show Deleted is unchecked.
            m_bsVendors.Filter = "VendorID <> 0 AND (IsDeleted IS NULL OR IsDeleted = 0)";

            dgvVendor.DataSource = m_bsVendors;
        }

        /// <summary>
        /// Call this function before saving data to commit any pending changes that are active
        /// </summary>
        public void CommitCurrentChanges()
        {
            //Force the data validation to occur
            this.Validate();

            //End current edit on DataGridView if it is bound to a BindingSource
            if (!ValidationCancel && dgvVendor != null && dgvVendor.BindingContext != null)
            {
                // Skipped when the last cell validation was cancelled, so a rejected max cost
                // value is not pushed into the row.
                dgvVendor.BindingContext[dgvVendor.DataSource, dgvVendor.DataMember].EndCurrentEdit();
            }
        }

        public bool ValidateData()
        {
            // Returns false while any cell or row in the grid still carries error text, such as
            // that set by CheckColumnValues.
            return !SharedFunctions.GridHasErrorText(dgvVendor);
        }

        /// <summary>
        /// Set to true only when CellValidating rejects a max cost value, and reset to false at the
        /// start of every cell validation.
        /// </summary>
        public bool ValidationCancel
        {
            get;
            set;
        }

        /// <summary>
        /// Setup the columns in the DataGridView
        /// </summary>
        private void SetupColumns()
        {
            // The terms list shows VendorTermsCode and stores VendorTermsID in the vendor row.
            chVendorTermsID.DataSource = m_dsTrackPoint.Tables[SharedConstants.VENDORTERMS_TABLE];
            chVendorTermsID.DisplayMember = "VendorTermsCode";
            chVendorTermsID.ValueMember = "VendorTermsID";

            // Builds the PO fax/email method choices from the POFaxEmailMethods enum as a table
            // with TypeName and TypeValue columns.
            DataTable dt = SharedFunctions.ConvertEnumIntoDataTable(typeof(POFaxEmailMethods), "TypeName", "TypeValue", true);
            chPOFaxEmailMethod.DataSource = dt;
            chPOFaxEmailMethod.DisplayMember = "TypeName";
            chPOFaxEmailMethod.ValueMember = "TypeValue";

            if (m_oDataAccess.SchedulerConfiguration.UseMultipleCurrencies)
            {
                m_bsCurrenciesUnfiltered = new BindingSource();
                m_bsCurrenciesFiltered = new BindingSource();
                // Two separate views over the same currencies table, so filtering the edit list
                // does not hide the names that other rows display.
                m_bsCurrenciesUnfiltered.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.CURRENCIES_TABLE]);
                m_bsCurrenciesFiltered.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.CURRENCIES_TABLE]);
                chCurrencyID.DataSource = m_bsCurrenciesUnfiltered;
                chCurrencyID.ValueMember = "CurrencyID";
                chCurrencyID.DisplayMember = "CurrencyName";
            }
            else
            {
                // With single currency the column is hidden and both currency binding sources
                // remain null.
                chCurrencyID.Visible = false;
            }

            chIntegrationGroup.DataSource = m_dsTrackPoint.Tables[SharedConstants.INTEGRATIONGROUPS_TABLE];
            chIntegrationGroup.DisplayMember = "GroupName";
            // The group name serves as both the shown text and the stored value.
            chIntegrationGroup.ValueMember = "GroupName";
        }

        #region Validation

        /// <summary>
        /// This function does the data validation logic.  iColumnIndex and 
        /// oValue are optional and will be validated if they are given.
        /// </summary>
        /// <param name="iRowIndex"></param>
        /// <param name="iColumnIndex"></param>
        /// <param name="oValue"></param>
        /// <returns></returns>
        private bool CheckColumnValues(int iRowIndex, int iColumnIndex, object oValue)
        {
            // Only the name and max cost columns have rules; any other column gets empty error
            // text and passes.
            bool bSuccess = true;
            string sErrorText = "";
            if (iColumnIndex == chName.Index)
            {
                // Name fails when null, DBNull or only whitespace, so the empty string that new
                // rows get still fails.
                if (oValue == null || oValue == DBNull.Value || oValue.ToString().Trim().Length == 0)
                {
                    sErrorText = string.Format(SharedConstants.REQUIRED_FORMAT, "name");
                }
            }
            else if (iColumnIndex == chMaxTotalPurchaseOrderCost.Index)
            {
                // An empty cost is allowed; otherwise it must be a decimal of 0 or more, so "0"
                // passes while "-5" or "abc" fails.
                if ((oValue != null) && (oValue != DBNull.Value) && (oValue.ToString() != "") && !SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    sErrorText = string.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "max total purchase order cost");
            }

            // Always overwritten, so a cell that was flagged earlier is cleared once its value
            // passes.
            dgvVendor.Rows[iRowIndex].Cells[iColumnIndex].ErrorText = sErrorText;

            if (!string.IsNullOrEmpty(sErrorText))
            {
                dgvVendor.Rows[iRowIndex].ErrorText = SharedConstants.ROW_MISSING_DATA;
                bSuccess = false;
            }
            else
            {
                // On success the row is handed to SharedFunctions.CheckRowErrorText for its
                // row-level error text.
                SharedFunctions.CheckRowErrorText(dgvVendor, iRowIndex);
            }

            return bSuccess;
        }

        #endregion

        #region DataGridView Event Methods

        private void dgvVendor_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            ErrorHandler eh;
            // Shows the grid's exception in the ErrorHandler dialog and disposes the dialog
            // afterwards.
            if (e.Exception != null)
            {
                eh = new ErrorHandler(e.Exception);
                eh.ShowDialog();
                eh.Dispose();
            }
        }

        private void dgvVendor_DefaultValuesNeeded(object sender, DataGridViewRowEventArgs e)
        {
            // New rows start with empty strings instead of DBNull in the name, contact and address
            // text columns.
            e.Row.Cells[chName.Index].Value = "";
            e.Row.Cells[chContactName.Index].Value = "";
            e.Row.Cells[chAddress1.Index].Value = "";
            e.Row.Cells[chAddress2.Index].Value = "";
            e.Row.Cells[chCity.Index].Value = "";
            e.Row.Cells[chState.Index].Value = "";
            e.Row.Cells[chZip.Index].Value = "";
            e.Row.Cells[chPhone.Index].Value = "";
            e.Row.Cells[chFax.Index].Value = "";
        }

        private void dgvVendor_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            // Skips header cells (index -1); since formatting runs whenever a cell is displayed,
            // errors are recomputed as rows are shown.
            if (e.ColumnIndex >= 0 && e.RowIndex >= 0)
            {
                CheckColumnValues(e.RowIndex, e.ColumnIndex, e.Value);
                SharedFunctions.FormatModifiedRows(dgvVendor, e.RowIndex);
            }
        }

        private void dgvVendor_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            // Cleared first so an earlier rejection does not keep CommitCurrentChanges from ending
            // the edit.
            ValidationCancel = false;
            
            // Checks the formatted value, the text in the cell, not the value already committed to
            // the row.
            if (!CheckColumnValues(e.RowIndex, e.ColumnIndex, e.FormattedValue))
            {
                // A bad cost keeps focus in the cell; a blank name is set to empty string and the
                // user may leave the cell.
                if (e.ColumnIndex == chMaxTotalPurchaseOrderCost.Index)
                {
                    MessageBox.Show("Please enter a properly formatted numeric value", SharedConstants.MESSAGE_BOX_TITLE, MessageBoxButtons.OK);
                    e.Cancel = true;
                    ValidationCancel = true;
                    return;
                }
                else if(e.ColumnIndex == chName.Index)
                {
                    dgvVendor.Rows[e.RowIndex].Cells[e.ColumnIndex].Value = "";
                }
            }
        }

        private void dgvVendor_UserDeletingRow(object sender, DataGridViewRowCancelEventArgs e)
        {
            DataRowView drv = (DataRowView)e.Row.DataBoundItem;

            // Rows that exist in the data (not Added or Detached) are soft-deleted by setting
            // IsDeleted and cancelling the removal; rows not yet saved are really removed.
            if (drv.Row.RowState != DataRowState.Added && drv.Row.RowState != DataRowState.Detached)
            {
                e.Row.Cells[chIsDeleted.Index].Value = true;
                e.Cancel = true;
            }
        }

        private void dgvVendor_CellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
            if (e.RowIndex >= 0)
            {
                // Gives this cell the filtered currency list, holding currencies with Status 1
                // plus the row's current currency; for a value of 7 the filter becomes "Status = 1
                // OR CurrencyID IS NULL OR CurrencyID = 7", and a null or non-numeric value leaves
                // 0.
                if (e.ColumnIndex == chCurrencyID.Index)
                {
                    DataGridViewComboBoxCell combobox = (DataGridViewComboBoxCell)dgvVendor[e.ColumnIndex, e.RowIndex];
                    combobox.DataSource = m_bsCurrenciesFiltered;
                    int iSelectedRowCurrencyID = 0;
                    if (dgvVendor.Rows[e.RowIndex].Cells[e.ColumnIndex].Value != null)
                    {
                        int.TryParse(dgvVendor.Rows[e.RowIndex].Cells[e.ColumnIndex].Value.ToString(), out iSelectedRowCurrencyID);
                    }

                    m_bsCurrenciesFiltered.Filter = "Status = 1 OR CurrencyID IS NULL OR CurrencyID = " + iSelectedRowCurrencyID.ToString();
                }
            }
        }

        private void dgvVendor_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex >= 0)
            {
                if (e.ColumnIndex == chCurrencyID.Index)
                {
                    DataGridViewComboBoxCell combobox = (DataGridViewComboBoxCell)dgvVendor[e.ColumnIndex, e.RowIndex];
                    // Restores the full list so other currencies still display after editing, and
                    // clears the filter so the next edit builds its own.
                    combobox.DataSource = m_bsCurrenciesUnfiltered;
                    m_bsCurrenciesFiltered.RemoveFilter();
                }
            }
        }

        private void tsbtnCopy_Click(object sender, EventArgs e)
        {
             // Both the toolbar button and the context menu's Copy item route here.
             SharedFunctions.CopyFromDataGrid(dgvVendor);
        }

        private void tsbtnPaste_Click(object sender, EventArgs e)
        {
            // Paste also gets the vendor table from the shared DataSet.
            SharedFunctions.PasteToDataGrid(dgvVendor, m_dsTrackPoint.Tables[SharedConstants.VENDORS_TABLE]);
        }

        private void tsbtnSelectAll_Click(object sender, EventArgs e)
        {
            dgvVendor.SelectAll();
        }

        private void tsbtnShowDeleted_Click(object sender, EventArgs e)
        {
            // When checked, deleted vendors are shown too, though the VendorID 0 row stays hidden.
            if (tsbtnShowDeleted.Checked)
            {
                m_bsVendors.Filter = "VendorID <> 0";
            }
            else
            {
                m_bsVendors.Filter = "VendorID <> 0 AND (IsDeleted IS NULL OR IsDeleted = 0)";
            }
        }

        #endregion
    }
}
