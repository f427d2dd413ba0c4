// The item master's units of measure panel, used by ItemMastersControl, over the UnitsOfMeasure columns that
// TrackPointMaintenanceDataAccess loads and saves.
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.Errorhandler;

namespace TrackPointMaintenance
{
    /// <summary>
    /// Edits an item master's units of measure in a grid bound to a child BindingSource on the
    /// ItemMasters-to-UnitsOfMeasure relation, so the grid follows whichever row the item masters
    /// source is on. Initialize must run before anything else: it stores the shared data set and
    /// data access, binds the grid and subscribes to the UnitsOfMeasure table's TableNewRow and
    /// RowChanged events, which Dispose removes again. New rows get the current item master's ID
    /// and default values. Cell formatting and validation mark a missing unit name or a bad
    /// conversion factor. A changed unit row refreshes the item master's part rows through the data
    /// access.
    /// </summary>
    public class UnitsOfMeasureControl : UserControl
    {
        private DataSet m_dsTrackPoint;
        /// <summary>
        /// Its DataSource is the item masters source and its DataMember the relation name, so it
        /// lists only the units of the current item master.
        /// </summary>
        private BindingSource m_bsUnitsOfMeasure;
        private TrackPointMaintenanceDataAccess m_oDataAccess;

        private DataGridView dgvUnitsOfMeasure;
        private DataGridViewTextBoxColumn chUnitName;
        private DataGridViewTextBoxColumn chConversionFactor;
        private DataGridViewCheckBoxColumn chIsStockUoM;
        private DataGridViewCheckBoxColumn chDefaultPurchaseUoM;
        private DataGridViewCheckBoxColumn chIsResellUoM;
        private DataGridViewCheckBoxColumn chIsCutLengthUoM;
        private DataGridViewCheckBoxColumn chStatus;
        private DataGridViewTextBoxColumn chItemMasterID;
        private DataGridViewTextBoxColumn chUnitID;

        public UnitsOfMeasureControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Binds the units of the current item master to the grid.
        /// </summary>
        public void Initialize(DataSet dsTrackPoint, BindingSource bsItemMasters, TrackPointMaintenanceDataAccess oDataAccess)
        {
            m_dsTrackPoint = dsTrackPoint;
            m_oDataAccess = oDataAccess;

            // Only the columns built in InitializeComponent show; their DataPropertyName values
            // are the table column names used throughout this class.
            dgvUnitsOfMeasure.AutoGenerateColumns = false;

            m_bsUnitsOfMeasure = new BindingSource();
            m_bsUnitsOfMeasure.DataSource = bsItemMasters;
            m_bsUnitsOfMeasure.DataMember = SharedConstants.ITEMMASTERS_TO_UNITSOFMEASURE_RELATION;
            dgvUnitsOfMeasure.DataSource = m_bsUnitsOfMeasure;

            // The handlers sit on the table rather than the grid, so any row added to or changed
            // in UnitsOfMeasure reaches them, whichever grid row is current; Dispose unsubscribes
            // from the same table.
            m_dsTrackPoint.Tables[SharedConstants.UNITSOFMEASURE_TABLE].TableNewRow += new DataTableNewRowEventHandler(UnitsOfMeasureControl_TableNewRow);
            m_dsTrackPoint.Tables[SharedConstants.UNITSOFMEASURE_TABLE].RowChanged += new DataRowChangeEventHandler(UnitsOfMeasureControl_RowChanged);
        }

        public void CommitCurrentChanges()
        {
            // Validate pushes the cell being edited (running CellValidating), and EndCurrentEdit
            // then commits the current row into its DataRow, so a save sees the last edit.
            this.Validate();
            if (dgvUnitsOfMeasure != null && dgvUnitsOfMeasure.DataSource != null)
            {
                dgvUnitsOfMeasure.BindingContext[dgvUnitsOfMeasure.DataSource, dgvUnitsOfMeasure.DataMember].EndCurrentEdit();
            }
        }

