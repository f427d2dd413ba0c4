using System;
using System.Data;
using System.Windows.Forms;
using ZALDETIA.Errorhandler;


namespace TrackPointMaintenance
{
    public partial class StandardCostingControl : UserControl
    {
        public StandardCostingControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Binds the standard costing rows of the current item master to the standard costing grid.
        /// </summary>
        public void Initialize(DataSet dsTrackPoint, BindingSource bsItemMasters)
        {
            m_dsTrackPoint = dsTrackPoint;

            // Only the designer columns are shown; without this the grid would add a column for
            // every table field.
            dgvStandardCosting.AutoGenerateColumns = false;

            m_bsStandardCosting = new BindingSource();
            m_bsStandardCosting.DataSource = bsItemMasters;
            // Binding through the relation limits the grid to the rows of the item that
            // bsItemMasters currently points at.
            m_bsStandardCosting.DataMember = SharedConstants.ITEMMASTERS_TO_STANDARDCOSTING_RELATION;

            dgvStandardCosting.DataSource = m_bsStandardCosting;

            // This is a table-wide event, so it fires for rows added by any means, including
            // paste. Each call to Initialize adds another handler.
            m_dsTrackPoint.Tables[SharedConstants.STANDARDCOSTING_TABLE].TableNewRow += new DataTableNewRowEventHandler(StandardCostingControl_TableNewRow);
        }

        public void CommitCurrentChanges()
        {
            // Validate pushes the cell being edited into the row before EndCurrentEdit commits it.
            this.Validate();
            if (dgvStandardCosting != null && dgvStandardCosting.DataSource != null)
            {
                dgvStandardCosting.BindingContext[dgvStandardCosting.DataSource, dgvStandardCosting.DataMember].EndCurrentEdit();
            }
        }

        public void CopySelected()
        {
            SharedFunctions.CopyFromDataGrid(dgvStandardCosting);
        }

        public void PasteToGrid()
        {
            SharedFunctions.PasteToDataGrid(dgvStandardCosting, m_dsTrackPoint.Tables[SharedConstants.STANDARDCOSTING_TABLE]);
        }

        public void SelectAll()
        {
            dgvStandardCosting.SelectAll();
        }

        /// <summary>
        /// True when the last cell validation was cancelled, so callers can tell that an edit was
        /// refused.
        /// </summary>
        public bool ValidationCancel
        {
            get;
            set;
        }

        private bool CheckColumnValues(int iRowIndex, int iColumnIndex, object oValue)
        {
            bool bHasData = true;
            string strErrorMessage = "";

            if (iColumnIndex == chStandardCost.Index)
            {
                if (oValue == null || oValue == System.DBNull.Value || !SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                {
                    strErrorMessage = String.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "standard cost");
                }
            }
            else if (iColumnIndex == chEffectiveDate.Index)
            {
                if (oValue == null || oValue == System.DBNull.Value)
                {
                    strErrorMessage = String.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "effective date");
                }
            }
            
            // An empty message clears any earlier cell error once the value is valid.
            dgvStandardCosting.Rows[iRowIndex].Cells[iColumnIndex].ErrorText = strErrorMessage;
            if (!String.IsNullOrEmpty(strErrorMessage))
            {
                bHasData = false;
                dgvStandardCosting.Rows[iRowIndex].ErrorText = SharedConstants.ROW_MISSING_DATA;
            }
            else
            {
                // The row error is recomputed instead of cleared, since other cells in the row may
                // still be invalid.
                SharedFunctions.CheckRowErrorText(dgvStandardCosting, iRowIndex);
            }

            return bHasData;
        }

        /// <summary>
        /// Whenever a data error occurs on the standard costing grid, the exception is shown in the error dialog.
        /// </summary>
        private void dgvStandardCosting_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            // A data error with no exception shows nothing.
            if (e.Exception != null)
            {
                ErrorHandler ehErrorHandler = new ErrorHandler(e.Exception);
                ehErrorHandler.ShowDialog();
                ehErrorHandler.Dispose();
            }
        }

        /// <summary>
        /// Handles the CellFormatting event of dgvStandardCosting.
        /// </summary>
        private void dgvStandardCosting_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            // Header cells report -1 indexes and have no row to check.
            if (e.ColumnIndex >= 0 && e.RowIndex >= 0)
            {
                // Checking during formatting marks errors on loaded rows that were never edited.
                CheckColumnValues(e.RowIndex, e.ColumnIndex, e.Value);

                SharedFunctions.FormatModifiedRows(dgvStandardCosting, e.RowIndex);
            }
        }

        /// <summary>
        /// Checks to make sure that there are values entered in each appropriate cell of the datagridview.
        /// </summary>
        /// <param name="sender">Object initiating the event.</param> 
        /// <param name="e">Contains information for handling the event.</param> 
        private void dgvStandardCosting_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            // Reset on every validation so this holds the outcome of the last cell checked.
            ValidationCancel = false;
            // Only the cost column blocks leaving the cell. A missing date is flagged on the cell
            // without cancelling. FormattedValue is the typed text, checked before it is parsed.
            if (!CheckColumnValues(e.RowIndex, e.ColumnIndex, e.FormattedValue) && e.ColumnIndex == chStandardCost.Index)
            {
                MessageBox.Show("Please enter a properly formatted numeric value", SharedConstants.MESSAGE_BOX_TITLE, MessageBoxButtons.OK);
                e.Cancel = true;
                ValidationCancel = true;
            }
        }

        /// <summary>
        /// Handles the TableNewRow event for the StandardCosting table.
        /// </summary>
        /// <param name="sender">Object initiating the event.</param> 
        /// <param name="e">Contains information for handling the event.</param> 
        private void StandardCostingControl_TableNewRow(object sender, DataTableNewRowEventArgs e)
        {
            // The list here is the grid's child list. When it is empty, Position is -1 and
            // the new row is tied to the current item master through the relation instead.
            CurrencyManager cmCurrencyManager = m_bsStandardCosting.CurrencyManager;
            if (cmCurrencyManager.Position >= 0)
            {
                // Copies ItemMasterID from the current row so new rows stay tied to the item
                // shown.
                e.Row[chItemMasterID.DataPropertyName] = (((DataRowView)cmCurrencyManager.Current).Row[chItemMasterID.DataPropertyName]);
            }
            else
            {
                SharedFunctions.SetParentToCurrentItemMaster(m_bsStandardCosting, e.Row, m_dsTrackPoint.Relations[SharedConstants.ITEMMASTERS_TO_STANDARDCOSTING_RELATION]);
            }
            e.Row[chStandardCost.DataPropertyName] = 0;
            e.Row[chEffectiveDate.DataPropertyName] = DateTime.Today;
        }
    }
}
