/*
 * A user control that shows master schedules for the selected items on a month calendar of shifts,
 * working back from a completion date by each schedule's lead time in work days. Initialize stores
 * the data access objects and selected items, then LoadData builds m_alMasterScheduleDataList and
 * LoadShiftsIntoCalender draws each day's shifts, marking those where a schedule starts. Clicking
 * a date or shift fills the list of schedules for it; dropping a schedule on another shift moves
 * it and recomputes its work center capacity. Every change of selection is reported through
 * ScheduleSelected, with either a chosen schedule or a capacity-only placeholder.
 */
namespace ZALDETIA.SchedulerNET.Modeling
{
	using System;
	using System.Drawing;
	using System.Collections;
	using System.ComponentModel;
	using System.Windows.Forms;
	using ZALDETIA.CommonLibrary.Scheduling;
	using ZALDETIA.View;

	using ZALDETIA.SchedulerNET;

	public class ModelCalenderControl : System.Windows.Forms.UserControl
	{
		/// <summary>
		/// Handlers get either a real schedule from the list or a placeholder; an empty
		/// MasterScheduleData is sent when the view is reset.
		/// </summary>
		public delegate void OnScheduleSelected( MasterScheduleData data );
		private OnScheduleSelected OnScheduleSelectedDelegate;
		/// <summary>
		/// Synchronized accessors lock on the control instance, so adding and removing handlers
		/// from several threads does not lose subscriptions.
		/// </summary>
		public event OnScheduleSelected ScheduleSelected
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add
			{
				OnScheduleSelectedDelegate += value;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove
			{
				OnScheduleSelectedDelegate -= value;
			}
		}

		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Splitter splitter1;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.Panel panel3;
		private System.Windows.Forms.Panel panel4;
		private System.Windows.Forms.Panel panel5;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.ComboBox comboType;
		private System.Windows.Forms.Panel panel6;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Panel panel7;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.DateTimePicker dtCompletionDate;
		/// <summary>
		/// Set while ScheduleSelected is being raised from the list, so a handler that changes the
		/// selection cannot raise it again recursively.
		/// </summary>
		private bool bLoading = false;
		/// <summary>
		/// The schedules currently computed; rebuilt from scratch by LoadData, so a shift change
		/// made by dragging is lost when the completion date changes.
		/// </summary>
		private MasterScheduleDataList	m_alMasterScheduleDataList = null;
		private System.Windows.Forms.ListView listDates;
		private System.Windows.Forms.ColumnHeader columnHeader1;
		private System.Windows.Forms.ColumnHeader columnHeader2;
		private System.Windows.Forms.ColumnHeader columnHeader3;
		
		ZALDETIA.SchedulerNET.BaseDataAccess m_oDA;
		ModelDataAccess		m_oModelDataAccess;
		/// <summary>
		/// Expected to hold only IViewTag objects; LoadData and LoadScheduleData cast every entry
		/// and read its SequenceID.
		/// </summary>
		ArrayList m_alSelectedItems;
		private ZALDETIA.WinControls.MyMonthCalendar myMonthCalendar1;
		private System.Windows.Forms.ImageList imageList1;
		private System.Windows.Forms.Button ButBack;
		private System.Windows.Forms.Button butForward;
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;

		public ModelCalenderControl()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}

		/// <summary>
		/// Must run before the control is used, since every loading method reads the fields set
		/// here.
		/// </summary>
		public void Initialize( 
			ZALDETIA.SchedulerNET.BaseDataAccess oDA, 
			ModelDataAccess		oModelDataAccess,
			System.DateTime		CompletionDate,
			ArrayList			SelectedItems )
		{
			this.myMonthCalendar1.DateShiftClicked +=new ZALDETIA.WinControls.Component.ShiftMouseEventHandler(myMonthCalendar1_DateShiftClicked);
			this.myMonthCalendar1.DateClicked+=new EventHandler(myMonthCalendar1_DateClicked);
			this.myMonthCalendar1.CellDragDrop +=new DragEventHandler(ChangeShift);
			this.listDates.MouseDown +=new MouseEventHandler(ModelCalenderControl_MouseDown);
			this.listDates.DragDrop +=new DragEventHandler(listDates_DragDrop);
			this.listDates.Leave +=new EventHandler(listDates_Leave);
			this.listDates.DragEnter +=new DragEventHandler(listDates_DragEnter);
			this.listDates.ItemDrag +=new ItemDragEventHandler(listDates_ItemDrag);

			// The fields are assigned before the picker's value is set, because a changed value
			// raises ValueChanged, whose handler already calls LoadData.
			m_oDA = oDA;
			m_oModelDataAccess = oModelDataAccess;
			m_alSelectedItems = SelectedItems;
			myMonthCalendar1.CurrentMonth = CompletionDate;
			dtCompletionDate.Value = CompletionDate;
			LoadData();
			LoadShiftsIntoCalender();
		}