        public void CopySelected()
        {
            SharedFunctions.CopyFromDataGrid(dgvUnitsOfMeasure);
        }

        public void PasteToGrid()
        {
            SharedFunctions.PasteToDataGrid(dgvUnitsOfMeasure, m_dsTrackPoint.Tables[SharedConstants.UNITSOFMEASURE_TABLE]);
        }

        public void SelectAll()
        {
            dgvUnitsOfMeasure.SelectAll();
        }

        /// <summary>
        /// CellValidating sets it false at the start of each check and true only when it cancels a
        /// bad conversion factor, so callers can tell whether the last validation kept focus in the
        /// grid.
        /// </summary>
        public bool ValidationCancel
        {
            get;
            set;
        }

        /// <summary>
        /// True when the unit's item master has exactly one active unit of stock.
        /// </summary>
        public bool CheckForUnitOfStock(DataRow drUnitOfMeasure)
        {
            // Two active rows flagged as unit of stock give 2 and so false, as does none.
            return CountActiveFlagged(drUnitOfMeasure, chIsStockUoM.DataPropertyName) == 1;
        }

        /// <summary>
        /// True when the unit's item master has exactly one active default purchase unit.
        /// </summary>
        public bool CheckForDefaultPurchase(DataRow drUnitOfMeasure)
        {
            return CountActiveFlagged(drUnitOfMeasure, chDefaultPurchaseUoM.DataPropertyName) == 1;
        }

        /// <summary>
        /// Goes up to the parent item master and counts its child units whose Status and given flag
        /// are both true; the row passed is counted too when it qualifies. A row with no parent
        /// gives 0.
        /// </summary>
        private int CountActiveFlagged(DataRow drUnitOfMeasure, string sFlagColumn)
        {
            DataRow drItemMaster = drUnitOfMeasure.GetParentRow(SharedConstants.ITEMMASTERS_TO_UNITSOFMEASURE_RELATION);
            if (drItemMaster == null)
                return 0;

            return drItemMaster.GetChildRows(SharedConstants.ITEMMASTERS_TO_UNITSOFMEASURE_RELATION)
                .Count(dr => IsChecked(dr[chStatus.DataPropertyName]) && IsChecked(dr[sFlagColumn]));
        }

        private static bool IsChecked(object oValue)
        {
            // Null and DBNull count as unchecked; any other value goes through Convert.ToBoolean,
            // which throws for values it cannot convert.
            return oValue != null && oValue != DBNull.Value && Convert.ToBoolean(oValue);
        }

        /// <summary>
        /// Only the unit name and conversion factor columns are checked; any other column gets its
        /// error text cleared. An empty unit name, for example, sets the cell error from
        /// REQUIRED_FORMAT, marks the row as missing data and returns false; a passing cell leaves
        /// the row's error text to SharedFunctions.CheckRowErrorText.
        /// </summary>
        private bool CheckColumnValues(int iRowIndex, int iColumnIndex, object oValue)
        {
            string strErrorMessage = "";

            if (iColumnIndex == chUnitName.Index)
            {
                if (oValue == null || oValue == DBNull.Value || String.IsNullOrEmpty(oValue.ToString()))
                    strErrorMessage = String.Format(SharedConstants.REQUIRED_FORMAT, "unit name");
            }
            else if (iColumnIndex == chConversionFactor.Index)
            {
                if (oValue == null || oValue == DBNull.Value || !SharedFunctions.IsDecimalGreaterThanOrEqualTo0(oValue.ToString()))
                    strErrorMessage = String.Format(SharedConstants.NUMERIC_DECIMAL_FORMAT, "conversion factor");
            }

            dgvUnitsOfMeasure.Rows[iRowIndex].Cells[iColumnIndex].ErrorText = strErrorMessage;
            if (!String.IsNullOrEmpty(strErrorMessage))
            {
                dgvUnitsOfMeasure.Rows[iRowIndex].ErrorText = SharedConstants.ROW_MISSING_DATA;
                return false;
            }
            SharedFunctions.CheckRowErrorText(dgvUnitsOfMeasure, iRowIndex);
            return true;
        }

