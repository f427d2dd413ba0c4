/*
 * Gives an editable grid over the parent-branches table of a shared DataSet. Initialize must be
 * called first: it stores the DataSet, fills the combo columns' lookup lists, and binds a filtered
 * view. The grid events then flag an empty Name through CheckColumnValues and keep Default Branch
 * ticked on at most one shown row. The toolbar and context menu hand copy and paste to
 * SharedFunctions. The Show Inactive button switches the view's filter.
 */
using System;
using System.Data;
using System.Windows.Forms;
using ZALDETIA.SchedulerNET;

namespace TrackPointMaintenance
{
	public partial class ParentBranchesControl : UserControl
	{
		/// <summary>
		/// Set by Initialize; SetupColumns and the paste handler read tables from it, so both need
		/// Initialize to have run.
		/// </summary>
		private DataSet m_dsTrackPoint;
		private BindingSource m_bsParentBranches;

		public ParentBranchesControl()
		{
			InitializeComponent();
		}

		/// <summary>
		/// SetupColumns runs after the DataSet is stored because it reads the lookup tables from
		/// it.
		/// </summary>
		public void Initialize(DataSet dsTrackPoint, SchedulerConfiguration oConfig)
		{
			this.m_dsTrackPoint = dsTrackPoint;
			this.dgvParentBranches.AutoGenerateColumns = false;
			this.SetupColumns();

			this.m_bsParentBranches = new BindingSource();
			this.m_bsParentBranches.DataSource = new DataView(this.m_dsTrackPoint.Tables[SharedConstants.PARENTBRANCHES_TABLE]);
			// Hides the BranchID 0 row and inactive rows; tsbtnShowInactive_Click puts back this
			// same expression when unchecked.
			this.m_bsParentBranches.Filter = "BranchID <> 0 AND IsActive = 1";
			this.dgvParentBranches.DataSource = this.m_bsParentBranches;

			// The boneyard columns are only hidden, so they stay bound to their data.
			if (!oConfig.Boneyard)
			{
				this.chBoneyardDefaultGroupID.Visible = false;
				this.chBoneyardDefaultLocationID.Visible = false;
			}
		}

		/// <summary>
		/// Validate raises validation on the focused control; EndCurrentEdit then pushes any
		/// pending row edit into the bound view.
		/// </summary>
		public void CommitCurrentChanges()
		{
			this.Validate();
			if (this.dgvParentBranches != null && this.dgvParentBranches.BindingContext != null)
				this.dgvParentBranches.BindingContext[this.dgvParentBranches.DataSource, this.dgvParentBranches.DataMember].EndCurrentEdit();
		}

		/// <summary>
		/// Only cell and row error text left by CheckColumnValues can make this return false.
		/// </summary>
		public bool ValidateData()
		{
			return !SharedFunctions.GridHasErrorText(this.dgvParentBranches);
		}

		private void SetupColumns()
		{
			this.chCompanyID.DataSource = this.m_dsTrackPoint.Tables[SharedConstants.COMPANIES_TABLE];
			this.chCompanyID.DisplayMember = "Name";
			this.chCompanyID.ValueMember = "CompanyID";

			this.chMultiSiteID.DataSource = this.m_dsTrackPoint.Tables[SharedConstants.MULTISITES_TABLE];
			this.chMultiSiteID.DisplayMember = "MultiSiteName";
			this.chMultiSiteID.ValueMember = "MultiSiteID";

			BindingSource oBranchesBinding = new BindingSource();
			oBranchesBinding.DataSource = new DataView(this.m_dsTrackPoint.Tables[SharedConstants.BRANCHES_TABLE]);

			this.chBoneyardDefaultLocationID.DataSource = oBranchesBinding;
			this.chBoneyardDefaultLocationID.DisplayMember = "Name";
			this.chBoneyardDefaultLocationID.ValueMember = "BranchID";

			this.chBoneyardDefaultGroupID.DataSource = this.m_dsTrackPoint.Tables[SharedConstants.ITEMGROUPS_TABLE];
			this.chBoneyardDefaultGroupID.DisplayMember = "Name";
			this.chBoneyardDefaultGroupID.ValueMember = "GroupID";
		}

