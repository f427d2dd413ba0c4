using System;
using System.Data;
using System.Windows.Forms;

using ZALDETIA.Errorhandler;

namespace TrackPointMaintenance
{
    /// <summary>
    /// This component is used to view and modify item groups that have been previously
    /// uploaded to InventoryTRACK, as well as add new groups if needed.
    /// </summary>
    public partial class ItemGroupsControl : UserControl
    {
        private DataSet m_dsTrackPoint;
        private TrackPointMaintenanceDataAccess m_oDataAccess;
        private BindingSource m_bsItemGroups;

        public ItemGroupsControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// This is used to initialize the control once the dataset and data objects have been created.
        /// </summary>
        public void Initialize(DataSet dsTrackPoint, TrackPointMaintenanceDataAccess oDataAccess)
        {
            // Initialize must run before any toolbar or menu action, since these fields stay null
            // until then and paste would fail.
            m_dsTrackPoint = dsTrackPoint;
            m_oDataAccess = oDataAccess;

            // This keeps the grid to the three designer columns; without it every table column
            // would be added to the grid.
            dgvItemGroups.AutoGenerateColumns = false;
            m_bsItemGroups = new BindingSource();
            // The filter is applied to this view, not to the table, so the default group (GroupID
            // 0) stays in the table and only disappears from the grid.
            m_bsItemGroups.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.ITEMGROUPS_TABLE]);
            // Show only non default groups
            m_bsItemGroups.Filter = "GroupID <> 0";

            if (!m_oDataAccess.SchedulerConfiguration.ShowItemGroupIntegrationFields)
            {
                chGLAccountNumber.Visible = false;
            }

            dgvItemGroups.DataSource = m_bsItemGroups;
        }

        /// <summary>
        /// This is used to commit any pending changes to the dataset when the user
        /// switches pages or exports the data.
        /// </summary>
        public void CommitCurrentChanges()
        {
            // Validate runs CellValidating on the cell being edited before EndCurrentEdit commits
            // the row, so a blank name is flagged before it is committed.
            this.Validate();
            // BindingContext comes from the parent, so it can be null before the control is placed
            // on a form.
            if (dgvItemGroups != null && dgvItemGroups.BindingContext != null)
            {
                dgvItemGroups.BindingContext[dgvItemGroups.DataSource, dgvItemGroups.DataMember].EndCurrentEdit();
            }
        }

        /// <summary>
        /// This is used to prevent the user from exporting any page with error data.
        /// </summary>
        public bool ValidateData()
        {
            return !SharedFunctions.GridHasErrorText(dgvItemGroups);
        }

        /// <summary>
        /// This checks that the name cell holds a value.
        /// </summary>
        private bool CheckColumnValues(int iRowIndex, int iColumnIndex, object oValue)
        {
            bool bRet = true;
            string sError = "";

            if (iColumnIndex == chName.Index)
            {
                if (oValue == null || oValue == DBNull.Value || oValue.ToString().Trim().Length == 0)
                {
                    sError = String.Format(SharedConstants.REQUIRED_FORMAT, "name");
                }
            }

            // Set the error text on the appropriate cell and row so we know
            // there are problems with the data.
            dgvItemGroups.Rows[iRowIndex].Cells[iColumnIndex].ErrorText = sError;
            if (!String.IsNullOrEmpty(sError))
            {
                dgvItemGroups.Rows[iRowIndex].ErrorText = SharedConstants.ROW_MISSING_DATA;
                bRet = false;
            }
            else
            {
                SharedFunctions.CheckRowErrorText(dgvItemGroups, iRowIndex);
            }

            return bRet;
        }

        private void dgvItemGroups_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            if (e.Exception != null)
            {
                ErrorHandler oErrorHandler = new ErrorHandler(e.Exception);
                oErrorHandler.ShowDialog();
                // A form shown with ShowDialog is not disposed when it closes, so it is disposed
                // here.
                oErrorHandler.Dispose();
            }
        }

        private void dgvItemGroups_DefaultValuesNeeded(object sender, DataGridViewRowEventArgs e)
        {
            // A new row starts with an empty name, so it shows the required error until a name is
            // typed.
            e.Row.Cells[chName.Index].Value = "";
        }

        /// <summary>
        /// As cells are displayed, check their value and print a message if they are not valid.
        /// </summary>
        private void dgvItemGroups_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            if (e.ColumnIndex >= 0 && e.RowIndex >= 0)
            {
                // Formatting runs on every paint, so rows that were loaded or pasted without being
                // edited still get their error text.
                CheckColumnValues(e.RowIndex, e.ColumnIndex, e.Value);
                SharedFunctions.FormatModifiedRows(dgvItemGroups, e.RowIndex);
            }
        }

        /// <summary>
        /// This method checks the value in the cell and adjust the message accordingly.
        /// </summary>
        private void dgvItemGroups_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            // FormattedValue is checked because the cell's Value is not yet updated while
            // validation runs.
            if (!CheckColumnValues(e.RowIndex, e.ColumnIndex, e.FormattedValue))
            {
                // If a missing data error occurs and the column is the name, the
                // cell gets formatted incorrectly.  This resets it properly.
                if (e.ColumnIndex == chName.Index)
                {
                    dgvItemGroups.Rows[e.RowIndex].Cells[e.ColumnIndex].Value = "";
                }
            }
        }

        /// <summary>
        /// This allows the user to copy the selected cells in the grid and paste them
        /// into Excel or another application.
        /// </summary>
        private void tsbtnCopy_Click(object sender, EventArgs e)
        {
            SharedFunctions.CopyFromDataGrid(dgvItemGroups);
        }

        /// <summary>
        /// This method allows the user to paste data from Excel or another application
        /// into the control.
        /// </summary>
        private void tsbtnPaste_Click(object sender, EventArgs e)
        {
            // Paste goes to the underlying table rather than the filtered view, so the hidden
            // default group row is still present there.
            SharedFunctions.PasteToDataGrid(dgvItemGroups, m_dsTrackPoint.Tables[SharedConstants.ITEMGROUPS_TABLE]);
        }

        /// <summary>
        /// This method is used to allow the user to select the entire grid.
        /// </summary>
        private void tsbtnSelectAll_Click(object sender, EventArgs e)
        {
            dgvItemGroups.SelectAll();
        }
    }
}