		private void listDates_DragDrop( object sender, System.Windows.Forms.DragEventArgs e )
		{
			if( e.Data.GetDataPresent(typeof( ZALDETIA.WinControls.Component.MasterDropData )) )
			{
				ZALDETIA.WinControls.Component.MasterDropData oDropData = (ZALDETIA.WinControls.Component.MasterDropData)e.Data.GetData(typeof( ZALDETIA.WinControls.Component.MasterDropData ));
			}
		}

		private void ModelCalenderControl_MouseDown( object sender, System.Windows.Forms.MouseEventArgs e )
		{
			object x = sender;
			ListView xx = listDates;
		}

		private void listDates_Leave( object sender, System.EventArgs e )
		{
		}

		private void listDates_DragEnter( object sender, System.Windows.Forms.DragEventArgs e )
		{
			// Only MasterDropData payloads get the Move effect; anything else keeps the default
			// effect and is refused.
			if( e.Data.GetDataPresent(typeof( ZALDETIA.WinControls.Component.MasterDropData )) )
			{
				e.Effect = DragDropEffects.Move;
			}
		}

		private void listDates_ItemDrag( object sender, System.Windows.Forms.ItemDragEventArgs e )
		{
			// Drags the schedule ID string of the single selected row.
			if( listDates.SelectedItems.Count == 1 )
			{
				ListViewItem Item = listDates.SelectedItems[0];
				MasterScheduleData oData = (MasterScheduleData)Item.Tag;
				listDates.DoDragDrop(oData.ScheduleID, System.Windows.Forms.DragDropEffects.Move);
			}
		}

		/// <summary>
		/// Returns the Tag of each row now shown, so only schedules for the clicked date and shift
		/// are included, not the whole list.
		/// </summary>
		public MasterScheduleDataList GetScheduleData()
		{
			MasterScheduleDataList alData = new MasterScheduleDataList();
			foreach( ListViewItem item in listDates.Items )
			{
				alData.Add(item.Tag);
			}
			return alData;		
		}

		private void LoadShiftsIntoCalender()
		{

			// Each call rebuilds every visible day from the data access layer, so it is repeated
			// after any change of month or schedule.
			foreach( ZALDETIA.WinControls.Component.Cell cell in myMonthCalendar1.Days )
			{
				cell.Shifts.Clear();
				ShiftInstanceDataList alShifts = GetShifts(cell.CellDate);				
				
				int c = 0;
				foreach( ShiftInstanceData si in alShifts )
				{
					ZALDETIA.WinControls.Component.Shift shift = new ZALDETIA.WinControls.Component.Shift();
					shift.ShiftID = Convert.ToString(si.ShiftID);
					shift.ShiftInstanceID = Convert.ToString(si.ShiftInstanceID);
					shift.Name = si.Name;
					shift.ShiftIcon=null;

					foreach( MasterScheduleData d in m_alMasterScheduleDataList )
					{
						// Dates are compared as short date strings, so the time of day on either
						// side is ignored.
						if( d.StartDate.ToShortDateString() == cell.CellDate.ToShortDateString() && d.ShiftInstanceData.ShiftInstanceID == si.ShiftInstanceID )
						{
							Bitmap bmp = new Bitmap( imageList1.Images[0] );
							shift.ShiftIcon = Icon.FromHandle(bmp.GetHicon());
							break;
						}
					}

					// Colors follow the shift's position within the day: the first is light blue,
					// the second light green, and so on; the seventh and later are all azure.
					switch (c)
					{
						case 0:
							shift.ShiftColor = Color.LightBlue;
							break;
						case 1:
							shift.ShiftColor = Color.LightGreen;
							break;
						case 2:
							shift.ShiftColor = Color.Green;
							break;
						case 3:
							shift.ShiftColor = Color.Yellow;
							break;
						case 4:
							shift.ShiftColor = Color.Blue;
							break;
						case 5:
							shift.ShiftColor = Color.Aqua;
							break;
						default:
							shift.ShiftColor = Color.Azure;
							break;
					}

					cell.Shifts.Add(shift);
					c++;		
				}
			}
			myMonthCalendar1.Refresh();
		}