		/// <summary>
		/// Only the Name column is checked: null, DBNull or text that trims to nothing (for example
		/// "  ") sets the required message. The cell's error text is written on every call, so a
		/// valid value clears an old message. Row error text is set on failure and left to
		/// CheckRowErrorText otherwise.
		/// </summary>
		private bool CheckColumnValues(int iRowIndex, int iColumnIndex, object oValue)
		{
			bool bRetValue = true;
			string strErrorText = "";
			if (iColumnIndex == this.chName.Index)
			{
				if (oValue == null || oValue == DBNull.Value || oValue.ToString().Trim().Length == 0)
				{
					strErrorText = string.Format(SharedConstants.REQUIRED_FORMAT, this.chName.HeaderText);
				}
			}
			this.dgvParentBranches.Rows[iRowIndex].Cells[iColumnIndex].ErrorText = strErrorText;
			if (!string.IsNullOrEmpty(strErrorText))
			{
				this.dgvParentBranches.Rows[iRowIndex].ErrorText = SharedConstants.ROW_MISSING_DATA;
				bRetValue = false;
			}
			else
				SharedFunctions.CheckRowErrorText(this.dgvParentBranches, iRowIndex);
			return bRetValue;
		}

		private void dgvParentBranches_DataError(object sender, DataGridViewDataErrorEventArgs e)
		{
			if (e.Exception != null)
			{
				ZALDETIA.Errorhandler.ErrorHandler oError = new ZALDETIA.Errorhandler.ErrorHandler(e.Exception);
				oError.ShowDialog();
				oError.Dispose();
			}
		}

		private void dgvParentBranches_DefaultValuesNeeded(object sender, DataGridViewRowEventArgs e)
		{
			// New rows start active, so they still pass the default IsActive = 1 filter.
			e.Row.Cells[this.chCountryID.Index].Value = 0;
			e.Row.Cells[this.chIsActive.Index].Value = true;
		}

		/// <summary>
		/// Checking on each formatted cell flags rows whose stored Name is empty even if no one has
		/// edited them.
		/// </summary>
		private void dgvParentBranches_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
		{
			if (e.ColumnIndex >= 0 && e.RowIndex >= 0)
			{
				this.CheckColumnValues(e.RowIndex, e.ColumnIndex, e.Value);
				SharedFunctions.FormatModifiedRows(this.dgvParentBranches, e.RowIndex);
			}
		}

		private void dgvParentBranches_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
		{
			if (!this.CheckColumnValues(e.RowIndex, e.ColumnIndex, e.FormattedValue))
				this.dgvParentBranches.Rows[e.RowIndex].Cells[e.ColumnIndex].Value = "";
		}

		/// <summary>
		/// Ticking Default Branch on a row sets it false on every other grid row. Rows hidden by
		/// the filter are not touched.
		/// </summary>
		private void dgvParentBranches_CellValueChanged(object sender, DataGridViewCellEventArgs e)
		{
			if (e.RowIndex >= 0 && e.ColumnIndex >= 0 && this.dgvParentBranches.Rows[e.RowIndex].Cells[e.ColumnIndex].Value != null)
			{
				bool bColumnValue = false;
				if (e.ColumnIndex == this.chDefaultBranch.Index)
				{
					bColumnValue = (bool)this.dgvParentBranches.Rows[e.RowIndex].Cells[e.ColumnIndex].Value;
					if (bColumnValue)
					{
						for (int iLoopRow = 0; iLoopRow < this.dgvParentBranches.Rows.Count; iLoopRow++)
						{
							if (iLoopRow != e.RowIndex)
							{
								this.dgvParentBranches.Rows[iLoopRow].Cells[e.ColumnIndex].Value = false;
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// A checkbox edit is committed at once, so CellValueChanged runs as soon as the box is
		/// clicked.
		/// </summary>
		private void dgvParentBranches_CurrentCellDirtyStateChanged(object sender, EventArgs e)
		{
			if (this.dgvParentBranches.CurrentCell.ColumnIndex == this.chDefaultBranch.Index)
				this.dgvParentBranches.CommitEdit(DataGridViewDataErrorContexts.Commit);
		}


		private void tsbtnCopy_Click(object sender, EventArgs e)
		{
			SharedFunctions.CopyFromDataGrid(this.dgvParentBranches);
		}

		private void tsbtnPaste_Click(object sender, EventArgs e)
		{
			SharedFunctions.PasteToDataGrid(this.dgvParentBranches, this.m_dsTrackPoint.Tables[SharedConstants.PARENTBRANCHES_TABLE]);
		}

		private void tsbtnSelectAll_Click(object sender, EventArgs e)
		{
			this.dgvParentBranches.SelectAll();
		}

		/// <summary>
		/// CheckOnClick flips Checked before Click runs. Checked shows inactive rows too, but the
		/// BranchID 0 row stays hidden either way.
		/// </summary>
		private void tsbtnShowInactive_Click(object sender, EventArgs e)
		{
			if (this.tsbtnShowInactive.Checked)
				this.m_bsParentBranches.Filter = "BranchID <> 0";
			else
				this.m_bsParentBranches.Filter = "BranchID <> 0 AND IsActive = 1";
		}
	}
}
