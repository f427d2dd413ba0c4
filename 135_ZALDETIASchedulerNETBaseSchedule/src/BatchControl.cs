using System;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using System.Drawing;
using System.Windows.Forms;
using ListViewColumnSorter = ZALDETIA.UserManagement.ListViewColumnSorter;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
	public partial class BatchControl : UserControl
	{
		private BaseDataAccess _dataAccess;
		private SchedulerConfiguration _schedulerConfig;
	
		private MasterSchedule _currentSchedule;
		private ListViewColumnSorter _columnSorter;

		/// <summary>
		/// Event for displaying reports stored in the Batch
		/// </summary>
		public event DisplayReportsEventHandler DisplayReports;

		/// <summary>
		/// Event for Communications with Machines
		/// </summary>
		public event RunMachinesEventHandler RunMachinesEvent;

		/// <summary>
		/// Constructor.  Sets up all necessary variables.
		/// </summary>
		public BatchControl()
		{
			InitializeComponent();
		}//end constructor

		/// <summary>
		/// Initializes the user control.  This control will set up its
		/// connection to the database.
		/// </summary>
		/// <param name="oDataAccess"></param>
		/// <param name="oConfig"></param>
		public void Initialize(BaseDataAccess oDataAccess, SchedulerConfiguration oConfig)
		{
			// Initialize must run before RefreshControl or Reprocess, because both use these
			// fields.
			_dataAccess = oDataAccess;
			_schedulerConfig = oConfig;

			// The sorter is attached only to lvBatch, so lvProcessed keeps its insertion order.
			_columnSorter = new ListViewColumnSorter();
			lvBatch.ListViewItemSorter = _columnSorter;
		}//end Initialize

		/// <summary>
		/// Public method to handle refreshing the control
		/// </summary>
		public void RefreshControl()
		{
			Cursor = Cursors.WaitCursor;
			try
			{
				// Only the list on the visible tab is reloaded. The other list refreshes when its
				// tab is selected, because SelectedIndexChanged calls this method.
				if(tabProcessed.SelectedTab == tpProcessing)
				{
					// Until CurrentSchedule is set, a refresh leaves the list unchanged instead of
					// clearing it.
					if(_currentSchedule != null)
					{
						lvBatch.BeginUpdate();
						try
						{
							lvBatch.Items.Clear();
							DataTable resultsTable = _dataAccess.GetBatchesProcessing(_currentSchedule.ScheduleID);
							PopulateProcessing(resultsTable);
						}
						finally
						{
							lvBatch.EndUpdate();
						}
					}//end if schedule != null
				}
				else
				{
					if(_currentSchedule != null)
					{
						lvProcessed.BeginUpdate();
						try
						{
							lvProcessed.Items.Clear();
							DataTable resultsTable = _dataAccess.GetBatchesProcessed(_currentSchedule.ScheduleID);
							PopulateProcessed(resultsTable);
						}
						finally
						{
							lvProcessed.EndUpdate();
						}
					}//end if schedule != null
				}//end if processed tab selected				
			}//end try
			catch(Exception ex)
			{
                // Errors are shown in a modal dialog, which is disposed once it closes.
                var frm = new ZALDETIA.Errorhandler.ErrorHandler(ex);
				frm.ShowDialog();
				frm.Dispose();
			}//end catch
			finally
			{
				// The wait cursor is restored whether loading succeeded or failed.
				Cursor = Cursors.Default;
			}//end finally
		}//end refreshControl

	          	
		/// <summary>
		/// Helper method to get a list of the selected batches.
		/// </summary>
		/// <returns></returns>
		public ArrayList GetSelectedItems(bool Processed)
		{
            ArrayList oReturn = new ArrayList();
			ListViewItem selItem = null;
            string batchIndex = "";

            // The flag selects the list to read: true reads lvProcessed and false reads lvBatch.
            if (Processed)
            {
                //Processed
                if (lvProcessed.SelectedItems != null)
                {
                    // loop through for each selected item
                    for (int ii = 0; ii < lvProcessed.SelectedItems.Count; ii++)
                    {
                        selItem = lvProcessed.SelectedItems[ii];
                        if(selItem != null)
                        {
                            batchIndex = selItem.Tag.ToString();
                            // Items whose Tag text is empty are skipped, so the result can be
                            // shorter than the selection.
                            if(batchIndex.Length > 0)
                            {
                                oReturn.Add(batchIndex);
                            }//end if batchIndex not empty
                        }//end if selItem != null
                    }//end for each selected item
                }//end if selected items != null
            }
            else
            {
                //Processing
                if (lvBatch.SelectedItems != null)
                {
                    // loop through for each selected item
                    for (int ii = 0; ii < lvBatch.SelectedItems.Count; ii++)
                    {
                        selItem = lvBatch.SelectedItems[ii];
                        if(selItem != null)
                        {
                            batchIndex = selItem.Tag.ToString();
                            if(batchIndex.Length > 0)
                            {
                                oReturn.Add(batchIndex);
                            }//end if batchIndex not empty
                        }//end if selItem != null
                    }//end for each selected item
                }//end if selected items != null
            }//end if processed
			return oReturn;
		}//end getSelectedItems

		/// <summary>
		/// Property to set the current schedule
		/// </summary>
		public MasterSchedule CurrentSchedule
		{
			// This property is write-only. RefreshControl does nothing until it has been set.
			set{_currentSchedule = value;}
		}//end prop CurrentSchedule

		#region Event handlers

		/// <summary>
		/// Event fired when the user clicks the Refresh button on the menu
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void tsbRefresh_Click(object sender, EventArgs e)
		{
			RefreshControl();
		}//end tsbRefresh_Click

		/// <summary>
		/// Event fired when the user clicks the Paperwork button on the menu
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void tsbPaperwork_Click(object sender, EventArgs e)
		{
			//Display The Paperwork!
			if(DisplayReports != null)
				DisplayReports();
		
		}//end tsbPaperwork_Click

		/// <summary>
		/// Event fired when the user clicks on the column header
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void lvBatch_ColumnClick(object sender, ColumnClickEventArgs e)
		{
            // Clicking the column already being sorted flips its direction. Clicking a different
            // column starts that column at ascending.
            if (e.Column == _columnSorter.SortColumn)
            {
                // Reverse the current sort direction for this column.
                if(_columnSorter.Order == System.Windows.Forms.SortOrder.Ascending)
                {
                    _columnSorter.Order = System.Windows.Forms.SortOrder.Descending;
                }//end if ascending
                else
                {
                    _columnSorter.Order = System.Windows.Forms.SortOrder.Ascending;
                }//end if descending
            }//end if current column was clicked
            else
            {
                // Set the column number that is to be sorted; default to ascending.
                _columnSorter.SortColumn = e.Column;
                _columnSorter.Order = System.Windows.Forms.SortOrder.Ascending;
            }//end if new column

            // Perform the sort with these new sort options.
            lvBatch.Sort();
		}//end lvBatch_columnclick

		/// <summary>
		/// Event fired when the user clicks the View Errors item from the menu
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void tsbViewErrors_Click(object sender, EventArgs e)
		{
			ViewErrors();
		}//end tsbViewErrors_Click

		/// <summary>
		/// Event fired when the user clicks the View Paperwork menu item off
		/// the context menu
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void viewPaperworkToolStripMenuItem_Click(object sender, EventArgs e)
		{
			//Display The Paperwork!
			if(DisplayReports != null)
				DisplayReports();
		}//end viewPaperworkToolStripMenuItem_Click

		/// <summary>
		/// Event fired when the user clicks the View Errors menu item off the
		/// context menu
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void viewErrorsToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ViewErrors();
		}//end view errors event

		/// <summary>
		/// Event fired when the user clicks the Reprocess button.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void tsbReprocess_Click(object sender, EventArgs e)
		{
			// Reprocess reports its own failures, so the refresh always runs afterwards and
			// reloads the attempt counts.
			Reprocess();
			RefreshControl();
		}//end tsbReprocess_Click

		/// <summary>
		/// Event fired when the user clicks the reprocess item off the context menu
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void reprocessToolStripMenuItem_Click(object sender, EventArgs e)
		{
			Reprocess();
			RefreshControl();
		}//end event reprocess handler

		/// <summary>
		/// Event fired when the user selects a new tab.  The list also gets refreshed.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void tabProcessed_SelectedIndexChanged(object sender, EventArgs e)
		{
			RefreshControl();
		}//end tab control selectedIndexChanged event

		/// <summary>
		/// Event fired when the user clicks the refresh menu item off the context menu
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void tsbProcRefresh_Click(object sender, EventArgs e)
		{
			RefreshControl();
		}//end tsbProcRefresh_Click

		#endregion

		#region Processing Tab Helper Methods

		/// <summary>
		/// Populates the list for the processing tab
		/// </summary>
		/// <param name="resultsTable"></param>
		private void PopulateProcessing(DataTable resultsTable)
		{
			string batchId = "";
			string batchName = "";
			string numAttempts = "";
			string dateAdded = "";
			string releaseProcessed = "";
			string reportsProcessed = "";
			string machinesProcessed = "";
			string hasError = "";
			string releaseQueueId = "";
			string numAssemblies = "";

			if (resultsTable == null)
			{
				// A null table is turned into an exception, which RefreshControl catches and shows
				// in the error dialog.
				throw new Exception("An error occurred while retrieving batches. Please try refreshing to see if that resolves the issue. ");
			}

			// The list was already cleared before the fetch, so an empty result leaves it empty.
			if (resultsTable.Rows == null || resultsTable.Rows.Count <= 0)
				return;

			for (int ii = 0; ii < resultsTable.Rows.Count; ii++)
			{
				DataRow row = resultsTable.Rows[ii];
				batchId = batchName = numAttempts = dateAdded = releaseProcessed = "";
				reportsProcessed = machinesProcessed = hasError = releaseQueueId = numAssemblies = "";

				if (resultsTable.Columns.Contains("BatchID") && row["BatchID"] != DBNull.Value)
					batchId = row["BatchID"].ToString();
				if (resultsTable.Columns.Contains("Name") && row["Name"] != DBNull.Value)
					batchName = row["Name"].ToString();
				if (resultsTable.Columns.Contains("NumberOfAttempts") && row["NumberOfAttempts"] != DBNull.Value)
					numAttempts = row["NumberOfAttempts"].ToString();
				if (resultsTable.Columns.Contains("DateAdded") && row["DateAdded"] != DBNull.Value)
					dateAdded = row["DateAdded"].ToString();
				if (resultsTable.Columns.Contains("ReleaseProcessed") && row["ReleaseProcessed"] != DBNull.Value)
					releaseProcessed = row["ReleaseProcessed"].ToString();
				if (resultsTable.Columns.Contains("ReportsProcessed") && row["ReportsProcessed"] != DBNull.Value)
					reportsProcessed = row["ReportsProcessed"].ToString();
				if (resultsTable.Columns.Contains("MachinesProcessed") && row["MachinesProcessed"] != DBNull.Value)
					machinesProcessed = row["MachinesProcessed"].ToString();
				if (resultsTable.Columns.Contains("ReleaseQueueID") && row["ReleaseQueueID"] != DBNull.Value)
					releaseQueueId = row["ReleaseQueueID"].ToString();
				if (resultsTable.Columns.Contains("ErrorID"))
					hasError = row["ErrorID"] != DBNull.Value ? "Yes" : "No";
				if (resultsTable.Columns.Contains("NumAssemblies") && row["NumAssemblies"] != DBNull.Value)
					numAssemblies = row["NumAssemblies"].ToString();

				// A row is listed only when every field in this check is non-empty. dateAdded is
				// not part of the check, so a row can appear with a blank queue date.
				if (batchId.Length > 0 && batchName.Length > 0 && numAttempts.Length > 0
					&& releaseProcessed.Length > 0 && reportsProcessed.Length > 0 && machinesProcessed.Length > 0
					&& hasError.Length > 0 && releaseQueueId.Length > 0 && numAssemblies.Length > 0)
				{
					// The subitem order must match the lvBatch column order in the designer.
					// ReleaseQueueID sits at index 7 and is kept in a zero-width column, so it
					// stays hidden but Reprocess can still read it.
					ListViewItem item = new ListViewItem(new string[] { batchName, numAttempts, dateAdded,
						releaseProcessed, reportsProcessed, machinesProcessed, hasError, releaseQueueId, numAssemblies });
					// The batch id goes in Tag because GetSelectedItems reads Tag.ToString().
					// Every item added to either list needs a non-null Tag.
					item.Tag = batchId;
					if (hasError == "Yes")
						item.BackColor = Color.Red;
					lvBatch.Items.Add(item);
				}
			}
		}//end PopulateProcessing

		/// <summary>
		/// Populates the list for the processed tab
		/// </summary>
		/// <param name="resultsTable"></param>
		private void PopulateProcessed(DataTable resultsTable)
		{
			string batchId = "";
			string batchName = "";
			string numAssemblies = "";
			string startDate = "";
			string completionDate = "";

			if (resultsTable == null)
			{
				throw new Exception("An error occurred while retrieving batches. Please try refreshing to see if that resolves the issue. ");
			}

			if (resultsTable.Rows == null || resultsTable.Rows.Count <= 0)
				return;

			for (int ii = 0; ii < resultsTable.Rows.Count; ii++)
			{
				DataRow row = resultsTable.Rows[ii];
				batchId = batchName = numAssemblies = startDate = completionDate = "";

				// BID takes precedence, and BatchID is used only when BID is absent or null.
				if (resultsTable.Columns.Contains("BID") && row["BID"] != DBNull.Value)
					batchId = row["BID"].ToString();
				else if (resultsTable.Columns.Contains("BatchID") && row["BatchID"] != DBNull.Value)
					batchId = row["BatchID"].ToString();
				if (resultsTable.Columns.Contains("Name") && row["Name"] != DBNull.Value)
					batchName = row["Name"].ToString();
				if (resultsTable.Columns.Contains("StartDate") && row["StartDate"] != DBNull.Value)
					startDate = row["StartDate"].ToString();
				if (resultsTable.Columns.Contains("CompletionDate") && row["CompletionDate"] != DBNull.Value)
					completionDate = row["CompletionDate"].ToString();
				if (resultsTable.Columns.Contains("NumAssemblies") && row["NumAssemblies"] != DBNull.Value)
					numAssemblies = row["NumAssemblies"].ToString();

				if (batchId.Length > 0 && batchName.Length > 0 && startDate.Length > 0
					&& completionDate.Length > 0 && numAssemblies.Length > 0)
				{
					// The subitem order must match the lvProcessed columns: batch, start date,
					// completion date, assemblies.
					ListViewItem item = new ListViewItem(new string[] { batchName, startDate, completionDate, numAssemblies });
					item.Tag = batchId;
					lvProcessed.Items.Add(item);
				}
			}
		}//end PopulateProcessed

		#endregion

		#region Menu Helper Methods

		/// <summary>
		/// Common code to launch the form for viewing errors
		/// </summary>
		private void ViewErrors()
		{
            // Errors are looked up only for batches selected on the Processing list.
            ArrayList selList = GetSelectedItems(false);
			if(selList.Count > 0)
			{
				FormViewBatchErrors frmErrors = new FormViewBatchErrors();
				frmErrors.Initialize(_dataAccess, selList);
				frmErrors.ShowDialog();
			}//end if something is selected
			else
			{
				// With no selection, a warning is shown and the errors form is not opened.
				MessageBox.Show("Please select a batch to view errors for.",
					"View Errors", MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}//end if no selection
		}//end viewErrors

		/// <summary>
		/// Common code to reprocess a batch (i.e. reset the number of tries)
		/// </summary>
		private void Reprocess()
		{
			SqlConnection connection = null;
			try
			{
                // All selected queue IDs go to the stored procedure as one comma-separated
                // varchar. A comma is added before every item except the first, so there is no
                // leading or trailing separator.
                string strSelection = "";
                if(lvBatch.SelectedItems != null && lvBatch.SelectedItems.Count > 0)
                {
                    for (int cur = 0; cur < lvBatch.SelectedItems.Count; cur++)
                    {
                        ListViewItem batch = lvBatch.SelectedItems[cur];
                        if (cur != 0)
                        {
                            strSelection += ",";
                        }
                       
                        // SubItems[7] is the ReleaseQueueID cell, because that is its position in
                        // the array built in PopulateProcessing. If that array is reordered, this
                        // sends the wrong values to the reset procedure. For example, selecting
                        // rows with queue IDs 12 and 40 builds "12,40".
                        strSelection += batch.SubItems[7].Text;
                    }

                    // UseFENMEROSchema decides which database the reset procedure runs against.
                    if (_schedulerConfig.UseFENMEROSchema)
                        connection = new SqlConnection(_dataAccess.FENMEROConnectionString);
                    else
                        connection = new SqlConnection(_dataAccess.CalnovioConnectionString);
                    connection.Open();

                    SqlCommand command = new SqlCommand("ResetReleaseQueueNumberOfAttempts", connection);
                    command.CommandType = CommandType.StoredProcedure;
                    command.Parameters.Add("@ReleaseQueueIDs", SqlDbType.VarChar);
                    command.Parameters["@ReleaseQueueIDs"].Value = strSelection;
                    command.ExecuteNonQuery();
                    command.Dispose();
                }
                else
                {
                    // Nothing is sent to the database when no row is selected.
                    MessageBox.Show("Please select a row to reprocess.", 
						"Reprocess", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }

			}//end try
			catch(Exception ex)
			{
                ZALDETIA.Errorhandler.ErrorHandler frm = new ZALDETIA.Errorhandler.ErrorHandler(ex);
				frm.ShowDialog();
				frm.Dispose();
			}//end catch
			finally
			{
				// The connection is closed here so that it is released on both the success and
				// failure paths.
				if (connection != null)
					connection.Close();
			}//end finally
		}//end reprocess
		#endregion

		/// <summary>
		/// Event fired when the user clicks the Paperwork button on the menu
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void tsbProcPaperwork_Click(object sender, EventArgs e)
		{
			//Display The Paperwork!
			if(DisplayReports != null)
				DisplayReports();
		
		}//end tsbProcPaperwork_Click


		private void RunMachines(object sender, EventArgs e)
		{
			if(RunMachinesEvent != null)
				RunMachinesEvent(ScheduleControlSource.FromBatch);
		}//end RunMachines
	}//end class
}//end namespace