        private void dgvUnitsOfMeasure_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            // The error dialog is shown modally and disposed after it closes; an error event
            // without an exception is ignored.
            if (e.Exception != null)
            {
                ErrorHandler ehErrorHandler = new ErrorHandler(e.Exception);
                ehErrorHandler.ShowDialog();
                ehErrorHandler.Dispose();
            }
        }

        private void dgvUnitsOfMeasure_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            // Header cells have index -1 and are skipped; checking on every formatting pass keeps
            // error marks on bound rows the user never edited.
            if (e.ColumnIndex >= 0 && e.RowIndex >= 0)
            {
                CheckColumnValues(e.RowIndex, e.ColumnIndex, e.Value);
                SharedFunctions.FormatModifiedRows(dgvUnitsOfMeasure, e.RowIndex);
            }
        }

        private void dgvUnitsOfMeasure_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            ValidationCancel = false;
            // Only a bad conversion factor holds the user in the cell; a missing unit name just
            // shows its error text. FormattedValue is the text as typed, not yet parsed.
            if (!CheckColumnValues(e.RowIndex, e.ColumnIndex, e.FormattedValue) && e.ColumnIndex == chConversionFactor.Index)
            {
                MessageBox.Show("Please enter a properly formatted numeric value", SharedConstants.MESSAGE_BOX_TITLE, MessageBoxButtons.OK);
                e.Cancel = true;
                ValidationCancel = true;
            }
        }

        private void UnitsOfMeasureControl_TableNewRow(object sender, DataTableNewRowEventArgs e)
        {
            CurrencyManager cmCurrencyManager = m_bsUnitsOfMeasure.CurrencyManager;
            // With a current unit row, the new row copies its ItemMasterID; with an empty list
            // (position -1) the parent is set from the current item master through the relation
            // instead.
            if (cmCurrencyManager.Position >= 0)
            {
                e.Row[chItemMasterID.DataPropertyName] = (((DataRowView)cmCurrencyManager.Current).Row[chItemMasterID.DataPropertyName]);
            }
            else
            {
                SharedFunctions.SetParentToCurrentItemMaster(m_bsUnitsOfMeasure, e.Row, m_dsTrackPoint.Relations[SharedConstants.ITEMMASTERS_TO_UNITSOFMEASURE_RELATION]);
            }
            // Defaults: conversion factor 1, no unit flags set, and active.
            e.Row[chConversionFactor.DataPropertyName] = 1;
            e.Row[chIsStockUoM.DataPropertyName] = false;
            e.Row[chDefaultPurchaseUoM.DataPropertyName] = false;
            e.Row[chIsResellUoM.DataPropertyName] = false;
            e.Row[chIsCutLengthUoM.DataPropertyName] = false;
            e.Row[chStatus.DataPropertyName] = true;
        }

        /// <summary>
        /// A changed unit refreshes the part-tree rows of its item master, which take their units from it.
        /// </summary>
        private void UnitsOfMeasureControl_RowChanged(object sender, DataRowChangeEventArgs e)
        {
            // Rows left Unchanged, such as after AcceptChanges, are skipped; without a parts
            // connection nothing is refreshed.
            if (m_oDataAccess != null && m_oDataAccess.HasParadigmPlusPartsConnection && e.Row.RowState != DataRowState.Unchanged)
            {
                DataRow drItemMaster = e.Row.GetParentRow(SharedConstants.ITEMMASTERS_TO_UNITSOFMEASURE_RELATION);
                if (drItemMaster != null)
                {
                    // Each part row goes through a local because the update takes it by ref and a
                    // foreach variable cannot be passed that way.
                    foreach (DataRow drPart in (DataRow[])drItemMaster.GetChildRows(SharedConstants.ITEMMASTERS_TO_PARADIGMPLUSPARTS_PARTS_RELATION).Clone())
                    {
                        DataRow drChild = drPart;
                        m_oDataAccess.UpdateParadigmPlusPartFromItemMaster(ref drChild, m_dsTrackPoint, false);
                    }
                }
            }
        }

        protected override void Dispose(bool disposing)
        {
            // Without a prior Initialize no handlers were added and the data set is null.
            if (m_dsTrackPoint != null)
            {
                m_dsTrackPoint.Tables[SharedConstants.UNITSOFMEASURE_TABLE].TableNewRow -= new DataTableNewRowEventHandler(UnitsOfMeasureControl_TableNewRow);
                m_dsTrackPoint.Tables[SharedConstants.UNITSOFMEASURE_TABLE].RowChanged -= new DataRowChangeEventHandler(UnitsOfMeasureControl_RowChanged);
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The hidden ItemMasterID and UnitID columns keep the keys in the grid; TableNewRow reads
        /// the ItemMasterID column's property name to fill new rows.
        /// </summary>
        private void InitializeComponent()
        {
            dgvUnitsOfMeasure = new DataGridView();
            chUnitName = new DataGridViewTextBoxColumn { DataPropertyName = "UnitName", HeaderText = "Unit Name", Name = "chUnitName" };
            chConversionFactor = new DataGridViewTextBoxColumn { DataPropertyName = "ConversionFactor", HeaderText = "Conversion Factor", Name = "chConversionFactor" };
            chIsStockUoM = new DataGridViewCheckBoxColumn { DataPropertyName = "IsStockUoM", HeaderText = "Unit of Stock", Name = "chIsStockUoM" };
            chDefaultPurchaseUoM = new DataGridViewCheckBoxColumn { DataPropertyName = "DefaultPurchaseUoM", HeaderText = "Default Purchase", Name = "chDefaultPurchaseUoM" };
            chIsResellUoM = new DataGridViewCheckBoxColumn { DataPropertyName = "IsResellUoM", HeaderText = "Resell Unit", Name = "chIsResellUoM" };
            chIsCutLengthUoM = new DataGridViewCheckBoxColumn { DataPropertyName = "IsCutLengthUoM", HeaderText = "Cut Length Unit", Name = "chIsCutLengthUoM" };
            chStatus = new DataGridViewCheckBoxColumn { DataPropertyName = "Status", HeaderText = "Active", Name = "chStatus" };
            chItemMasterID = new DataGridViewTextBoxColumn { DataPropertyName = "ItemMasterID", Name = "chItemMasterID", Visible = false };
            chUnitID = new DataGridViewTextBoxColumn { DataPropertyName = "UnitID", Name = "chUnitID", Visible = false };
            ((System.ComponentModel.ISupportInitialize)(dgvUnitsOfMeasure)).BeginInit();
            SuspendLayout();
            dgvUnitsOfMeasure.Columns.AddRange(new DataGridViewColumn[] { chUnitName, chConversionFactor, chIsStockUoM,
                chDefaultPurchaseUoM, chIsResellUoM, chIsCutLengthUoM, chStatus, chItemMasterID, chUnitID });
            dgvUnitsOfMeasure.Dock = DockStyle.Fill;
            dgvUnitsOfMeasure.Name = "dgvUnitsOfMeasure";
            dgvUnitsOfMeasure.DataError += new DataGridViewDataErrorEventHandler(dgvUnitsOfMeasure_DataError);
            dgvUnitsOfMeasure.CellFormatting += new DataGridViewCellFormattingEventHandler(dgvUnitsOfMeasure_CellFormatting);
            dgvUnitsOfMeasure.CellValidating += new DataGridViewCellValidatingEventHandler(dgvUnitsOfMeasure_CellValidating);
            Controls.Add(dgvUnitsOfMeasure);
            Name = "UnitsOfMeasureControl";
            ((System.ComponentModel.ISupportInitialize)(dgvUnitsOfMeasure)).EndInit();
            ResumeLayout(false);
        }
    }
}