		private void LoadData()
		{
			ArrayList alWorkOrderIDs = new ArrayList();
			// Work order IDs come from the SequenceID of each selected item and are passed to
			// every query for these assemblies.
			for( int i=0; i<m_alSelectedItems.Count; i++ )
			{
				ZALDETIA.View.IViewTag oTag = (ZALDETIA.View.IViewTag)m_alSelectedItems[i];
				alWorkOrderIDs.Add(oTag.SequenceID);
			}
			MasterScheduleList alList = m_oModelDataAccess.GetMasterScheduleForAssemblies(alWorkOrderIDs);
			m_alMasterScheduleDataList = new MasterScheduleDataList();
			foreach( ZALDETIA.SchedulerNET.MasterSchedule xLeadTime in alList)
			{
				// Each schedule starts lead-time work days before the completion date and is
				// placed on the first shift of that day.
				DateTime Start = CalculatedateStartDate(xLeadTime.LeadTime);
				MasterScheduleData oData = new MasterScheduleData();
				oData.Name = xLeadTime.Name;
				oData.ScheduleID = Convert.ToString(xLeadTime.ScheduleID);
				oData.LeadTime = xLeadTime.LeadTime;
				oData.StartDate = Start;
				ShiftInstanceData si = GetFirstShift(Start);
				LoadScheduleData(oData, si);
				m_alMasterScheduleDataList.Add(oData);
			}
		}

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(ModelCalenderControl));
			this.panel1 = new System.Windows.Forms.Panel();
			this.panel7 = new System.Windows.Forms.Panel();
			this.listDates = new System.Windows.Forms.ListView();
			this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
			this.panel6 = new System.Windows.Forms.Panel();
			this.label3 = new System.Windows.Forms.Label();
			this.splitter1 = new System.Windows.Forms.Splitter();
			this.panel2 = new System.Windows.Forms.Panel();
			this.panel3 = new System.Windows.Forms.Panel();
			this.myMonthCalendar1 = new ZALDETIA.WinControls.MyMonthCalendar();
			this.panel4 = new System.Windows.Forms.Panel();
			this.butForward = new System.Windows.Forms.Button();
			this.ButBack = new System.Windows.Forms.Button();
			this.panel5 = new System.Windows.Forms.Panel();
			this.dtCompletionDate = new System.Windows.Forms.DateTimePicker();
			this.label4 = new System.Windows.Forms.Label();
			this.label1 = new System.Windows.Forms.Label();
			this.comboType = new System.Windows.Forms.ComboBox();
			this.imageList1 = new System.Windows.Forms.ImageList(this.components);
			this.panel1.SuspendLayout();
			this.panel7.SuspendLayout();
			this.panel6.SuspendLayout();
			this.panel2.SuspendLayout();
			this.panel3.SuspendLayout();
			this.panel4.SuspendLayout();
			this.panel5.SuspendLayout();
			this.SuspendLayout();
			// 
			// panel1
			// 
			this.panel1.Controls.AddRange(new System.Windows.Forms.Control[] {
																				 this.panel7,
																				 this.panel6});
			this.panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.panel1.Location = new System.Drawing.Point(0, 408);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(488, 144);
			this.panel1.TabIndex = 0;
			// 
			// panel7
			// 
			this.panel7.Controls.AddRange(new System.Windows.Forms.Control[] {
																				 this.listDates});
			this.panel7.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panel7.Location = new System.Drawing.Point(0, 24);
			this.panel7.Name = "panel7";
			this.panel7.Size = new System.Drawing.Size(488, 120);
			this.panel7.TabIndex = 1;
			// 
			// listDates
			// 
			this.listDates.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																						this.columnHeader1,
																						this.columnHeader2,
																						this.columnHeader3});
			this.listDates.Dock = System.Windows.Forms.DockStyle.Fill;
			this.listDates.FullRowSelect = true;
			this.listDates.HideSelection = false;
			this.listDates.MultiSelect = false;
			this.listDates.Name = "listDates";
			this.listDates.Size = new System.Drawing.Size(488, 120);
			this.listDates.TabIndex = 1;
			this.listDates.View = System.Windows.Forms.View.Details;
			this.listDates.SelectedIndexChanged += new System.EventHandler(this.listDates_SelectedIndexChanged);
			// 
			// columnHeader1
			// 
			this.columnHeader1.Text = "Date";
			this.columnHeader1.Width = 107;
			// 
			// columnHeader2
			// 
			this.columnHeader2.Text = "Schedule";
			this.columnHeader2.Width = 186;
			// 
			// columnHeader3
			// 
			this.columnHeader3.Text = "Shift";
			this.columnHeader3.Width = 120;
			// 
			// panel6
			// 
			this.panel6.Controls.AddRange(new System.Windows.Forms.Control[] {
																				 this.label3});
			this.panel6.Dock = System.Windows.Forms.DockStyle.Top;
			this.panel6.Name = "panel6";
			this.panel6.Size = new System.Drawing.Size(488, 24);
			this.panel6.TabIndex = 0;
			// 
			// label3
			// 
			this.label3.Dock = System.Windows.Forms.DockStyle.Fill;
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(488, 24);
			this.label3.TabIndex = 0;
			this.label3.Text = "Schedules";
			this.label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// splitter1
			// 
			this.splitter1.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.splitter1.Location = new System.Drawing.Point(0, 400);
			this.splitter1.Name = "splitter1";
			this.splitter1.Size = new System.Drawing.Size(488, 8);
			this.splitter1.TabIndex = 1;
			this.splitter1.TabStop = false;
			// 
			// panel2
			// 
			this.panel2.Controls.AddRange(new System.Windows.Forms.Control[] {
																				 this.panel3,
																				 this.panel4,
																				 this.panel5});
			this.panel2.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panel2.Name = "panel2";
			this.panel2.Size = new System.Drawing.Size(488, 400);
			this.panel2.TabIndex = 2;
			// 
			// panel3
			// 
			this.panel3.Controls.AddRange(new System.Windows.Forms.Control[] {
																				 this.myMonthCalendar1});
			this.panel3.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panel3.Location = new System.Drawing.Point(0, 64);
			this.panel3.Name = "panel3";
			this.panel3.Size = new System.Drawing.Size(488, 296);
			this.panel3.TabIndex = 5;
			// 
			// myMonthCalendar1
			// 
			this.myMonthCalendar1.AllowDrop = true;
			this.myMonthCalendar1.CurrentMonth = new System.DateTime(2004, 3, 4, 0, 0, 0, 0);
			this.myMonthCalendar1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.myMonthCalendar1.GridColor = System.Drawing.Color.White;
			this.myMonthCalendar1.Name = "myMonthCalendar1";
			this.myMonthCalendar1.Size = new System.Drawing.Size(488, 296);
			this.myMonthCalendar1.TabIndex = 0;
			// 
			// panel4
			// 
			this.panel4.Controls.AddRange(new System.Windows.Forms.Control[] {
																				 this.butForward,
																				 this.ButBack});
			this.panel4.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.panel4.Location = new System.Drawing.Point(0, 360);
			this.panel4.Name = "panel4";
			this.panel4.Size = new System.Drawing.Size(488, 40);
			this.panel4.TabIndex = 3;
			// 
			// butForward
			// 
			this.butForward.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
			this.butForward.Image = ((System.Drawing.Bitmap)(resources.GetObject("butForward.Image")));
			this.butForward.Location = new System.Drawing.Point(448, 8);
			this.butForward.Name = "butForward";
			this.butForward.Size = new System.Drawing.Size(32, 24);
			this.butForward.TabIndex = 1;
			this.butForward.Click += new System.EventHandler(this.butForward_Click);
			// 
			// ButBack
			// 
			this.ButBack.Image = ((System.Drawing.Bitmap)(resources.GetObject("ButBack.Image")));
			this.ButBack.Location = new System.Drawing.Point(8, 8);
			this.ButBack.Name = "ButBack";
			this.ButBack.Size = new System.Drawing.Size(32, 24);
			this.ButBack.TabIndex = 0;
			this.ButBack.Click += new System.EventHandler(this.ButBack_Click);
			// 
			// panel5
			// 
			this.panel5.Controls.AddRange(new System.Windows.Forms.Control[] {
																				 this.dtCompletionDate,
																				 this.label4,
																				 this.label1,
																				 this.comboType});
			this.panel5.Dock = System.Windows.Forms.DockStyle.Top;
			this.panel5.Name = "panel5";
			this.panel5.Size = new System.Drawing.Size(488, 64);
			this.panel5.TabIndex = 4;
			// 
			// dtCompletionDate
			// 
			this.dtCompletionDate.Location = new System.Drawing.Point(112, 32);
			this.dtCompletionDate.Name = "dtCompletionDate";
			this.dtCompletionDate.Size = new System.Drawing.Size(240, 20);
			this.dtCompletionDate.TabIndex = 3;
			this.dtCompletionDate.ValueChanged += new System.EventHandler(this.dtCompletionDate_ValueChanged);
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(8, 32);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(96, 16);
			this.label4.TabIndex = 2;
			this.label4.Text = "Completion Date:";
			this.label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(8, 8);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(88, 16);
			this.label1.TabIndex = 1;
			this.label1.Text = "Type:";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// comboType
			// 
			this.comboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboType.Enabled = false;
			this.comboType.Location = new System.Drawing.Point(112, 8);
			this.comboType.Name = "comboType";
			this.comboType.Size = new System.Drawing.Size(240, 21);
			this.comboType.TabIndex = 0;
			// 
			// imageList1
			// 
			this.imageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
			this.imageList1.ImageSize = new System.Drawing.Size(16, 16);
			this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
			this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
			// 
			// ModelCalenderControl
			// 
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.panel2,
																		  this.splitter1,
																		  this.panel1});
			this.Name = "ModelCalenderControl";
			this.Size = new System.Drawing.Size(488, 552);
			this.panel1.ResumeLayout(false);
			this.panel7.ResumeLayout(false);
			this.panel6.ResumeLayout(false);
			this.panel2.ResumeLayout(false);
			this.panel3.ResumeLayout(false);
			this.panel4.ResumeLayout(false);
			this.panel5.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// Walks one calendar day at a time and counts only days ValidWorkDay accepts, stopping
		/// when the lead time is used up. With a Monday completion date, lead time 1 and a Saturday
		/// and Sunday that are not work days, the walk passes Sunday and Saturday and ends on
		/// Friday. A negative lead time walks forward the same way. A zero lead time moves back
		/// only until a work day is reached. The loop ends only after enough work days are found.
		/// </summary>
		private DateTime CalculatedateStartDate( int LeadTime )
		{
			DateTime ret = dtCompletionDate.Value;
			int tempLeadTime = LeadTime;
			if( tempLeadTime == 0)
			{
				while (!ValidWorkDay( ret ))
				{
					ret = ret.AddDays(-1);
				}
			}
			while (tempLeadTime!=0)
			{
				if( LeadTime < 0 )
				{
					ret = ret.AddDays(1);
					if( ValidWorkDay( ret ) && tempLeadTime != 0 )
						tempLeadTime++;
				}
				else
				{
					ret = ret.AddDays(-1);
					if( ValidWorkDay( ret ) && tempLeadTime != 0 )
						tempLeadTime--;
				}
			}
			return ret;
		}

		private bool ValidWorkDay( DateTime date )
		{
			bool ret = false;
			if( m_oModelDataAccess.ValidWorkDay(date) )
				ret = true;
			return ret;
		}

		private void listDates_SelectedIndexChanged(object sender, System.EventArgs e)
		{			
			// Fires only for a single selected row and only when someone is subscribed.
			if( !bLoading && OnScheduleSelectedDelegate != null && listDates.SelectedItems.Count == 1 )
			{			
				bLoading = true;
				OnScheduleSelected d = new OnScheduleSelected(OnScheduleSelectedDelegate);
				d( (MasterScheduleData)listDates.SelectedItems[0].Tag );				
				bLoading = false;
			}
		}

		/// <summary>
		/// Returns a new, empty ShiftInstanceData when no shift on that day has the given ID, so
		/// callers always get an object.
		/// </summary>
		private ShiftInstanceData GetShiftInstance( string ShiftID, DateTime SelectedDate )
		{
			ShiftInstanceData si = new ShiftInstanceData();
			ShiftInstanceDataList alShifts = m_oModelDataAccess.GetShiftsForDay(SelectedDate);
			foreach( ShiftInstanceData data in alShifts )
			{
				if( data.ShiftID == ShiftID )
				{
					si = data;
					break;
				}
			}
			return si;
		}

		/// <summary>
		/// The first shift from the data access layer counts as the default; a day with no shifts
		/// gives an empty ShiftInstanceData.
		/// </summary>
		private ShiftInstanceData GetFirstShift( DateTime SelectedDay )
		{
			ShiftInstanceDataList alShifts = m_oModelDataAccess.GetShiftsForDay(SelectedDay);
			if( alShifts.Count > 0 )
				return alShifts[0];
			return new ShiftInstanceData();
		}

		private ShiftInstanceDataList GetShifts( DateTime SelectedDay )
		{
			return m_oModelDataAccess.GetShiftsForDay(SelectedDay);
		}

		/// <summary>
		/// Builds the work center list for one schedule on one shift: selected, scheduled and WIP
		/// capacity are merged by workstation ID in that order, then each work center's selected
		/// assemblies are filled in and the list is sorted. Entries already in the list are
		/// updated, not replaced.
		/// </summary>
		private void LoadScheduleData( MasterScheduleData data, ShiftInstanceData si )
		{
						
			ArrayList alWorkOrderIDs = new ArrayList();
			for( int i=0; i<m_alSelectedItems.Count; i++ )
			{
				ZALDETIA.View.IViewTag oTag = (ZALDETIA.View.IViewTag)m_alSelectedItems[i];
				alWorkOrderIDs.Add(oTag.SequenceID);
			}

			data.ShiftInstanceData = si;

			WorkstationList alList = m_oModelDataAccess.GetSelectedWorkCentersForSchedule(data.ScheduleID, alWorkOrderIDs, si.ShiftID, data.StartDate );
			WorkstationList alList2 = m_oModelDataAccess.GetScheduledWorkCentersForSchedule(data.ScheduleID, data.StartDate, si.ShiftID );
			WorkstationList alList3 = m_oModelDataAccess.GetWIPWorkCentersForSchedule(data.ScheduleID, data.StartDate, si.ShiftID );

			data.WorkCenterDataList = MergeData(data.WorkCenterDataList, alList, CapacityType.Selected);
			data.WorkCenterDataList = MergeData(data.WorkCenterDataList, alList2, CapacityType.Scheduled);
			data.WorkCenterDataList = MergeData(data.WorkCenterDataList, alList3, CapacityType.WIP);
			data.WorkCenterDataList = AddAssemblies(data.WorkCenterDataList, data.ScheduleID, alWorkOrderIDs, si.ShiftID, data.StartDate);
			data.WorkCenterDataList.Sort();
		}

		/// <summary>
		/// Loads only scheduled and WIP capacity for the whole shift instance, with no schedule
		/// filter; used when the chosen day and shift have no schedules.
		/// </summary>
		private void LoadCapacityData( MasterScheduleData data, string ShiftID )
		{
			WorkstationList alList2 = m_oModelDataAccess.GetScheduledWorkCentersForShiftInstance(data.StartDate, ShiftID);
			WorkstationList alList3 = m_oModelDataAccess.GetWIPWorkCentersForShiftInstance(data.StartDate, ShiftID );

			data.WorkCenterDataList = MergeData(data.WorkCenterDataList, alList2, CapacityType.Scheduled);
			data.WorkCenterDataList = MergeData(data.WorkCenterDataList, alList3, CapacityType.WIP);
			data.WorkCenterDataList.Sort();

		}

		private void listViewLeadTime_DoubleClick(object sender, System.EventArgs e)
		{
		}

		private void LoadListViewForSchedules( DateTime SelectedDate, string ShiftInstanceID, string ShiftID )
		{
			listDates.BeginUpdate();
			listDates.Items.Clear();
			foreach( MasterScheduleData data in m_alMasterScheduleDataList )
			{
				// Guid.Empty as a string acts as a wildcard that matches every shift instance on
				// the date.
				if( data.StartDate.ToShortDateString() == SelectedDate.ToShortDateString() &&
					(ShiftInstanceID == Guid.Empty.ToString() || data.ShiftInstanceData.ShiftInstanceID == ShiftInstanceID ) )
				{
					ListViewItem item = new ListViewItem();
					item.Text = data.StartDate.ToShortDateString();
					item.SubItems.Add( data.Name );
					item.SubItems.Add( data.ShiftInstanceData.Name );
					item.Tag = data;
					listDates.Items.Add( item );
				}
			}
			listDates.EndUpdate();
			// With no matching schedule, listeners get capacity data for the day and shift;
			// otherwise selecting the first row raises SelectedIndexChanged, which reports that
			// schedule.
			if( listDates.Items.Count == 0 )
				LoadCapacityData( ShiftID, SelectedDate );
			else
				listDates.Items[0].Selected = true;
		}

		/// <summary>
		/// Builds a placeholder schedule holding only a date and shift instance. When the shift ID
		/// is empty, as it is from a date click, no shift matches unless one has that ID, and the
		/// shift instance stays empty.
		/// </summary>
		private void LoadCapacityData( string ShiftID, DateTime SelectedDate )
		{
			System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
			MasterScheduleData data = new MasterScheduleData();
			data.StartDate = SelectedDate;
			data.ShiftInstanceData = GetShiftInstance( ShiftID, SelectedDate );
			LoadCapacityData( data, ShiftID );
			if( OnScheduleSelectedDelegate != null )
			{
				OnScheduleSelected d = new OnScheduleSelected(OnScheduleSelectedDelegate);
				d( data );
			}
			System.Windows.Forms.Cursor.Current = Cursors.Default;
		}

		/// <summary>
		/// Returns null when no shown row has that schedule ID.
		/// </summary>
		private ListViewItem GetScheduleItem( string ID )
		{
			ListViewItem item = null;
			foreach( ListViewItem oItem in listDates.Items )
			{
				if( ((MasterScheduleData)oItem.Tag).ScheduleID == ID )
				{
					item = oItem;
					break;
				}
			}
			return item;
		}

		/// <summary>
		/// Recomputes every schedule from the new completion date, redraws the calendar and sends
		/// an empty MasterScheduleData so listeners clear their view.
		/// </summary>
		private void dtCompletionDate_ValueChanged(object sender, System.EventArgs e)
		{
			myMonthCalendar1.CurrentMonth = dtCompletionDate.Value;
			LoadData();
			LoadShiftsIntoCalender();
			if( OnScheduleSelectedDelegate != null )
			{
				OnScheduleSelected d = new OnScheduleSelected(OnScheduleSelectedDelegate);
				d( new MasterScheduleData() );
			}

		}

		/// <summary>
		/// Changes the work centers in place and returns the same list, so each entry makes one
		/// query.
		/// </summary>
		private WorkCenterDataList AddAssemblies( WorkCenterDataList data, string MasterScheduleID, ArrayList alWorkOrderIDs, string ShiftID, DateTime SelectedDate )
		{
			foreach( WorkCenterData d in data )
			{
				d.SelectedAssemblies = m_oModelDataAccess.GetSelectedWorkCentersForWorkStation(d.ID, MasterScheduleID, alWorkOrderIDs, ShiftID, SelectedDate);
			}

			return data;
		}

		/// <summary>
		/// For each source workstation, sets one capacity column, chosen by type, on every entry
		/// with the same ID; workstations not yet present are appended with their description
		/// fields. Example: data holds W1 with selected 5, and a Scheduled source has W1 using 3
		/// and W2 using 4; W1 gets scheduled 3 and keeps selected 5, and W2 is added with scheduled
		/// 4. The list is changed in place and returned.
		/// </summary>
		WorkCenterDataList MergeData( WorkCenterDataList data, WorkstationList source, CapacityType type )
		{
			foreach( ZALDETIA.CommonLibrary.Scheduling.Workstation wc in source )
			{
				bool Found = false;
				foreach( WorkCenterData d in data )
				{
					if( d.ID == wc.ID )
					{
						switch (type)
						{
							case CapacityType.Scheduled:
								d.ScheduledCapacity = wc.CapacityUsed;
								break;
							case CapacityType.Selected:
								d.SelectedCapacity = wc.CapacityUsed;
								break;
							case CapacityType.WIP:
								d.WIPCapacity = wc.CapacityUsed;
								break;
						}
						Found = true;
					}
				}
				if( !Found )
				{
					WorkCenterData d = new WorkCenterData();
					d.Department = wc.Dept;
					d.ID = wc.ID;
					d.MaxCapacity = wc.MaxCapacity;
					switch (type)
					{
						case CapacityType.Scheduled:
							d.ScheduledCapacity = wc.CapacityUsed;
							break;
						case CapacityType.Selected:
							d.SelectedCapacity = wc.CapacityUsed;
							break;
						case CapacityType.WIP:
							d.WIPCapacity = wc.CapacityUsed;
							break;
					}
					d.WorkCenterDescription = wc.Description;
					d.WorkCenterName = wc.Name;
					d.WorkCenterCapacityLabel = wc.CapacityLabel;
					data.Add( d );
				}
			}
			return data;
		}

		private void ChangeShift( object sender, DragEventArgs ee )
		{			
			if( sender != null )
			{
				// The calendar passes the drop data itself as sender, not the calendar control.
				ZALDETIA.WinControls.Component.MasterDropData drop = (ZALDETIA.WinControls.Component.MasterDropData)sender;
				foreach( MasterScheduleData d in m_alMasterScheduleDataList )
				{
					if( d.ScheduleID == drop.MasterID.ToString() )
					{
						d.StartDate = drop.DestinationCell.CellDate;
						// The old work center list is replaced first so capacities from the
						// previous day and shift do not carry over into the merge.
						d.WorkCenterDataList = new WorkCenterDataList();
						LoadScheduleData( d, GetShiftInstance( drop.DestinationShift.ShiftID.ToString(), d.StartDate ) );
						// After the move, the calendar icons and the list for the destination date
						// and shift are refreshed, which also reports the moved schedule to
						// listeners.
						LoadShiftsIntoCalender();
						LoadListViewForSchedules(drop.DestinationCell.CellDate, d.ShiftInstanceData.ShiftInstanceID, d.ShiftInstanceData.ShiftID );
						break;
					}
				}
			}
		}

		private void myMonthCalendar1_DateShiftClicked(ZALDETIA.WinControls.Component.Cell sender, ZALDETIA.WinControls.Component.Shift shift, EventArgs e)
		{
			ZALDETIA.WinControls.Component.Cell cell = sender;
			// Lists only schedules in the clicked shift instance on that date.
			LoadListViewForSchedules( cell.CellDate, shift.ShiftInstanceID.ToString(), shift.ShiftID.ToString() );		
		}

		private void myMonthCalendar1_DateClicked(object sender, EventArgs e)
		{
			ZALDETIA.WinControls.Component.Cell cell = (ZALDETIA.WinControls.Component.Cell)sender;
			// Lists schedules in every shift on that date; the empty shift ID matters only when
			// the day has none.
			LoadListViewForSchedules( cell.CellDate, Guid.Empty.ToString(), string.Empty );		
		}

		private void ButBack_Click(object sender, System.EventArgs e)
		{
			// Only the displayed month changes; schedule start dates stay as computed, and the
			// list and listeners are cleared.
			this.myMonthCalendar1.CurrentMonth = this.myMonthCalendar1.CurrentMonth.AddMonths(-1);
			LoadShiftsIntoCalender();
			this.listDates.Items.Clear();
			if( OnScheduleSelectedDelegate != null )
			{
				OnScheduleSelected d = new OnScheduleSelected(OnScheduleSelectedDelegate);
				d( new MasterScheduleData() );
			}
		}

		private void butForward_Click(object sender, System.EventArgs e)
		{
			// Same as going back, one month forward.
			this.myMonthCalendar1.CurrentMonth = this.myMonthCalendar1.CurrentMonth.AddMonths(1);
			LoadShiftsIntoCalender();
			this.listDates.Items.Clear();
			if( OnScheduleSelectedDelegate != null )
			{
				OnScheduleSelected d = new OnScheduleSelected(OnScheduleSelectedDelegate);
				d( new MasterScheduleData() );
			}
		}
	}	
}
