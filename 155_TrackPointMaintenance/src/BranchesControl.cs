using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using ZALDETIA.Errorhandler;

namespace TrackPointMaintenance
{
	public partial class BranchesControl : UserControl
	{
		private	DataSet m_dsTrackPoint = null;

		public BranchesControl() {
			InitializeComponent();
		}

		/// <summary>
		/// This must run before the grid is used, since it creates m_bsLocation and SetupColumns
		/// reads m_dsTrackPoint.
		/// </summary>
		public void Initialize(DataSet dsTrackPoint)
		{
			m_dsTrackPoint = dsTrackPoint;

			dgvLocation.AutoGenerateColumns = false;

			m_bsLocation = new BindingSource();
			m_bsLocation.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.BRANCHES_TABLE]);
			// BranchID 0 is never shown in the grid. This must match the unchecked case in
			// tsbtnShowInactive_Click.
			m_bsLocation.Filter = "BranchID <> 0 AND IsActive = 1";
			dgvLocation.DataSource = m_bsLocation;

			SetupColumns();
		}

		public void CommitCurrentChanges()
		{
			Validate();

			if(dgvLocation != null && dgvLocation.BindingContext != null)
			{
				dgvLocation.BindingContext[dgvLocation.DataSource, dgvLocation.DataMember].EndCurrentEdit();
			}
		}

		public bool ValidateData()
		{
			return !SharedFunctions.GridHasErrorText(dgvLocation);
		}
		#region Private Methods

		private void SetupColumns()
		{
			// Load the Company combos...
			chCompanyID.DataSource = m_dsTrackPoint.Tables[SharedConstants.COMPANIES_TABLE];
			chCompanyID.DisplayMember = "Name";
			chCompanyID.ValueMember = "CompanyID";

			// Load the Parent Branches combos...
			m_bsParentBranchesFiltered = new BindingSource();
			m_bsParentBranchesFiltered.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.PARENTBRANCHES_TABLE]);

			m_bsParentBranchesUnfiltered = new BindingSource();
			m_bsParentBranchesUnfiltered.DataSource = new DataView(m_dsTrackPoint.Tables[SharedConstants.PARENTBRANCHES_TABLE]);
	
			chParentBranchID.DataSource = m_bsParentBranchesUnfiltered;
			chParentBranchID.DisplayMember = "Name";
			chParentBranchID.ValueMember = "BranchID";
		}

		// Checks to see all the field conditions for every row are correct. 
		// Returns true if the data is ok.
		private bool CheckColumnValues(int iRowIndex, int iColumnIndex, object oValue) {
			bool	bRetVal = true;
			string	strError = "";

			// Check the Name column
			if (iColumnIndex == chName.Index) {
				if (oValue == null || oValue == DBNull.Value || oValue.ToString().Trim().Length == 0) {
					strError = string.Format(SharedConstants.REQUIRED_FORMAT, "Name");
				}
			}


			// Set the new error text
			dgvLocation.Rows[iRowIndex].Cells[iColumnIndex].ErrorText = strError;

			if (!string.IsNullOrEmpty(strError))
			{
				dgvLocation.Rows[iRowIndex].ErrorText = SharedConstants.ROW_MISSING_DATA;
				bRetVal = false;
			}
			else
			{
				// Clear the row error if the message was here
				SharedFunctions.CheckRowErrorText(dgvLocation, iRowIndex);
			}

			return bRetVal;
		}
		#endregion

		#region Event Handlers
		private void dgvLocation_DataError(object sender, DataGridViewDataErrorEventArgs e)
		{
			if (e.Exception != null)
			{
				ErrorHandler eh = new ErrorHandler(e.Exception);
				eh.ShowDialog();
				eh.Dispose();
			}
		}

		private void dgvLocation_DefaultValuesNeeded(object sender, DataGridViewRowEventArgs e)
		{
			// A new row starts with CountryID 0 and active.
			e.Row.Cells[chCountryID.Index].Value = 0;
			e.Row.Cells[chIsActive.Index].Value = true;
		}

		private void dgvLocation_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
		{
			// Header cells have index -1 and are skipped.
			if (e.ColumnIndex >= 0 && e.RowIndex >= 0)
			{
				// Check the value of the column
				CheckColumnValues(e.RowIndex, e.ColumnIndex, e.Value);

				// Format the row
				SharedFunctions.FormatModifiedRows(dgvLocation, e.RowIndex);
			}
		}

		private void dgvLocation_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
		{
			if (!CheckColumnValues(e.RowIndex, e.ColumnIndex, e.FormattedValue))
			{
				// Clear the contents of the cell so nothing is committed to the backing data store
				dgvLocation.Rows[e.RowIndex].Cells[e.ColumnIndex].Value = "";
			}
		}

		private void dgvLocation_CellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
		{
			// Check for the Parent Branches
			if (e.ColumnIndex == chParentBranchID.Index) {
				//	This sucks, but we have to work around the marshalling error when trying
				//	to set the element at the column level.
				DataGridViewComboBoxCell cbo = (DataGridViewComboBoxCell)dgvLocation[e.ColumnIndex, e.RowIndex];
				// The column keeps the unfiltered list so rows whose parent is inactive can still
				// show their value. Only the cell being edited gets the active-only list, and
				// CellEndEdit swaps it back.
				cbo.DataSource = m_bsParentBranchesFiltered;

				// Set filter
				m_bsParentBranchesFiltered.Filter = "BranchID = 0 OR IsActive = 1";
			}
		}

		private void dgvLocation_CellEndEdit(object sender, DataGridViewCellEventArgs e)
		{
			// Check for the Parent Branches
			if (e.ColumnIndex == chParentBranchID.Index) {
				//	This sucks, but we have to work around the marshalling error when trying
				//	to set the element at the column level.
				DataGridViewComboBoxCell cbo = (DataGridViewComboBoxCell)dgvLocation[e.ColumnIndex, e.RowIndex];
				// This must undo the swap made in CellBeginEdit for the same cell, or that cell
				// keeps the filtered list.
				cbo.DataSource = m_bsParentBranchesUnfiltered;
				m_bsParentBranchesFiltered.RemoveFilter();
			}
		}
		#endregion

		#region Toolstrip Event Handlers
		private void tsbtnAddLocations_Click(object sender, EventArgs e)
		{
			if (dgvLocation.SelectedCells != null && dgvLocation.SelectedCells.Count > 0)
			{
				// Ensure all changes have been committed
				CommitCurrentChanges();

				List<Int32> branches = new List<Int32>();
				Int32 iBranchId;

				// Get a list of Branch IDs that were selected
				foreach(DataGridViewCell cell in dgvLocation.SelectedCells)
				{
					// The new row is skipped because its BranchID cell has no value, and unboxing
					// null to Int32 would throw.
					if (dgvLocation.Rows[cell.RowIndex].IsNewRow)
					{
						continue;
					}

					iBranchId = (Int32)dgvLocation.Rows[cell.RowIndex].Cells[chBranchID.Index].Value;
					// Several selected cells in one row give one ID. For example, four cells
					// across two rows give two IDs.
					if (!branches.Contains(iBranchId))
					{
						branches.Add(iBranchId);
					}
				}

				// Inform the program of the event
				if (AddItemLocations != null)
				{
					AddItemLocations(this, new AddItemLocationsEventArgs(branches));
				}
			}
		}

		private void tsbtnCopy_Click(object sender, EventArgs e)
		{
			SharedFunctions.CopyFromDataGrid(dgvLocation);
		}

		private void tsbtnPaste_Click(object sender, EventArgs e)
		{
			SharedFunctions.PasteToDataGrid(dgvLocation, m_dsTrackPoint.Tables[SharedConstants.BRANCHES_TABLE]);
		}

		private void tsbtnSelectAll_Click(object sender, EventArgs e)
		{
			dgvLocation.SelectAll();
		}

		private void tsbtnShowInactive_Click(object sender, EventArgs e)
		{
			m_bsLocation.Filter = tsbtnShowInactive.Checked ? "BranchID <> 0" : "BranchID <> 0 AND IsActive = 1";
		}
		#endregion

		public event AddItemLocationsHandler AddItemLocations;
	}
}
