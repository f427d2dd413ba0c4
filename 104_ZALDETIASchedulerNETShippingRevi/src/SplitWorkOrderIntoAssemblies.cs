/*
 * Lets the user pick, for each assembly sequence of a set of work orders, the shipment it should
 * join, then hands those choices to stored procedures that carry out the split. Initialize must
 * run first: it stores the configuration every database method reads, fills the work-order list
 * and binds the open shipments. Selecting a work order loads its assemblies into the WorkOrder
 * object once, and each grid row's Tag holds its AssemblySequence, so checkbox and combo edits
 * write straight back to those objects. The Split button turns them into comma-separated batches
 * in a working table under one session GUID, then runs the split for that session.
 */
using System;
using System.Windows.Forms;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using System.Text;

using ZALDETIA.Errorhandler;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET.ShippingRevised
{
	/// <summary>
	/// Summary description for SplitWorkOrderIntoAssemblies.
	/// </summary>
	public class SplitWorkOrderIntoAssemblies : System.Windows.Forms.Form
	{
		private System.Windows.Forms.GroupBox grpWorkOrders;
		private System.Windows.Forms.ListView lvWorkOrders;
		private System.Windows.Forms.GroupBox grpAssemblies;
		private System.Windows.Forms.Button btnSplit;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Label label1;
        private System.Windows.Forms.DataGridView dgvAssemblies;
        private System.Windows.Forms.DataGridViewCheckBoxColumn chCheck;
        private System.Windows.Forms.DataGridViewComboBoxColumn chAddToShipment;
        private System.Windows.Forms.DataGridViewTextBoxColumn chSeqNum;
        private System.Windows.Forms.DataGridViewTextBoxColumn chName;
        private System.Windows.Forms.DataGridViewTextBoxColumn chStatus;
        private System.Windows.Forms.DataGridViewTextBoxColumn chCurrentShipment;		
		
		/// <summary>
		/// Created after InitializeComponent, so the help button and the F1 topic are wired on the
		/// finished form.
		/// </summary>
		private System.Windows.Forms.HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME	= "CalnoVio.chm";
		private const string HELP_FILE_TOPIC = "CalnoVio/Shipping_Module/Split_Work_Order_to_Shipment_Form.htm";
		/// <summary>
		/// The caller's list; its split entries become list items directly, while unsplit entries
		/// are only used to look up their work orders.
		/// </summary>
		private WorkOrderList m_alWorkOrders;
		/// <summary>
		/// May be null; when set it preselects the toolbar combo, prefills grid cells and is the
		/// target for work orders the user never opened.
		/// </summary>
		private Shipment m_oDefaultShipment;
		private SchedulerConfiguration m_oSchedConfig;
		/// <summary>
		/// The grid's current combo editing control, kept so its handler can be detached when the
		/// grid hands out the editor again.
		/// </summary>
		private System.Windows.Forms.ComboBox m_cboAddToShipment;
		private System.Windows.Forms.CheckBox m_chkAddToShipment;
		private System.ComponentModel.IContainer components;
        private SplitContainer splitContainer1;
        private ToolStrip tsAssemblies;
        private ToolStripComboBox tscboShipment;
        private ToolStripButton tsbtnChangeShipment;

		public SplitWorkOrderIntoAssemblies()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			hpHelpProvider = new HelpProvider();
			this.HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);
		}

		/// <summary>
		/// Clearing the list also removes the sample items the designer adds.
		/// </summary>
		public void Initialize(SchedulerConfiguration schedConfig, WorkOrderList alWorkOrders, Shipment oDefShipment)
		{
			m_alWorkOrders = alWorkOrders;
			m_oDefaultShipment = oDefShipment;
			m_oSchedConfig = schedConfig;

			this.lvWorkOrders.BeginUpdate();
			lvWorkOrders.Items.Clear();
			ListViewItem item = null;
			// Split work orders are listed as given; an unsplit one with a line item is replaced
			// by the work orders the database returns for it, and an unsplit one with an empty
			// LineItemID is dropped.
			foreach(WorkOrder oWO in m_alWorkOrders)
			{
				if (oWO.SplitFlag)
				{
					item = lvWorkOrders.Items.Add(oWO.WorkOrderNumber);
					item.Tag = oWO;
				}
				else if (oWO.LineItemID != Guid.Empty)
					AddUnsplitOrders(oWO.LineItemID);
			}
			lvWorkOrders.EndUpdate();

			// Selecting the first item raises SelectedIndexChanged, which loads and shows its
			// assemblies before the shipment lists are bound below.
			if (lvWorkOrders.Items != null && lvWorkOrders.Items.Count > 0)
				lvWorkOrders.Items[0].Selected = true;

            this.dgvAssemblies.AlternatingRowsDefaultCellStyle.BackColor = m_oSchedConfig.AlternateRowColor;
			
			LoadOpenShipments();
		}

		/// <summary>
		/// Each row becomes a new WorkOrder holding only its ID and number; a NULL column leaves
		/// that property at its default. Rows read before an error stay in the list.
		/// </summary>
		private void AddUnsplitOrders(Guid lineItemID)
		{
			SqlConnection scCenterpoint = null;
			SqlDataReader dr = null;
			SqlCommand sqlCommand = null;
			try
			{
                // Every database method in this form picks its connection string by the same
                // schema flag.
                if (m_oSchedConfig.UseFENMEROSchema)
                    scCenterpoint = new SqlConnection(m_oSchedConfig.FENMEROConnectionString);
                else
                    scCenterpoint = new SqlConnection(m_oSchedConfig.SchedulerConnectionString);

				scCenterpoint.Open();

				sqlCommand = new SqlCommand("GetWorkOrdersForUnsplitOrder", scCenterpoint);
				sqlCommand.CommandType = CommandType.StoredProcedure;
				sqlCommand.CommandTimeout = m_oSchedConfig.CommandTimeOut;

				sqlCommand.Parameters.Add("@LineItemID", SqlDbType.UniqueIdentifier);
				sqlCommand.Parameters["@LineItemID"].Value = lineItemID;

				dr = sqlCommand.ExecuteReader();
				while(dr.Read())
				{
					WorkOrder oWO = new WorkOrder();

					if (dr["WorkOrderID"] != DBNull.Value)
						oWO.WorkOrderID = Convert.ToInt32(dr["WorkOrderID"]);
					if (dr["WorkOrderNumber"] != DBNull.Value)
						oWO.WorkOrderNumber = dr["WorkOrderNumber"].ToString();

					ListViewItem item = lvWorkOrders.Items.Add(oWO.WorkOrderNumber);
					item.Tag = oWO;
				}
			}
			catch(Exception ex)
			{
				ErrorHandler eh = new ErrorHandler(ex);
				eh.ShowDialog();
				eh.Dispose();
			}
			finally
			{
				if (dr != null && !dr.IsClosed)
				{
					dr.Close();
					dr = null;
				}

                if (scCenterpoint != null && scCenterpoint.State != System.Data.ConnectionState.Closed)
                {
                    scCenterpoint.Close();
                    scCenterpoint = null;
                }
			}
		}

		/// <summary>
		/// Loads the open shipments once and binds them to both the grid's combo column and the
		/// toolbar combo.
		/// </summary>
		private void LoadOpenShipments()
		{
			SqlConnection scCenterpoint = null;
			SqlCommand sqlCommand = null;
			SqlDataAdapter sqlDA = null;
			try
			{
                if (m_oSchedConfig.UseFENMEROSchema)
                    scCenterpoint = new SqlConnection(m_oSchedConfig.FENMEROConnectionString);
                else
                    scCenterpoint = new SqlConnection(m_oSchedConfig.SchedulerConnectionString);

                scCenterpoint.Open();

				sqlCommand = new SqlCommand("GetOpenShipments", scCenterpoint);
				sqlCommand.CommandType = CommandType.StoredProcedure;
				sqlCommand.CommandTimeout = m_oSchedConfig.CommandTimeOut;
				sqlDA = new SqlDataAdapter(sqlCommand);

				DataTable dt = new DataTable();
				sqlDA.Fill(dt);

				this.chAddToShipment.DataSource = dt;
				this.chAddToShipment.DisplayMember = "ShipmentName";
				this.chAddToShipment.ValueMember = "ShipmentID";

				// The toolbar combo gets its own copy of the table, so its selection is not tied
				// to the binding used by the grid column.
				this.tscboShipment.ComboBox.DataSource = dt.Copy();
				this.tscboShipment.ComboBox.DisplayMember = "ShipmentName";
				this.tscboShipment.ComboBox.ValueMember = "ShipmentID";

				if (m_oDefaultShipment != null)
				{
					// Shipment IDs are ints under the FENMERO schema and GUIDs otherwise. The value is
					// converted so it compares equal to the ShipmentID values in the bound table.
					if (m_oSchedConfig.UseFENMEROSchema)
						this.tscboShipment.ComboBox.SelectedValue = Convert.ToInt32(m_oDefaultShipment.ID);
					else
						this.tscboShipment.ComboBox.SelectedValue = new Guid(m_oDefaultShipment.ID.ToString());
				}
			}
			catch(Exception ex)
			{
				ErrorHandler eh = new ErrorHandler(ex);
				eh.ShowDialog();
				eh.Dispose();
			}
			finally
			{
                if (scCenterpoint != null && scCenterpoint.State != System.Data.ConnectionState.Closed)
                {
                    scCenterpoint.Close();
                    scCenterpoint = null;
                }
			}
		}

		/// <summary>
		/// Acts only when exactly one item is selected; the event that fires as the old item is
		/// deselected has a count of zero and is ignored.
		/// </summary>
		private void lvWorkOrders_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if (lvWorkOrders.SelectedItems != null && lvWorkOrders.SelectedItems.Count == 1)
			{
				WorkOrder oWO = (WorkOrder)lvWorkOrders.SelectedItems[0].Tag;
				// Assemblies are fetched only once per work order; an empty result is fetched
				// again on the next selection.
				if (oWO.Assemblies == null || oWO.Assemblies.Count == 0)
					oWO.Assemblies = this.GetAssemblyInformation(oWO.WorkOrderID.ToString());

				PopulateAssemblies(oWO);
			}
		}

		/// <summary>
		/// Rebuilds every row from the work order's assemblies, so switching work orders shows
		/// whatever edits were stored on the objects.
		/// </summary>
		private void PopulateAssemblies(WorkOrder oWO)
		{
			dgvAssemblies.Rows.Clear();

			if (oWO.Assemblies.Count > 0)
			{
				int workOrderIndex = 0;
				foreach(AssemblySequence oAS in oWO.Assemblies)
				{
					workOrderIndex = dgvAssemblies.Rows.Add();

					dgvAssemblies.Rows[workOrderIndex].Tag = oAS;
					dgvAssemblies.Rows[workOrderIndex].Cells["chSeqNum"].Value = oAS.SequenceNumber;
					dgvAssemblies.Rows[workOrderIndex].Cells["chName"].Value = oAS.AssemblyName;
					dgvAssemblies.Rows[workOrderIndex].Cells["chStatus"].Value = oAS.Status.ToString();
					if (oAS.CurrentShipmentNumber != null && oAS.CurrentShipmentNumber.Length > 0)
						dgvAssemblies.Rows[workOrderIndex].Cells["chCurrentShipment"].Value = oAS.CurrentShipmentNumber + " - " + oAS.CurrentShipmentName;

					// The default shipment is shown only when no choice has been recorded yet. A
					// recorded 0 leaves the cell blank.
					if (oAS.AddToNewShipmentID == 0 && m_oDefaultShipment != null)
					{
						if (m_oSchedConfig.UseFENMEROSchema)
							dgvAssemblies.Rows[workOrderIndex].Cells["chAddToShipment"].Value = Convert.ToInt32(m_oDefaultShipment.ID);
						else
							dgvAssemblies.Rows[workOrderIndex].Cells["chAddToShipment"].Value = new Guid(m_oDefaultShipment.ID.ToString());
					}
					else if (oAS.AddToNewShipmentID != 0)
						{
							if (m_oSchedConfig.UseFENMEROSchema)
								dgvAssemblies.Rows[workOrderIndex].Cells["chAddToShipment"].Value = Convert.ToInt32(oAS.AddToNewShipmentID);
							else
								dgvAssemblies.Rows[workOrderIndex].Cells["chAddToShipment"].Value = new Guid(oAS.AddToNewShipmentID.ToString());
						}

					// Ticked only for assemblies not yet on a shipment; GetAssemblyInformation
					// sets AddToNewShipment for exactly those rows.
					if (oAS.CurrentShipmentID == 0 && oAS.AddToNewShipment)
						dgvAssemblies.Rows[workOrderIndex].Cells["chCheck"].Value = true;
				}
			}
		}

		/// <summary>
		/// Returns one AssemblySequence per row of the stored procedure; on an error the rows read
		/// so far are returned.
		/// </summary>
		private ArrayList GetAssemblyInformation(string workOrderID)
		{
			ArrayList alList = new ArrayList();

			AssemblySequence oAssSeq = new AssemblySequence();
			SqlConnection scCenterpoint = null;
			SqlDataReader dr = null;
			SqlCommand sqlCommand = null;
			try
			{
                if (m_oSchedConfig.UseFENMEROSchema)
                    scCenterpoint = new SqlConnection(m_oSchedConfig.FENMEROConnectionString);
                else
                    scCenterpoint = new SqlConnection(m_oSchedConfig.SchedulerConnectionString);

				scCenterpoint.Open();

				sqlCommand = new SqlCommand("GetAssemblyInfoForWorkOrderSplit", scCenterpoint);
				sqlCommand.CommandType = CommandType.StoredProcedure;
				sqlCommand.CommandTimeout = m_oSchedConfig.CommandTimeOut;
                // The ID arrives as a string and is sent as an int under the FENMERO schema or as
                // a GUID otherwise.
                if (m_oSchedConfig.UseFENMEROSchema)
                {
                    sqlCommand.Parameters.Add("@WorkOrderID", SqlDbType.Int);
                    sqlCommand.Parameters["@WorkOrderID"].Value = Convert.ToInt32(workOrderID);
                }
                else
                {
                    sqlCommand.Parameters.Add("@WorkOrderID", SqlDbType.UniqueIdentifier);
                    sqlCommand.Parameters["@WorkOrderID"].Value = new Guid(workOrderID);
                }

				dr = sqlCommand.ExecuteReader();
				while(dr.Read())
				{
					oAssSeq = new AssemblySequence();

					if (dr["AssemblyName"] != DBNull.Value)
						oAssSeq.AssemblyName = dr["AssemblyName"].ToString();
					if (dr["SequenceNumber"] != DBNull.Value)
						oAssSeq.SequenceNumber = Convert.ToInt32(dr["SequenceNumber"]);
					if (dr["Status"] != DBNull.Value)
						oAssSeq.Status = (AssemblyStatus)Convert.ToInt32(dr["Status"]);
					if (dr["AssemblySequenceID"] != DBNull.Value)
						oAssSeq.AssemblySequenceID = Convert.ToInt32(dr["AssemblySequenceID"]);
					if (dr["WorkOrderGroupID"] != DBNull.Value)
						oAssSeq.WorkOrderGroupID = new Guid(dr["WorkOrderGroupID"].ToString());
					// A NULL ShipmentID means the assembly is on no shipment; it is flagged to be
					// added and CurrentShipmentID keeps its default.
					if (dr["ShipmentID"] != DBNull.Value)
						oAssSeq.CurrentShipmentID = Convert.ToInt32(dr["ShipmentID"]);
					else
						oAssSeq.AddToNewShipment = true;
					if (dr["ShipmentNumber"] != DBNull.Value)
						oAssSeq.CurrentShipmentNumber = dr["ShipmentNumber"].ToString();
					if (dr["ShipmentName"] != DBNull.Value)
						oAssSeq.CurrentShipmentName = dr["ShipmentName"].ToString();

					alList.Add(oAssSeq);
				}
			}
			catch(Exception ex)
			{
				ErrorHandler eh = new ErrorHandler(ex);
				eh.ShowDialog();
				eh.Dispose();
			}
			finally
			{
				if (dr != null && !dr.IsClosed)
				{
					dr.Close();
					dr = null;
				}

                if (scCenterpoint != null && scCenterpoint.State != System.Data.ConnectionState.Closed)
                {
                    scCenterpoint.Close();
                    scCenterpoint = null;
                }
			}

			return alList;
		}

		/// <summary>
		/// The three lists stay aligned: the nth entry of each describes the same assembly, so
		/// every branch appends to all three together.
		/// </summary>
		private void btnSplit_Click(object sender, System.EventArgs e)
		{
			StringBuilder sbAssemblySequenceIDs = new StringBuilder();
			StringBuilder sbShipmentIDs = new StringBuilder();
			StringBuilder sbOldShipmentIDs = new StringBuilder();

			// One session ID covers all batches, so SplitAssemblies processes everything written
			// here as a single split.
			Guid sessionID = Guid.NewGuid();

			foreach(ListViewItem item in this.lvWorkOrders.Items)
			{
				WorkOrder oWO = (WorkOrder)item.Tag;
				// A work order the user opened sends only the assemblies ticked in the grid.
				if (oWO.Assemblies != null && oWO.Assemblies.Count > 0)
				{
					foreach(AssemblySequence oAS in oWO.Assemblies)
						if (oAS.AddToNewShipment)
						{
							// Validation stops at the first ticked assembly with no shipment;
							// batches already written under this session stay in the working
							// table, and the split is not run.
							if (oAS.AddToNewShipmentID == 0)
							{
								MessageBox.Show("Please specify a shipment for every assembly sequence that is being split.",
									"Split Assemblies",MessageBoxButtons.OK,MessageBoxIcon.Exclamation);
								return;
							}

							if (sbAssemblySequenceIDs.Length > 0)
								sbAssemblySequenceIDs.Append(",");
							sbAssemblySequenceIDs.Append(oAS.AssemblySequenceID);

							if (sbShipmentIDs.Length > 0)
								sbShipmentIDs.Append(",");
							sbShipmentIDs.Append(oAS.AddToNewShipmentID);

							if (sbOldShipmentIDs.Length > 0)
								sbOldShipmentIDs.Append(",");
							sbOldShipmentIDs.Append(oAS.CurrentShipmentID);

							// Batches are flushed once the ID list passes 4000 characters. With
							// five-digit IDs the list is 6n-1 characters long, so the flush
							// happens at the 667th ID (4001 characters).
							if (sbAssemblySequenceIDs.Length > 4000)
							{
								AddSplitAssembliesToWorkingTable(sbAssemblySequenceIDs.ToString(), sbShipmentIDs.ToString(), sbOldShipmentIDs.ToString(), sessionID);
								sbAssemblySequenceIDs = new StringBuilder();
								sbShipmentIDs = new StringBuilder();
								sbOldShipmentIDs = new StringBuilder();
							}
						}
				}
				else
				{
					// A work order never opened is loaded here, and its assemblies that are on no
					// shipment or already on the default shipment go to the default shipment.
					oWO.Assemblies = this.GetAssemblyInformation(oWO.WorkOrderID.ToString());
					if (oWO.Assemblies != null)
						foreach(AssemblySequence oAS in oWO.Assemblies)
							if (oAS.CurrentShipmentID == 0 && m_oDefaultShipment != null ||
								(m_oDefaultShipment != null && oAS.CurrentShipmentID == m_oDefaultShipment.ID))
							{
								if (sbAssemblySequenceIDs.Length > 0)
									sbAssemblySequenceIDs.Append(",");
								sbAssemblySequenceIDs.Append(oAS.AssemblySequenceID);

								if (sbShipmentIDs.Length > 0)
									sbShipmentIDs.Append(",");
								sbShipmentIDs.Append(m_oDefaultShipment.ID);

								if (sbOldShipmentIDs.Length > 0)
									sbOldShipmentIDs.Append(",");
								// For these rows the old and new shipment are both the default
								// shipment's ID.
								sbOldShipmentIDs.Append(m_oDefaultShipment.ID);

								if (sbAssemblySequenceIDs.Length > 4000)
								{
									AddSplitAssembliesToWorkingTable(sbAssemblySequenceIDs.ToString(), sbShipmentIDs.ToString(), sbOldShipmentIDs.ToString(), sessionID);
									sbAssemblySequenceIDs = new StringBuilder();
									sbShipmentIDs = new StringBuilder();
									sbOldShipmentIDs = new StringBuilder();
								}
							}
				}
			}
			// Flushes the last partial batch; without it any IDs under the threshold would never
			// reach the working table.
			if (sbAssemblySequenceIDs.Length > 0)
			{
				AddSplitAssembliesToWorkingTable(sbAssemblySequenceIDs.ToString(), sbShipmentIDs.ToString(), sbOldShipmentIDs.ToString(), sessionID);
				sbAssemblySequenceIDs = new StringBuilder();
				sbShipmentIDs = new StringBuilder();
			}
			
			// Runs even when nothing was written, and the dialog returns OK even if a database
			// call above showed an error.
			SplitAssemblies(sessionID);

			this.DialogResult = DialogResult.OK;
		}

		/// <summary>
		/// Writes one batch of aligned comma-separated lists to the working table under the session
		/// ID.
		/// </summary>
		private void AddSplitAssembliesToWorkingTable(string sAssSeqIDs, string sShipmentIDs, string OldShipmentIDs, Guid gSessionID)
		{
			SqlConnection scCenterpoint = null;
			SqlCommand sqlCommand = null;
			try
			{
                if (m_oSchedConfig.UseFENMEROSchema)
                    scCenterpoint = new SqlConnection(m_oSchedConfig.FENMEROConnectionString);
                else
                    scCenterpoint = new SqlConnection(m_oSchedConfig.SchedulerConnectionString);

                scCenterpoint.Open();

				sqlCommand = new SqlCommand("AddSplitAssembliesToWorkingTable", scCenterpoint);
				sqlCommand.CommandType = CommandType.StoredProcedure;
				sqlCommand.CommandTimeout = m_oSchedConfig.CommandTimeOut;

                sqlCommand.Parameters.Add("@AssemblySequenceIDs", SqlDbType.VarChar);
                sqlCommand.Parameters["@AssemblySequenceIDs"].Value = sAssSeqIDs;
                sqlCommand.Parameters.Add("@ShipmentIDs", SqlDbType.VarChar);
                sqlCommand.Parameters["@ShipmentIDs"].Value = sShipmentIDs;
                sqlCommand.Parameters.Add("@OldShipmentIDs", SqlDbType.VarChar);
                sqlCommand.Parameters["@OldShipmentIDs"].Value = OldShipmentIDs;
                sqlCommand.Parameters.Add("@SessionID", SqlDbType.UniqueIdentifier);
                sqlCommand.Parameters["@SessionID"].Value = gSessionID;

				sqlCommand.ExecuteNonQuery();
			}
			catch(Exception ex)
			{
				ErrorHandler eh = new ErrorHandler(ex);
				eh.ShowDialog();
				eh.Dispose();
			}
			finally
			{
                if (scCenterpoint != null && scCenterpoint.State != System.Data.ConnectionState.Closed)
                {
                    scCenterpoint.Close();
                    scCenterpoint = null;
                }
			}
		}

		/// <summary>
		/// Performs the split for every working-table row of the session; outside the FENMERO
		/// schema it also passes the configured CenterPoint database name.
		/// </summary>
		private void SplitAssemblies(Guid gSessionID)
		{
			SqlConnection scCenterpoint = null;
			SqlCommand sqlCommand = null;
			try
			{
                if (m_oSchedConfig.UseFENMEROSchema)
                    scCenterpoint = new SqlConnection(m_oSchedConfig.FENMEROConnectionString);
                else
                    scCenterpoint = new SqlConnection(m_oSchedConfig.SchedulerConnectionString);

                scCenterpoint.Open();

				sqlCommand = new SqlCommand("SplitAssemblies", scCenterpoint);
				sqlCommand.CommandType = CommandType.StoredProcedure;
				sqlCommand.CommandTimeout = m_oSchedConfig.CommandTimeOut;
				sqlCommand.Parameters.Add("@SessionID", SqlDbType.UniqueIdentifier);
				sqlCommand.Parameters["@SessionID"].Value = gSessionID;
                if (!m_oSchedConfig.UseFENMEROSchema)
                {
                    sqlCommand.Parameters.Add("@CenterpointDatabase", SqlDbType.VarChar);
                    sqlCommand.Parameters["@CenterpointDatabase"].Value = m_oSchedConfig.CenterPointDatabase;
                }

				sqlCommand.ExecuteNonQuery();
			}
			catch(Exception ex)
			{
				ErrorHandler eh = new ErrorHandler(ex);
				eh.ShowDialog();
				eh.Dispose();
			}
			finally
			{
                if (scCenterpoint != null && scCenterpoint.State != System.Data.ConnectionState.Closed)
                {
                    scCenterpoint.Close();
                    scCenterpoint = null;
                }
			}
		}

		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			// The designer already sets this button's DialogResult to Cancel, so this only repeats
			// the same result.
			this.DialogResult = DialogResult.Cancel;
		}

		/// <summary>
		/// The grid reuses its editing controls, so the handler is removed from the previous combo
		/// before being added; otherwise one selection would run it several times. Only the
		/// shipment column edits with a combo.
		/// </summary>
		private void dgvAssemblies_EditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
		{
			if (e.Control is ComboBox)
			{
				if (m_cboAddToShipment != null)
					m_cboAddToShipment.SelectedIndexChanged -= new EventHandler(m_cboAddToShipment_SelectedIndexChanged);

				m_cboAddToShipment = (ComboBox)e.Control;
				m_cboAddToShipment.SelectedIndexChanged +=new EventHandler(m_cboAddToShipment_SelectedIndexChanged);
			}
		}

		/// <summary>
		/// The row is taken from the first selected cell, and the chosen value is stored as an int
		/// on that row's AssemblySequence.
		/// </summary>
		private void m_cboAddToShipment_SelectedIndexChanged(object sender, EventArgs e)
		{
			int rowIndex = -1;
			if (this.dgvAssemblies.SelectedCells != null && this.dgvAssemblies.SelectedCells.Count > 0)
			{
				 rowIndex = this.dgvAssemblies.SelectedCells[0].RowIndex;
				AssemblySequence oAS = (AssemblySequence)this.dgvAssemblies.Rows[rowIndex].Tag;
				if (m_cboAddToShipment.SelectedValue != null)
					oAS.AddToNewShipmentID = Convert.ToInt32(m_cboAddToShipment.SelectedValue);
			}
		}

		private void dgvAssemblies_CellValueChanged(object sender, DataGridViewCellEventArgs e)
		{
            // Only the checkbox column is handled here; shipment changes reach the object through
            // the combo handler and the toolbar button.
            if (this.dgvAssemblies.Columns.Contains("chCheck") && e.ColumnIndex == this.dgvAssemblies.Columns["chCheck"].Index)
            {
                if (this.dgvAssemblies.Rows[e.RowIndex].Cells["chCheck"].Value != null)
                {
                    AssemblySequence oAS = (AssemblySequence)this.dgvAssemblies.Rows[e.RowIndex].Tag;
                    if (oAS != null)
                    {
                        oAS.AddToNewShipment = (bool)this.dgvAssemblies.Rows[e.RowIndex].Cells["chCheck"].Value;
                        // Ticking a row also copies its current shipment cell into the object, so
                        // a prefilled default counts as the user's choice.
                        if (oAS.AddToNewShipment && this.dgvAssemblies.Rows[e.RowIndex].Cells["chAddToShipment"].Value != null)
                        {
                            oAS.AddToNewShipmentID = Convert.ToInt32(this.dgvAssemblies.Rows[e.RowIndex].Cells["chAddToShipment"].Value);
                        }
                    }
                }
            }
		}

		/// <summary>
		/// A checkbox edit is otherwise committed only when the cell loses focus; committing at
		/// once makes CellValueChanged fire on each click.
		/// </summary>
		private void dgvAssemblies_CurrentCellDirtyStateChanged(object sender, EventArgs e)
		{
			if (this.dgvAssemblies.CurrentCell.ColumnIndex == this.dgvAssemblies.Columns["chCheck"].Index)
				this.dgvAssemblies.CommitEdit(DataGridViewDataErrorContexts.Commit);
		}

		/// <summary>
		/// Applies the toolbar shipment to every row that has at least one selected cell.
		/// </summary>
		private void tsbtnChangeShipment_Click(object sender, EventArgs e)
		{
			System.Collections.Generic.List<int> processedRows = new System.Collections.Generic.List<int>();

			if (this.tscboShipment.SelectedIndex > -1 && this.dgvAssemblies.SelectedCells != null
				&& this.dgvAssemblies.GetCellCount(DataGridViewElementStates.Selected) > 0)
			{
				for (int i = 0; i < this.dgvAssemblies.GetCellCount(DataGridViewElementStates.Selected); i++)
				{
					int rowIndex = this.dgvAssemblies.SelectedCells[i].RowIndex;

					// Several cells of one row can be selected, so each row is updated only once.
					if (!processedRows.Contains(rowIndex))
					{
						this.dgvAssemblies.Rows[rowIndex].Cells["chAddToShipment"].Value = this.tscboShipment.ComboBox.SelectedValue;
						processedRows.Add(rowIndex);

						AssemblySequence oAS = (AssemblySequence)this.dgvAssemblies.Rows[rowIndex].Tag;
						// The shipment cell change does not reach CellValueChanged's logic, so the
						// object is updated here directly; the row's checkbox is left as it is.
						if (oAS != null)
							oAS.AddToNewShipmentID = Convert.ToInt32(this.tscboShipment.ComboBox.SelectedValue);
					}
				}
			}
		}

		/// <summary>
		///  Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// Only components created through the designer container are disposed here.
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.Windows.Forms.ListViewItem listViewItem1 = new System.Windows.Forms.ListViewItem(new string[] {
            "1000 1of1"}, -1, System.Drawing.SystemColors.HighlightText, System.Drawing.SystemColors.Highlight, null);
            System.Windows.Forms.ListViewItem listViewItem2 = new System.Windows.Forms.ListViewItem("1001 1of1");
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SplitWorkOrderIntoAssemblies));
            this.grpWorkOrders = new System.Windows.Forms.GroupBox();
            this.lvWorkOrders = new System.Windows.Forms.ListView();
            this.grpAssemblies = new System.Windows.Forms.GroupBox();
            this.dgvAssemblies = new System.Windows.Forms.DataGridView();
            this.chCheck = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.chAddToShipment = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.chSeqNum = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chStatus = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chCurrentShipment = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tsAssemblies = new System.Windows.Forms.ToolStrip();
            this.btnSplit = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.tscboShipment = new System.Windows.Forms.ToolStripComboBox();
            this.tsbtnChangeShipment = new System.Windows.Forms.ToolStripButton();
            this.grpWorkOrders.SuspendLayout();
            this.grpAssemblies.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvAssemblies)).BeginInit();
            this.tsAssemblies.SuspendLayout();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.SuspendLayout();
            // 
            // grpWorkOrders
            // 
            this.grpWorkOrders.Controls.Add(this.lvWorkOrders);
            this.grpWorkOrders.Dock = System.Windows.Forms.DockStyle.Fill;
            this.grpWorkOrders.Location = new System.Drawing.Point(0, 0);
            this.grpWorkOrders.Name = "grpWorkOrders";
            this.grpWorkOrders.Size = new System.Drawing.Size(96, 436);
            this.grpWorkOrders.TabIndex = 0;
            this.grpWorkOrders.TabStop = false;
            this.grpWorkOrders.Text = "Work Orders";
            // 
            // lvWorkOrders
            // 
            this.lvWorkOrders.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lvWorkOrders.FullRowSelect = true;
            this.lvWorkOrders.HideSelection = false;
            this.lvWorkOrders.Items.AddRange(new System.Windows.Forms.ListViewItem[] {
            listViewItem1,
            listViewItem2});
            this.lvWorkOrders.Location = new System.Drawing.Point(3, 16);
            this.lvWorkOrders.MultiSelect = false;
            this.lvWorkOrders.Name = "lvWorkOrders";
            this.lvWorkOrders.Size = new System.Drawing.Size(90, 417);
            this.lvWorkOrders.TabIndex = 1;
            this.lvWorkOrders.UseCompatibleStateImageBehavior = false;
            this.lvWorkOrders.View = System.Windows.Forms.View.SmallIcon;
            this.lvWorkOrders.SelectedIndexChanged += new System.EventHandler(this.lvWorkOrders_SelectedIndexChanged);
            // 
            // grpAssemblies
            // 
            this.grpAssemblies.Controls.Add(this.dgvAssemblies);
            this.grpAssemblies.Controls.Add(this.tsAssemblies);
            this.grpAssemblies.Dock = System.Windows.Forms.DockStyle.Fill;
            this.grpAssemblies.Location = new System.Drawing.Point(0, 0);
            this.grpAssemblies.Name = "grpAssemblies";
            this.grpAssemblies.Size = new System.Drawing.Size(528, 436);
            this.grpAssemblies.TabIndex = 1;
            this.grpAssemblies.TabStop = false;
            this.grpAssemblies.Text = "Assemblies";
            // 
            // dgvAssemblies
            // 
            this.dgvAssemblies.AllowUserToAddRows = false;
            this.dgvAssemblies.AllowUserToDeleteRows = false;
            this.dgvAssemblies.AllowUserToResizeRows = false;
            this.dgvAssemblies.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvAssemblies.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgvAssemblies.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.dgvAssemblies.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dgvAssemblies.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.chCheck,
            this.chAddToShipment,
            this.chSeqNum,
            this.chName,
            this.chStatus,
            this.chCurrentShipment});
            this.dgvAssemblies.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvAssemblies.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke;
            this.dgvAssemblies.Location = new System.Drawing.Point(3, 41);
            this.dgvAssemblies.Name = "dgvAssemblies";
            this.dgvAssemblies.RowHeadersVisible = false;
            this.dgvAssemblies.Size = new System.Drawing.Size(522, 392);
            this.dgvAssemblies.TabIndex = 5;
            this.dgvAssemblies.CurrentCellDirtyStateChanged += new System.EventHandler(this.dgvAssemblies_CurrentCellDirtyStateChanged);
            this.dgvAssemblies.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvAssemblies_CellValueChanged);
            this.dgvAssemblies.EditingControlShowing += new System.Windows.Forms.DataGridViewEditingControlShowingEventHandler(this.dgvAssemblies_EditingControlShowing);
            // 
            // chCheck
            // 
            this.chCheck.FillWeight = 10F;
            this.chCheck.HeaderText = "";
            this.chCheck.Name = "chCheck";
            // 
            // chAddToShipment
            // 
            this.chAddToShipment.FillWeight = 25F;
            this.chAddToShipment.HeaderText = "Add To Shipment";
            this.chAddToShipment.Name = "chAddToShipment";
            // 
            // chSeqNum
            // 
            this.chSeqNum.FillWeight = 20F;
            this.chSeqNum.HeaderText = "Sequence #";
            this.chSeqNum.Name = "chSeqNum";
            this.chSeqNum.ReadOnly = true;
            // 
            // chName
            // 
            this.chName.FillWeight = 20F;
            this.chName.HeaderText = "Name";
            this.chName.Name = "chName";
            this.chName.ReadOnly = true;
            // 
            // chStatus
            // 
            this.chStatus.FillWeight = 20F;
            this.chStatus.HeaderText = "Status";
            this.chStatus.Name = "chStatus";
            this.chStatus.ReadOnly = true;
            // 
            // chCurrentShipment
            // 
            this.chCurrentShipment.FillWeight = 25F;
            this.chCurrentShipment.HeaderText = "Current Shipment";
            this.chCurrentShipment.Name = "chCurrentShipment";
            this.chCurrentShipment.ReadOnly = true;
            // 
            // tsAssemblies
            // 
            this.tsAssemblies.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tscboShipment,
            this.tsbtnChangeShipment});
            this.tsAssemblies.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tsAssemblies.Location = new System.Drawing.Point(3, 16);
            this.tsAssemblies.Name = "tsAssemblies";
            this.tsAssemblies.Size = new System.Drawing.Size(522, 25);
            this.tsAssemblies.TabIndex = 6;
            this.tsAssemblies.Text = "toolStrip1";
            // 
            // btnSplit
            // 
            this.btnSplit.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnSplit.Location = new System.Drawing.Point(479, 449);
            this.btnSplit.Name = "btnSplit";
            this.btnSplit.Size = new System.Drawing.Size(75, 23);
            this.btnSplit.TabIndex = 2;
            this.btnSplit.Text = "Split";
            this.btnSplit.UseVisualStyleBackColor = true;
            this.btnSplit.Click += new System.EventHandler(this.btnSplit_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(559, 449);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 3;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // label1
            // 
            this.label1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(4, 445);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(302, 13);
            this.label1.TabIndex = 4;
            this.label1.Text = "*Select the assemblies to be planned for the selected shipment";
            // 
            // splitContainer1
            // 
            this.splitContainer1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.splitContainer1.Location = new System.Drawing.Point(8, 8);
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.grpWorkOrders);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.grpAssemblies);
            this.splitContainer1.Size = new System.Drawing.Size(628, 436);
            this.splitContainer1.SplitterDistance = 96;
            this.splitContainer1.TabIndex = 5;
            // 
            // tscboShipment
            // 
            this.tscboShipment.Name = "tscboShipment";
            this.tscboShipment.Size = new System.Drawing.Size(121, 25);
            // 
            // tsbtnChangeShipment
            // 
            this.tsbtnChangeShipment.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tsbtnChangeShipment.Image = global::ZALDETIA.SchedulerNET.ShippingRevised.Properties.Resources.XPNew;
            this.tsbtnChangeShipment.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbtnChangeShipment.Name = "tsbtnChangeShipment";
            this.tsbtnChangeShipment.Size = new System.Drawing.Size(23, 22);
            this.tsbtnChangeShipment.Text = "Change selected rows to shipment";
            this.tsbtnChangeShipment.Click += new System.EventHandler(this.tsbtnChangeShipment_Click);
            // 
            // SplitWorkOrderIntoAssemblies
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Window;
            this.ClientSize = new System.Drawing.Size(642, 478);
            this.Controls.Add(this.splitContainer1);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnSplit);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MinimumSize = new System.Drawing.Size(650, 512);
            this.Name = "SplitWorkOrderIntoAssemblies";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Split Work Order To Shipment";
            this.grpWorkOrders.ResumeLayout(false);
            this.grpAssemblies.ResumeLayout(false);
            this.grpAssemblies.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvAssemblies)).EndInit();
            this.tsAssemblies.ResumeLayout(false);
            this.tsAssemblies.PerformLayout();
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

		}
		#endregion
	}
}
