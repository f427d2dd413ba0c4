/*
 * Draws work order assemblies as a day-by-day bar chart in a DataGridView. Initialize reads the
 * first table of a DataSet, turns each non-rejected row into a WorkOrderAssemblyRow, and tracks
 * the earliest and latest dates to size the calendar. It then builds fixed text columns followed
 * by one image column per day, each tagged with its date, and fills each row with ship and
 * completion icons and a colored bar whose color follows the assembly status. IsExcluded decides
 * which days are non-working, using exclusion data stored by the five-argument Initialize or, if
 * none was ever given, weekends.
 */
using System.Collections.Generic;
using System;
using System.Data;
using System.Windows.Forms;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.ComponentModel;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.TrackingShared
{
	public class CtlWorkOrderAssembliesChart : System.Windows.Forms.UserControl
	{
		/// <summary>
		/// Bar colors chosen by status in Initialize; the constructor sets them and paints the
		/// legend labels with the same values.
		/// </summary>
		private System.Drawing.Color m_oColorPastDue;
		private System.Drawing.Color m_oColorScheduled;
		private System.Drawing.Color m_oColorWIP;
		private System.Drawing.Color m_oColorComplete;
        /// <summary>
        /// Global non-working dates, null until the five-argument Initialize stores a list. While
        /// this and the dictionary are both null, IsExcluded falls back to weekends.
        /// </summary>
        private List<DateTime> m_oExclusionDates;
        /// <summary>
        /// Per-date lists of master schedule IDs for which that date is non-working; IsExcluded
        /// looks keys up by date only, with the time part dropped.
        /// </summary>
        private Dictionary<DateTime, List<int>> m_dcExclusionDatesToMasterSchedules;
        private System.ComponentModel.IContainer components;
		private System.Windows.Forms.DataGridView dgvMain;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
		private System.Windows.Forms.Label lblPastDue;
		private System.Windows.Forms.Label lblInProduction;
		private System.Windows.Forms.Label lblCompleteColor;
		private System.Windows.Forms.Label lblNotStarted;
		private System.Windows.Forms.PictureBox pictureBox1;
		private System.Windows.Forms.PictureBox pictureBox2;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.Label label7;

		#region WorkOrderAssemblyRow Class
		/// <summary>
		/// One assembly taken from a data row; DateTime.MinValue in StartDate, PlanShipDate or
		/// CompleteDate means the source column was null.
		/// </summary>
		private class WorkOrderAssemblyRow
		{
			public DateTime StartDate;
			public int LeadTime;
			public AssemblyStatus Status;
			public string Name;
            public string Description;
			public string Schedule;
            public string SequenceNumber;
            public DateTime PlanShipDate;
            public DateTime CompleteDate;
            public string SalesOrderNum;
            public string WorkOrderNum;
            public int MasterScheduleID;

			public WorkOrderAssemblyRow ()
			{
			}
                
			/// <summary>
			/// Copies the values as given; the raw status integer is cast to AssemblyStatus.
			/// </summary>
			public WorkOrderAssemblyRow (DateTime dtStart, int iLeadTime, int iStatus, string sName, string description,
                                         string sSchedule, string sSequenceNumber, DateTime dtPlanShipDate, DateTime dtCompleteDate, string sSalesOrderNum, string sWorkOrderNum, int masterScheduleID)
			{
				StartDate = dtStart;
				LeadTime = iLeadTime;
				Name = sName;
                Description = description;
				Schedule = sSchedule;
                SequenceNumber = sSequenceNumber;
                PlanShipDate = dtPlanShipDate;
                CompleteDate = dtCompleteDate;
                SalesOrderNum = sSalesOrderNum;
                WorkOrderNum = sWorkOrderNum;
                MasterScheduleID = masterScheduleID;
                try
				{
					Status = (AssemblyStatus)System.Convert.ToInt32(iStatus);
				}
				catch
				{
					Status = AssemblyStatus.Scheduled;
				}
			}
		}
		#endregion
		
		public CtlWorkOrderAssembliesChart()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

			m_oColorPastDue = Color.Red;
			m_oColorScheduled = Color.Blue;
			m_oColorWIP = Color.Yellow;
			m_oColorComplete = Color.Green;

			lblCompleteColor.BackColor = m_oColorComplete;
			lblPastDue.BackColor = m_oColorPastDue;
			lblInProduction.BackColor = m_oColorWIP;
			lblNotStarted.BackColor = m_oColorScheduled;
			// White text keeps the label readable on the blue not-started color.
			lblNotStarted.ForeColor = Color.White;
		}

        /// <summary>
        /// Stores both exclusion sources before drawing so IsExcluded sees them; either may be
        /// null. The values stay in the fields, so later calls to the three-argument overload reuse
        /// them.
        /// </summary>
        public void Initialize(DataSet dsWorkOrderAssemblyData, List<DateTime> oExclusionDates, Dictionary<DateTime, List<int>> masterScheduleExclusionDates, bool bChangeStartForm, bool showAssemblyDescription)
        {
            this.m_oExclusionDates = oExclusionDates;
            this.m_dcExclusionDatesToMasterSchedules = masterScheduleExclusionDates;

            this.Initialize(dsWorkOrderAssemblyData, bChangeStartForm, showAssemblyDescription);
        }

        /// <summary>
        /// Rebuilds all columns and rows on each call. Only Tables[0] is read, and every column
        /// name used below must exist in it, or the DataRow indexer throws.
        /// </summary>
        public void Initialize(DataSet dsWorkOrderAssemblyData, bool bChangeStartForm, bool showAssemblyDescription)
		{
			// Convert data set to a nicer data structure
            DataTable sedtData = dsWorkOrderAssemblyData.Tables[0];
			List<WorkOrderAssemblyRow> loWorkOrders = new List<WorkOrderAssemblyRow>();
			// dtMaxDate ends up holding the earliest start, completion or ship date and becomes
			// the first calendar column, while dtMinDate ends up holding the latest end date; they
			// start at opposite extremes so the first real date replaces them.
			DateTime dtMaxDate = DateTime.MaxValue;
			DateTime dtMinDate = DateTime.MinValue;
            string salesOrderNum = "";
            string workOrderNum = "";

			foreach (DataRow row in sedtData.Rows)
			{
				// Rows whose Reject flag is true are left out entirely; a null Reject counts as
				// not rejected.
				if (!(row["Reject"] != DBNull.Value && Convert.ToBoolean(row["Reject"])))
				{
					// Get data from row
					DateTime dtStart = DateTime.MinValue;
					int iLeadTime = 0;
					int iStatus = 0;
					string sName = "";
			        string description = "";
			        string sSchedule = "";
			        string sSequenceNumber = "";
			        DateTime dtPlanShipDate = DateTime.MinValue;
			        DateTime dtCompleted = DateTime.MinValue;
			        int masterScheduleID = 0;

					if (row["StartDate"] != DBNull.Value)
					{
						dtStart = System.Convert.ToDateTime(row["StartDate"]);
					}
					if (row["LeadTime"] != DBNull.Value)
					{
						iLeadTime = System.Convert.ToInt32(row["LeadTime"]);
					}
					if (row["Status"] != DBNull.Value)
					{
						iStatus = System.Convert.ToInt32(row["Status"]);
					}
					if (row["Name"] != DBNull.Value)
					{
						sName = row["Name"].ToString();
					}
                    if (row["Description"] != DBNull.Value)
					{
                        description = row["Description"].ToString();
					}
					if (row["ScheduleName"] != DBNull.Value)
					{
						sSchedule = row["ScheduleName"].ToString();
					}
                    if (row["SequenceNumber"] != DBNull.Value)
                    {
                        sSequenceNumber = row["SequenceNumber"].ToString();
                    }
                    if (row["PlanShipDate"] != DBNull.Value)
                    {
                        dtPlanShipDate = System.Convert.ToDateTime(row["PlanShipDate"]);
                    }
                    if (row["DateCompleted"] != DBNull.Value)
                    {
                        dtCompleted = System.Convert.ToDateTime(row["DateCompleted"]);
                    }
                    if (row["SalesOrderNumber"] != DBNull.Value)
                    {
                        salesOrderNum = System.Convert.ToString(row["SalesOrderNumber"]);
                    }
                    if (row["WorkOrderNumber"] != DBNull.Value)
                    {
                        workOrderNum = System.Convert.ToString(row["WorkOrderNumber"]);
                    }
                    if (row["MasterScheduleID"] != DBNull.Value)
                    {
                        masterScheduleID = System.Convert.ToInt32(row["MasterScheduleID"]);
                    }
                    loWorkOrders.Add(new WorkOrderAssemblyRow(dtStart, iLeadTime, iStatus, sName, description, sSchedule, sSequenceNumber, dtPlanShipDate,
                        dtCompleted, salesOrderNum, workOrderNum, masterScheduleID));
					// Get the max and min dates
					if (dtStart != DateTime.MinValue && dtStart < dtMaxDate)
					{
						dtMaxDate = dtStart;
					}
                    if (dtCompleted != DateTime.MinValue && dtCompleted < dtMaxDate)
                    {
                        dtMaxDate = dtCompleted;
                    }
                    if (dtPlanShipDate != DateTime.MinValue && dtPlanShipDate < dtMaxDate)
                    {
                        dtMaxDate = dtPlanShipDate;
                    }
                    // A plan ship or completion date only extends the range when it falls at least
                    // one whole day after the start; the start plus LeadTime days is always
                    // considered. Example: start 1 Mar, lead time 5, ship 3 Mar gives an end of 6
                    // Mar.
                    if ((dtPlanShipDate != DateTime.MinValue) && (dtPlanShipDate > dtMinDate))
                    {
                        TimeSpan tsPlan = dtPlanShipDate.Subtract(dtStart);
                        if (tsPlan.Days > 0)
                            dtMinDate = dtPlanShipDate;
                    }
					if ((dtCompleted != DateTime.MinValue) && (dtCompleted > dtMinDate))
					{
						TimeSpan tsComplete = dtCompleted.Subtract(dtStart);
						if (tsComplete.Days > 0)
							dtMinDate = dtCompleted;
					}
					if ((dtStart != DateTime.MinValue) && (dtStart.AddDays(iLeadTime) > dtMinDate))
					{
						dtMinDate = dtStart.AddDays(iLeadTime);
					}
                }
			}
			// Need to find out how many days wide the datagridview needs to be
			TimeSpan tsTimeSpan = new TimeSpan(dtMinDate.Ticks - dtMaxDate.Ticks);
			int iDays = 0;
			// Partial days round up: a span of 2 days 16 hours gives 3, and with the loop bound of
			// iDays + 1 that is 4 day columns. With no usable dates the span is negative and no
			// day columns are added.
			if (tsTimeSpan.TotalDays == tsTimeSpan.Days)
			{
				iDays = tsTimeSpan.Days;
			}
			else
			{
				iDays = tsTimeSpan.Days + 1;
			}
			//Init datagridview
			dgvMain.Columns.Clear();
			// Fixed columns come first; the optional Description and order number columns shift
			// the later ones, which is why cells are addressed by name and day columns by the
			// offset iFixedCount.
			dgvMain.Columns.Add("dgcolName", "Name");
		    if (showAssemblyDescription) {
                dgvMain.Columns.Add("dgcolDesc", "Description");
                dgvMain.Columns["dgcolDesc"].Width = 80;
                dgvMain.Columns["dgcolDesc"].Resizable = DataGridViewTriState.True;
		    }
			dgvMain.Columns.Add("dgcolSchedule", "Schedule");
		    if (bChangeStartForm){
                dgvMain.Columns.Add("dgcolWorkOrderNum", "Work Order #");
                dgvMain.Columns.Add("dgcolSalesOrderNum", "Sales Order #");
			    dgvMain.Columns["dgcolWorkOrderNum"].Width = 80;
			    dgvMain.Columns["dgcolSalesOrderNum"].Width = 80;
                dgvMain.Columns["dgcolWorkOrderNum"].Resizable = DataGridViewTriState.True;
                dgvMain.Columns["dgcolSalesOrderNum"].Resizable = DataGridViewTriState.True;
            }

            dgvMain.Columns.Add("dgcolStartDate", "Start Date");
			dgvMain.Columns.Add("dgcolLeadTime", "Lead Time");
			dgvMain.Columns.Add("dgcolStatus", "Status");
			dgvMain.Columns["dgcolName"].Width = 80;
			dgvMain.Columns["dgcolSchedule"].Width = 80;
			dgvMain.Columns["dgcolStatus"].Width = 80;
			dgvMain.Columns["dgcolStartDate"].Width = 80;
			dgvMain.Columns["dgcolLeadTime"].Width = 80;
			dgvMain.Columns["dgcolName"].Resizable = DataGridViewTriState.True;
			dgvMain.Columns["dgcolSchedule"].Resizable = DataGridViewTriState.True;
			dgvMain.Columns["dgcolStatus"].Resizable = DataGridViewTriState.True;
			dgvMain.Columns["dgcolStartDate"].Resizable = DataGridViewTriState.True;
			dgvMain.Columns["dgcolLeadTime"].Resizable = DataGridViewTriState.True;

			// iFixedCount is the index of the first day column; marking the last fixed column
			// Frozen also freezes every column to its left, so the text stays visible while
			// scrolling through the days.
			int iFixedCount = dgvMain.Columns.Count;
			dgvMain.Columns[iFixedCount - 1].Frozen = true;
			// Header autosizing is off while columns are added and is turned back on after the
			// last row is filled.
			dgvMain.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            foreach (DataGridViewColumn dgvc in dgvMain.Columns)
			{
				dgvc.FillWeight = 1.0F;
			}
			List<DataGridViewImageColumn> lsDISplaceHolder = new List<DataGridViewImageColumn>();
			// Caps the calendar at 3650 days, or 3651 columns counting the final day.
			if (iDays > 3650)
				iDays = 3650;
			for (int i = 0; i < iDays + 1; i++)
			{
				// Column dates start at the earliest date including its time of day; the Tag keeps
				// that value and later code compares only its Date part.
				DateTime dtDay = dtMaxDate.AddDays(i);
				DataGridViewImageColumn dgicCol = new DataGridViewImageColumn();
				dgicCol.HeaderText = dtDay.ToString("MM/dd");
				dgicCol.Width = 50;
				dgicCol.FillWeight = 1.0F;
				dgicCol.DefaultCellStyle.NullValue = null;
				dgicCol.Tag = dtDay;
                // ID 0 skips the per-schedule dictionary, so the column default reflects only the
                // global list, or weekends when no exclusion data exists.
                if (!IsExcluded(dtDay, 0))
                {
                    dgicCol.DefaultCellStyle.BackColor = SystemColors.ButtonFace;
                }
                else
                {
                    dgicCol.DefaultCellStyle.BackColor = Color.Gray;
                }
				lsDISplaceHolder.Add(dgicCol);
			}
			// All day columns are added in one call after the fixed ones, so day i sits at column
			// iFixedCount + i.
			DataGridViewColumn[] lvDgvc = lsDISplaceHolder.ToArray();
			dgvMain.Columns.AddRange(lvDgvc);
			// Populate datagridview
			foreach (WorkOrderAssemblyRow woaRow in loWorkOrders)
			{
				int iRowIndex = dgvMain.Rows.Add();
				Color colorCell = Color.Blue;
				DataGridViewRow oRow = dgvMain.Rows[iRowIndex];
				// The sequence number is shown in brackets after the name, for example "Frame
				// [3]".
				oRow.Cells["dgcolName"].Value = woaRow.Name + " [" + woaRow.SequenceNumber + "]";
				oRow.Cells["dgcolSchedule"].Value = woaRow.Schedule;
				// A missing start date shows as an empty cell.
				oRow.Cells["dgcolStartDate"].Value = woaRow.StartDate == DateTime.MinValue ? "" : woaRow.StartDate.ToShortDateString();
				oRow.Cells["dgcolLeadTime"].Value = woaRow.LeadTime;
				oRow.Cells["dgcolStatus"].Value = woaRow.Status.ToString();
                if (showAssemblyDescription) {
                    oRow.Cells["dgcolDesc"].Value = woaRow.Description;
                }
                if (bChangeStartForm) {
                    oRow.Cells["dgcolWorkOrderNum"].Value = woaRow.WorkOrderNum;
                    oRow.Cells["dgcolSalesOrderNum"].Value = woaRow.SalesOrderNum;
                }

                // bCompleteDate is set when the ship icon is placed and bShippedDate when the
                // completion icon is placed; the loop stops once both are set. Only tagged
                // columns, the day columns, are checked. When both dates fall on the same day only
                // the ship icon appears because of the else-if, and a date outside the calendar
                // range gets no icon.
                bool bShippedDate = false;
				bool bCompleteDate = false;
				for (int i = 0; i < dgvMain.Columns.Count; i++)
				{
					object tag = dgvMain.Columns[i].Tag;
					if (tag != null)
					{
						DateTime dtDay = ((DateTime)tag).Date;
						if ((!bCompleteDate) && (dtDay == woaRow.PlanShipDate.Date) && (woaRow.PlanShipDate != DateTime.MinValue))
						{
							// A new 16x16 Bitmap is created for each icon cell.
							oRow.Cells[i].Value = new Bitmap(Properties.Resources.XPViewShipping, new Size(16, 16));
							bCompleteDate = true;
						}
                        else if ((!bShippedDate) && (dtDay == woaRow.CompleteDate.Date) && (woaRow.CompleteDate != DateTime.MinValue))
                        {
                            oRow.Cells[i].Value = new Bitmap(Properties.Resources.XPPurchasing, new Size(16, 16));
                            bShippedDate = true;
                        }
						if (bShippedDate && bCompleteDate)
						{
							break;
						}
					}
				}
                // Scheduled assemblies whose start is before today show as past due; any status
                // not listed falls back to the scheduled color.
                switch (woaRow.Status)
                {
                    case AssemblyStatus.Scheduled:
                        if (woaRow.StartDate < DateTime.Today)
                        {
                            colorCell = m_oColorPastDue;
                        }
                        else
                        {
                            colorCell = m_oColorScheduled;
                        }
                        break;
                    case AssemblyStatus.InProduction:
                        colorCell = m_oColorWIP;
                        break;
                    case AssemblyStatus.Complete:
                        colorCell = m_oColorComplete;
                        break;
                    default:
                        colorCell = m_oColorScheduled;
                        break;
                }

                // Rows without a start date get their text and icons but no bar.
                if (woaRow.StartDate != DateTime.MinValue)
                {
                    //Color Everything
                    int emergencyLeadTime = 0;
                    for (int i = 0; i < iDays + 1; i++)
                    {
                        DateTime dtDay = dtMaxDate.Date.AddDays(i);
                        // x maps day i to its grid column after the fixed ones.
                        int x = i + iFixedCount;
                        if (!IsExcluded(dtDay, woaRow.MasterScheduleID))
                        {
                            if (dtDay < woaRow.StartDate.Date)
                            {
                                // Working days before the start keep the plain background.
                                oRow.Cells[x].Style.BackColor = SystemColors.ButtonFace;
                            }
                            else
                            {
                                if (dtDay.Date >= woaRow.StartDate.Date)
                                {
                                    emergencyLeadTime++;
                                }
                                // The bar stops after LeadTime counted days, or earlier at the
                                // completion date: a day whose MM/dd header matches the completion
                                // date, or any day from the completion date on, stays uncolored.
                                if (dgvMain.Rows.Count > iRowIndex && oRow.Cells.Count > x && emergencyLeadTime <= woaRow.LeadTime &&
                                    (woaRow.CompleteDate == DateTime.MinValue ||
                                    (dgvMain.Columns[x].HeaderText != woaRow.CompleteDate.ToString("MM/dd")
                                    && dtDay < woaRow.CompleteDate)))
                                {
                                    //Color the color the assembly should be colored
                                    oRow.Cells[x].Style.BackColor = colorCell;
                                    // Bar cells turn orange when selected.
                                    oRow.Cells[x].Style.SelectionBackColor = Color.Orange;
                                }
                            }
                        }
                        else
                        {
                            if (dgvMain.Rows.Count > iRowIndex && oRow.Cells.Count > x)
                            {
                                // Non-working days are gray in every row, whether before, inside
                                // or after the bar.
                                oRow.Cells[x].Style.BackColor = Color.Gray;
                            }
                            else if (dtDay < woaRow.StartDate.Date)
                            {
                                oRow.Cells[x].Style.BackColor = SystemColors.ButtonFace;
                            }
                        }
                    }
                }
            }
			dgvMain.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
		}

        /// <summary>
        /// Any non-null exclusion source replaces the weekend rule entirely, so weekends count as
        /// working days unless listed. The global list is matched on calendar date; the dictionary
        /// is only consulted for positive schedule IDs whose date key exists, and the date is
        /// excluded if that ID is in its list.
        /// </summary>
        private bool IsExcluded(DateTime Date, int masterScheduleID)
        {
            if (this.m_oExclusionDates != null || this.m_dcExclusionDatesToMasterSchedules != null)
            {
                bool bIsExcluded = false;

                if (this.m_oExclusionDates != null)
                {
                    // Find returns DateTime.MinValue when nothing matches, which is read as not
                    // excluded.
                    bIsExcluded = m_oExclusionDates.Find(match => Date.Date == match.Date) != DateTime.MinValue;
                }

                if (!bIsExcluded && this.m_dcExclusionDatesToMasterSchedules != null && masterScheduleID > 0 &&
                    this.m_dcExclusionDatesToMasterSchedules.ContainsKey(Date.Date))
                {
                    bIsExcluded = m_dcExclusionDatesToMasterSchedules[Date.Date].Contains(masterScheduleID);
                }

                return bIsExcluded;
            }
            return Date.DayOfWeek == DayOfWeek.Saturday || Date.DayOfWeek == DayOfWeek.Sunday;
        }

		[SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "0", Justification = "Not required for now.")]
		protected override void Dispose(bool disposing)
		{
		    // Disposes designer components only on explicit disposal; the base class then releases
		    // the control itself.
		    if( disposing )
		    {
		        if (components != null) 
		        {
		            components.Dispose();
		        }
		    }
		    base.Dispose(disposing);
		}

		/// <summary>
		/// Designer-generated layout. The label back colors set here are replaced in the
		/// constructor, and the two picture boxes show the same purchasing and shipping images that
		/// Initialize draws as completion and ship icons.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CtlWorkOrderAssembliesChart));
            this.dgvMain = new System.Windows.Forms.DataGridView();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.lblInProduction = new System.Windows.Forms.Label();
            this.lblCompleteColor = new System.Windows.Forms.Label();
            this.lblNotStarted = new System.Windows.Forms.Label();
            this.lblPastDue = new System.Windows.Forms.Label();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.pictureBox2 = new System.Windows.Forms.PictureBox();
            this.label6 = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.dgvMain)).BeginInit();
            this.tableLayoutPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox2)).BeginInit();
            this.SuspendLayout();
            // 
            // dgvMain
            // 
            this.dgvMain.AllowUserToAddRows = false;
            this.dgvMain.AllowUserToDeleteRows = false;
            this.dgvMain.AllowUserToResizeColumns = false;
            this.dgvMain.AllowUserToResizeRows = false;
            resources.ApplyResources(this.dgvMain, "dgvMain");
            this.dgvMain.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgvMain.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvMain.Name = "dgvMain";
            this.dgvMain.ReadOnly = true;
            this.dgvMain.RowHeadersVisible = false;
            this.dgvMain.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.lblInProduction, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.lblCompleteColor, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.lblNotStarted, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.lblPastDue, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.pictureBox1, 4, 0);
            this.tableLayoutPanel1.Controls.Add(this.pictureBox2, 6, 0);
            this.tableLayoutPanel1.Controls.Add(this.label6, 5, 0);
            this.tableLayoutPanel1.Controls.Add(this.label7, 7, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // lblInProduction
            // 
            this.lblInProduction.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(128)))), ((int)(((byte)(128)))), ((int)(((byte)(255)))));
            resources.ApplyResources(this.lblInProduction, "lblInProduction");
            this.lblInProduction.Name = "lblInProduction";
            // 
            // lblCompleteColor
            // 
            this.lblCompleteColor.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(128)))), ((int)(((byte)(128)))), ((int)(((byte)(255)))));
            resources.ApplyResources(this.lblCompleteColor, "lblCompleteColor");
            this.lblCompleteColor.Name = "lblCompleteColor";
            // 
            // lblNotStarted
            // 
            this.lblNotStarted.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(128)))), ((int)(((byte)(128)))), ((int)(((byte)(255)))));
            resources.ApplyResources(this.lblNotStarted, "lblNotStarted");
            this.lblNotStarted.Name = "lblNotStarted";
            // 
            // lblPastDue
            // 
            this.lblPastDue.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(128)))), ((int)(((byte)(128)))), ((int)(((byte)(255)))));
            resources.ApplyResources(this.lblPastDue, "lblPastDue");
            this.lblPastDue.Name = "lblPastDue";
            // 
            // pictureBox1
            // 
            this.pictureBox1.BackgroundImage = global::ZALDETIA.TrackingShared.Properties.Resources.XPPurchasing;
            resources.ApplyResources(this.pictureBox1, "pictureBox1");
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.TabStop = false;
            // 
            // pictureBox2
            // 
            this.pictureBox2.BackgroundImage = global::ZALDETIA.TrackingShared.Properties.Resources.XPViewShipping;
            resources.ApplyResources(this.pictureBox2, "pictureBox2");
            this.pictureBox2.Name = "pictureBox2";
            this.pictureBox2.TabStop = false;
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // label7
            // 
            resources.ApplyResources(this.label7, "label7");
            this.label7.Name = "label7";
            // 
            // CtlWorkOrderAssembliesChart
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Controls.Add(this.dgvMain);
            this.Name = "CtlWorkOrderAssembliesChart";
            ((System.ComponentModel.ISupportInitialize)(this.dgvMain)).EndInit();
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox2)).EndInit();
            this.ResumeLayout(false);

		}
	}
}
