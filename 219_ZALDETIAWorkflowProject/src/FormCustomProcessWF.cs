/*
 * Edits the single custom-process workflow alongside the pool of reusable tasks. The constructor
 * loads the workflow and tasks through one of two remote data access objects, chosen by the
 * manufacturer flag. It then lists the tasks not yet in the workflow in a grid grouped by type and
 * hosts the workflow in a diagram control. Tasks are dragged from the grid into the diagram. Edits
 * reported by the diagram or the e-mail checkbox set a dirty flag that enables Save and Accept.
 * Both buttons validate through SaveData before StoreWorkflowToDatabase writes the workflow and
 * its altered tasks.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using System.Drawing.Design;
using TenTec.Windows.iGridLib;
using ZALDETIA.CommonLibrary;


namespace ZALDETIA.WorkflowProject
{
	public class FormCustomProcessWF : System.Windows.Forms.Form
	{
		/// <summary>
		/// Built by SetWorkflowControl; each call creates a new instance and replaces whatever the
		/// workflow panel held.
		/// </summary>
		private WorkflowDiagramControl workflowControl1;
		/// <summary>
		/// Chooses the data path in every load, save, count and delete: RemoteDataAccessSQL returns
		/// its results, while RemoteDataAccess fills them through ref parameters.
		/// </summary>
		private bool m_bManufacturer;
		private bool m_bReadOnly;
		/// <summary>
		/// True for the whole constructor so DoWorkflowSetDirty ignores change events raised during
		/// setup, such as setting chbxEmailSubmitter.Checked from the loaded workflow.
		/// </summary>
		private bool m_bLoading;
		/// <summary>
		/// Time of the last grid row state change; the double-click handler ignores clicks that
		/// arrive within 100 ms of it.
		/// </summary>
		private DateTime m_dtLastCollapse;
		/// <summary>
		/// Set by DoWorkflowSetDirty, cleared only by StoreWorkflowToDatabase, and checked when the
		/// form closes.
		/// </summary>
		private bool m_bDirty;
		const System.String HELP_FILE_NAME="CenterPoint.chm";
		const System.String HELP_FILE_TOPIC="CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
		System.Windows.Forms.HelpProvider hpHelpProvider ; 
		private clsApplicationObject m_oAppObj;
		/// <summary>
		/// Every task loaded from the database; the grid shows only a filtered subset of it.
		/// </summary>
		private ZALDETIA.CommonLibrary.TaskList m_alTasks;
		/// <summary>
		/// Either the first workflow returned by the load or a newly built one; exposed through the
		/// Workflow property.
		/// </summary>
		private ZALDETIA.CommonLibrary.Workflow m_oWorkflow;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		private System.Windows.Forms.Panel pnlButtons;
		private System.Windows.Forms.Button btnAccept;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.SplitContainer splitPnlMain;
		private System.Windows.Forms.GroupBox groupBox2;
		private System.Windows.Forms.Panel panel1;

		private System.Windows.Forms.ToolStrip toolStripTasks;
		private System.Windows.Forms.ToolStripButton btnAddTask;
		private System.Windows.Forms.ToolStripButton btnEditTask;
		private System.Windows.Forms.Button btnSave;
		private System.Windows.Forms.Panel pnlTasks;
		private System.Windows.Forms.ToolStripButton btnDeleteTask;
		private System.Windows.Forms.GroupBox gbxTasks;
		private System.Windows.Forms.GroupBox gbxWorkflow;
		private System.Windows.Forms.Panel pnlWorkflow;
		private TenTec.Windows.iGridLib.iGrid iGridTasks;
		private TenTec.Windows.iGridLib.iGCellStyle iGrid1DefaultCellStyle;
		private TenTec.Windows.iGridLib.iGColHdrStyle iGrid1DefaultColHdrStyle;
		private TenTec.Windows.iGridLib.iGCellStyle iGrid1RowTextColCellStyle;
		private TenTec.Windows.iGridLib.iGCellStyle iGridTasksCol0CellStyle;
		private TenTec.Windows.iGridLib.iGColHdrStyle iGridTasksCol0ColHdrStyle;
		private TenTec.Windows.iGridLib.iGCellStyle iGridTasksCol1CellStyle;
		private TenTec.Windows.iGridLib.iGColHdrStyle iGridTasksCol1ColHdrStyle;
		private System.Windows.Forms.CheckBox chbxEmailSubmitter;

		public FormCustomProcessWF(bool manufacturer, bool canConfigureWorkflow, clsApplicationObject appObj)
		{
			// Set before InitializeComponent so no event raised during construction can mark the
			// form dirty.
			m_bLoading = true;
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			hpHelpProvider = new HelpProvider();
			HelpButton = true;
			hpHelpProvider.HelpNamespace=HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this,HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator( this ,HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this,true);

			m_bReadOnly = false;
			m_oAppObj = appObj;
			btnEditTask.Enabled = false;
			btnDeleteTask.Enabled = false;
			m_bManufacturer = manufacturer;
			m_dtLastCollapse = DateTime.MinValue;
			
			// Load the Custom Process workflow.
			ZALDETIA.CommonLibrary.WorkflowList wfl = new ZALDETIA.CommonLibrary.WorkflowList();
			// Only need to look for custom procecss workflow
				if(m_bManufacturer)
				{ 
					wfl = m_oAppObj.RemoteDataAccessSQL.GetAllWorkflows(true);
				}
				else
				{
					m_oAppObj.RemoteDataAccess.GetAllWorkflows(ref wfl, true);
				}
				
				// With no workflow stored, a new one with a single one-day step is built in
				// memory; it reaches the database only through Save or Accept, and the checkbox
				// stays unchecked.
				if(wfl.Count < 1)
				{
					//This is the case where there is no custom process workflow in the database -- make one
					m_oWorkflow = new ZALDETIA.CommonLibrary.Workflow();

					m_oWorkflow.Name = WorkflowProjectResource.Strings.CustomProcess;
					m_oWorkflow.IsCustomProcessWF = true;
					ZALDETIA.CommonLibrary.WorkflowStep ws = new ZALDETIA.CommonLibrary.WorkflowStep();
					ws.Name = WorkflowProjectResource.Strings.Engineering;
					ws.NumDays = 1;
					m_oWorkflow.AddStep(ws);
				}
				else
				{
					// Only the first workflow in the list is used; any others are ignored.
					foreach(ZALDETIA.CommonLibrary.Workflow workflow in wfl)
					{
						m_oWorkflow = workflow;
						break;
					} 
					chbxEmailSubmitter.Checked = m_oWorkflow.EmailSubmitter;
				}

			//Fill in the Task List.
			this.iGridTasks.GroupObject.Add("Type");
			this.iGridTasks.SortObject.Add("Name");
			m_alTasks = new ZALDETIA.CommonLibrary.TaskList();
			if(m_bManufacturer)
			{
				m_alTasks = m_oAppObj.RemoteDataAccessSQL.GetAllTasks(true);
			}
			else
			{
				m_oAppObj.RemoteDataAccess.GetAllTasks(ref m_alTasks, true);
			}
			
			// Must run after m_oWorkflow is assigned, because the filter looks tasks up in the
			// workflow.
			FillTaskList();

			if(!canConfigureWorkflow)
			{
				m_bReadOnly = true;
			}
			
			if(m_bReadOnly)
			{
				ZALDETIABox.Show(WorkflowProjectResource.Strings.YouDoNotHavePermissionToEditThisWorkflow + "\n" +
					WorkflowProjectResource.Strings.ItIsReadOnly, WorkflowProjectResource.Strings.ReadOnly);
				btnAccept.Visible = false;
				btnSave.Visible = false;
				btnCancel.Text = WorkflowProjectResource.Strings.Close;
				toolStripTasks.Enabled = false;
			}
			// Both buttons stay disabled until DoWorkflowSetDirty reports a change after loading.
			btnAccept.Enabled = false;
			btnSave.Enabled = false;
			// Runs after the read-only decision because that flag is passed to the diagram
			// control.
			SetWorkflowControl();
			m_bLoading = false;
		}

		/// <summary>
		/// Rebuilds the grid from m_alTasks, skipping tasks marked JustForOneQuote and tasks whose
		/// TaskID the workflow indexer already finds. For example, if m_alTasks holds IDs 3, 5 and
		/// 7 and the workflow contains 5, only 3 and 7 get rows. Each row's Tag holds its task;
		/// handlers skip rows whose Tag is null.
		/// </summary>
		private void FillTaskList()
		{
			iGridTasks.SuspendLayout();
			iGridTasks.Rows.Clear();

			
			foreach(ZALDETIA.CommonLibrary.Task t in m_alTasks)
			{	//Try to add the task...  It will not be added if JustForOneQuote is
				//true or the task is already added to the workflow
				if(!t.JustForOneQuote && m_oWorkflow.Tasks[t.TaskID] == null)
				{
					iGRow newRow = iGridTasks.Rows.Add();
					newRow.Cells["Name"].Value = t.Name;
					newRow.Cells["Type"].Value = t.Type;
					newRow.Tag = t;
				}
			}
			iGridTasks.Sort();
			iGridTasks.Group();
		}
		
		private void SetWorkflowControl()
		{
			// The final true argument and the read-only flag are passed on as given; the control
			// edits m_oWorkflow directly.
			workflowControl1 = new WorkflowDiagramControl(m_oWorkflow, m_oAppObj, m_bReadOnly, true);
			workflowControl1.WorkflowSetDirty += new EventHandler(this.DoWorkflowSetDirty);
			workflowControl1.TaskDeleted += new EventHandler<ZALDETIA.WorkflowProject.TaskEventArgs>(workflowControl1_TaskDeleted);
			pnlWorkflow.Controls.Clear();
			pnlWorkflow.Controls.Add(workflowControl1);
			workflowControl1.Dock = DockStyle.Fill;
			workflowControl1.PerformLayout();
		}

		public ZALDETIA.CommonLibrary.Workflow Workflow
		{		
			get{return m_oWorkflow;}
		}

		#region Dispose
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if( components != null )
					components.Dispose();
			}
			base.Dispose( disposing );
		}
		#endregion

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormCustomProcessWF));
			TenTec.Windows.iGridLib.iGColPattern iGColPattern1 = new TenTec.Windows.iGridLib.iGColPattern();
			TenTec.Windows.iGridLib.iGColPattern iGColPattern2 = new TenTec.Windows.iGridLib.iGColPattern();
			this.iGridTasksCol0CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
			this.iGridTasksCol0ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
			this.iGridTasksCol1CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
			this.iGridTasksCol1ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
			this.pnlButtons = new System.Windows.Forms.Panel();
			this.btnSave = new System.Windows.Forms.Button();
			this.btnAccept = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.chbxEmailSubmitter = new System.Windows.Forms.CheckBox();
			this.toolStripTasks = new System.Windows.Forms.ToolStrip();
			this.btnAddTask = new System.Windows.Forms.ToolStripButton();
			this.btnEditTask = new System.Windows.Forms.ToolStripButton();
			this.btnDeleteTask = new System.Windows.Forms.ToolStripButton();
			this.splitPnlMain = new System.Windows.Forms.SplitContainer();
			this.gbxWorkflow = new System.Windows.Forms.GroupBox();
			this.pnlWorkflow = new System.Windows.Forms.Panel();
			this.gbxTasks = new System.Windows.Forms.GroupBox();
			this.pnlTasks = new System.Windows.Forms.Panel();
			this.iGridTasks = new TenTec.Windows.iGridLib.iGrid();
			this.iGrid1DefaultCellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
			this.iGrid1DefaultColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
			this.iGrid1RowTextColCellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.panel1 = new System.Windows.Forms.Panel();
			this.pnlButtons.SuspendLayout();
			this.toolStripTasks.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.splitPnlMain)).BeginInit();
			this.splitPnlMain.Panel1.SuspendLayout();
			this.splitPnlMain.Panel2.SuspendLayout();
			this.splitPnlMain.SuspendLayout();
			this.gbxWorkflow.SuspendLayout();
			this.gbxTasks.SuspendLayout();
			this.pnlTasks.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.iGridTasks)).BeginInit();
			this.groupBox2.SuspendLayout();
			this.SuspendLayout();
			// 
			// pnlButtons
			// 
			this.pnlButtons.Controls.Add(this.btnSave);
			this.pnlButtons.Controls.Add(this.btnAccept);
			this.pnlButtons.Controls.Add(this.btnCancel);
			this.pnlButtons.Controls.Add(this.chbxEmailSubmitter);
			resources.ApplyResources(this.pnlButtons, "pnlButtons");
			this.pnlButtons.Name = "pnlButtons";
			// 
			// btnSave
			// 
			resources.ApplyResources(this.btnSave, "btnSave");
			this.btnSave.Name = "btnSave";
			this.btnSave.UseVisualStyleBackColor = true;
			this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
			// 
			// btnAccept
			// 
			resources.ApplyResources(this.btnAccept, "btnAccept");
			this.btnAccept.Name = "btnAccept";
			this.btnAccept.UseVisualStyleBackColor = true;
			this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
			// 
			// btnCancel
			// 
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			// 
			// chbxEmailSubmitter
			// 
			resources.ApplyResources(this.chbxEmailSubmitter, "chbxEmailSubmitter");
			this.chbxEmailSubmitter.Name = "chbxEmailSubmitter";
			this.chbxEmailSubmitter.UseVisualStyleBackColor = true;
			this.chbxEmailSubmitter.CheckedChanged += new System.EventHandler(this.chbxEmailSubmitter_CheckedChanged);
			// 
			// toolStripTasks
			// 
			this.toolStripTasks.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
			this.toolStripTasks.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnAddTask,
            this.btnEditTask,
            this.btnDeleteTask});
			resources.ApplyResources(this.toolStripTasks, "toolStripTasks");
			this.toolStripTasks.Name = "toolStripTasks";
			this.toolStripTasks.TabStop = true;
			// 
			// btnAddTask
			// 
			resources.ApplyResources(this.btnAddTask, "btnAddTask");
			this.btnAddTask.Name = "btnAddTask";
			this.btnAddTask.Click += new System.EventHandler(this.btnAddTask_Click);
			// 
			// btnEditTask
			// 
			resources.ApplyResources(this.btnEditTask, "btnEditTask");
			this.btnEditTask.Name = "btnEditTask";
			this.btnEditTask.Click += new System.EventHandler(this.iGridTasks_DoubleClick);
			// 
			// btnDeleteTask
			// 
			resources.ApplyResources(this.btnDeleteTask, "btnDeleteTask");
			this.btnDeleteTask.Name = "btnDeleteTask";
			this.btnDeleteTask.Click += new System.EventHandler(this.btnDeleteTask_Click);
			// 
			// splitPnlMain
			// 
			resources.ApplyResources(this.splitPnlMain, "splitPnlMain");
			this.splitPnlMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel2;
			this.splitPnlMain.Name = "splitPnlMain";
			// 
			// splitPnlMain.Panel1
			// 
			this.splitPnlMain.Panel1.Controls.Add(this.gbxWorkflow);
			// 
			// splitPnlMain.Panel2
			// 
			this.splitPnlMain.Panel2.Controls.Add(this.gbxTasks);
			// 
			// gbxWorkflow
			// 
			this.gbxWorkflow.Controls.Add(this.pnlWorkflow);
			resources.ApplyResources(this.gbxWorkflow, "gbxWorkflow");
			this.gbxWorkflow.Name = "gbxWorkflow";
			this.gbxWorkflow.TabStop = false;
			// 
			// pnlWorkflow
			// 
			resources.ApplyResources(this.pnlWorkflow, "pnlWorkflow");
			this.pnlWorkflow.Name = "pnlWorkflow";
			// 
			// gbxTasks
			// 
			this.gbxTasks.Controls.Add(this.pnlTasks);
			this.gbxTasks.Controls.Add(this.toolStripTasks);
			resources.ApplyResources(this.gbxTasks, "gbxTasks");
			this.gbxTasks.Name = "gbxTasks";
			this.gbxTasks.TabStop = false;
			// 
			// pnlTasks
			// 
			this.pnlTasks.Controls.Add(this.iGridTasks);
			resources.ApplyResources(this.pnlTasks, "pnlTasks");
			this.pnlTasks.Name = "pnlTasks";
			// 
			// iGridTasks
			// 
			iGColPattern1.CellStyle = this.iGridTasksCol0CellStyle;
			iGColPattern1.ColHdrStyle = this.iGridTasksCol0ColHdrStyle;
			iGColPattern1.Key = "Name";
			resources.ApplyResources(iGColPattern1, "iGColPattern1");
			iGColPattern2.CellStyle = this.iGridTasksCol1CellStyle;
			iGColPattern2.ColHdrStyle = this.iGridTasksCol1ColHdrStyle;
			iGColPattern2.Key = "Type";
			resources.ApplyResources(iGColPattern2, "iGColPattern2");
			this.iGridTasks.Cols.AddRange(new TenTec.Windows.iGridLib.iGColPattern[] {
            iGColPattern1,
            iGColPattern2});
			this.iGridTasks.DefaultCol.CellStyle = this.iGrid1DefaultCellStyle;
			this.iGridTasks.DefaultCol.ColHdrStyle = this.iGrid1DefaultColHdrStyle;
			resources.ApplyResources(this.iGridTasks, "iGridTasks");
			this.iGridTasks.GridLines.Mode = TenTec.Windows.iGridLib.iGGridLinesMode.Both;
			this.iGridTasks.Header.Height = ((int)(resources.GetObject("iGridTasks.Header.Height")));
			this.iGridTasks.Header.Visible = false;
			this.iGridTasks.Name = "iGridTasks";
			this.iGridTasks.ReadOnly = true;
			this.iGridTasks.RowMode = true;
			this.iGridTasks.SelectionMode = TenTec.Windows.iGridLib.iGSelectionMode.MultiExtended;
			this.iGridTasks.SelectionChanged += new System.EventHandler(this.iGridTasks_SelectionChanged);
			this.iGridTasks.AfterRowStateChanged += new TenTec.Windows.iGridLib.iGAfterRowStateChangedEventHandler(this.iGridTasks_AfterRowStateChanged);
			this.iGridTasks.AfterAutoGroupRowCreated += new TenTec.Windows.iGridLib.iGAfterAutoGroupRowCreatedEventHandler(this.iGridTasks_AfterAutoGroupRowCreated);
			this.iGridTasks.StartDragCell += new TenTec.Windows.iGridLib.iGStartDragCellEventHandler(this.iGridTasks_StartDragCell);
			this.iGridTasks.DoubleClick += new System.EventHandler(this.iGridTasks_DoubleClick);
			// 
			// groupBox2
			// 
			this.groupBox2.Controls.Add(this.panel1);
			resources.ApplyResources(this.groupBox2, "groupBox2");
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.TabStop = false;
			// 
			// panel1
			// 
			resources.ApplyResources(this.panel1, "panel1");
			this.panel1.Name = "panel1";
			// 
			// FormCustomProcessWF
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.btnCancel;
			this.Controls.Add(this.splitPnlMain);
			this.Controls.Add(this.pnlButtons);
			this.Cursor = System.Windows.Forms.Cursors.Arrow;
			this.Name = "FormCustomProcessWF";
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FormCustomProcessWF_FormClosing);
			this.pnlButtons.ResumeLayout(false);
			this.pnlButtons.PerformLayout();
			this.toolStripTasks.ResumeLayout(false);
			this.toolStripTasks.PerformLayout();
			this.splitPnlMain.Panel1.ResumeLayout(false);
			this.splitPnlMain.Panel2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.splitPnlMain)).EndInit();
			this.splitPnlMain.ResumeLayout(false);
			this.gbxWorkflow.ResumeLayout(false);
			this.gbxTasks.ResumeLayout(false);
			this.gbxTasks.PerformLayout();
			this.pnlTasks.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.iGridTasks)).EndInit();
			this.groupBox2.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// Returns true when the workflow may be stored. Only in that case is the checkbox value
		/// copied into the workflow.
		/// </summary>
		private bool SaveData()
		{
			bool retVal = true;
			// Read-only mode reports failure without validating and without copying the checkbox
			// into the workflow.
			if(m_bReadOnly)
			{
				return false;
			}
			//First make sure that all tasks are connected to the Start or End Nodes
			//by checking each parent and children of the tasks
			bool taskNotConnected;
			// A task counts as connected if it has at least one child or parent ID; the inner
			// loops only test for non-empty lists. Example: with A linked to B and C unlinked, C
			// leaves taskNotConnected true, so the error is shown and false is returned.
			if(m_oWorkflow.Tasks.Count > 1)	//Only do this check if the workflow has more than one task
			{
				foreach(WorkflowTask task in m_oWorkflow.Tasks)
				{
					taskNotConnected = true;
					
					foreach(int t in task.ChildTasks)
						taskNotConnected = false;
					foreach(int t in task.ParentTasks)
						taskNotConnected = false;
					
					if(taskNotConnected)
						retVal = false;
				}
				//If some task are still not connected to other tasks, Show an error message
				if(!retVal)
				{
					System.Windows.Forms.MessageBox.Show(WorkflowProjectResource.Strings.OneOrMoreTasksAreNotConnectedToTheWorkflowAllTasksNeedToBeConnectedToBeAValidWorkflow,
						WorkflowProjectResource.Strings.InvalidWorkflow, System.Windows.Forms.MessageBoxButtons.OK, 
						System.Windows.Forms.MessageBoxIcon.Error);
				}
			}

			if(retVal)
			{
				m_oWorkflow.EmailSubmitter = chbxEmailSubmitter.Checked;
			}
			return retVal;
		}

		/// <summary>
		/// DialogResult is reset first so that a failed validation leaves it at None, which keeps
		/// the form open; FormClosing reads that value.
		/// </summary>
		private void btnAccept_Click(object sender, System.EventArgs e)
		{
			DialogResult = System.Windows.Forms.DialogResult.None;
			if(SaveData())
			{
				Cursor = Cursors.WaitCursor;
				StoreWorkflowToDatabase();
				// Setting OK closes the modal form; m_bDirty is already false by then, so
				// FormClosing does not prompt again.
				DialogResult = System.Windows.Forms.DialogResult.OK;
				Cursor = Cursors.Default;
			}
		}

		/// <summary>
		/// Saves the workflow, then each workflow task whose Altered flag is set, and writes the
		/// returned IDs back into the objects. Clearing the dirty flag and disabling both buttons
		/// marks the form as matching the database.
		/// </summary>
		private void StoreWorkflowToDatabase()
		{

			
			if(m_bManufacturer)
			{
				m_oWorkflow.WorkflowID = m_oAppObj.RemoteDataAccessSQL.SaveWorkflow(m_oWorkflow);

				foreach(ZALDETIA.CommonLibrary.Task t in m_oWorkflow.Tasks)
				{
					if(t.Altered)
					{
						t.TaskID = m_oAppObj.RemoteDataAccessSQL.SaveTask(t);
					}
				}

			}
			else
			{
				// The non-SQL path returns IDs through ref parameters, so each call starts from 0
				// and the result is copied back.
				int wID = 0;
				m_oAppObj.RemoteDataAccess.SaveWorkflow(m_oWorkflow, ref wID);
				m_oWorkflow.WorkflowID = wID;

				foreach(ZALDETIA.CommonLibrary.Task t in m_oWorkflow.Tasks)
				{
					int id = 0;
					if(t.Altered)
					{
						m_oAppObj.RemoteDataAccess.SaveTask(t, ref id);
						t.TaskID = id;
					}
				}

			}
			m_bDirty = false;
			btnSave.Enabled = false;
			btnAccept.Enabled = false;
		}




		/// <summary>
		/// Same as Accept except that the form stays open and DialogResult is left unchanged.
		/// </summary>
		private void btnSave_Click(object sender, System.EventArgs e)
		{
			if(SaveData())
			{
				Cursor = Cursors.WaitCursor;
				StoreWorkflowToDatabase();
				Cursor = Cursors.Default;
			}
		}

		private void btnViewHistory_Click(object sender, System.EventArgs e)
		{
		}

		/// <summary>
		/// Edit and Delete are enabled only when exactly one row with a task in its Tag is
		/// selected.
		/// </summary>
		private void iGridTasks_SelectionChanged(object sender, System.EventArgs e)
		{
			btnEditTask.Enabled = false;
			btnDeleteTask.Enabled = false;
			if(iGridTasks.SelectedRows.Count == 1 && iGridTasks.SelectedRows[0].Tag != null)
			{
				btnEditTask.Enabled = true;
				btnDeleteTask.Enabled = true;
			}
		}

		/// <summary>
		/// Also wired to the Edit toolbar button. A task already in the workflow, or counted as
		/// used by GetCountTasksWithTaskID, still opens the editor, but with isInWFOrQuote set
		/// after a warning.
		/// </summary>
		private void iGridTasks_DoubleClick(object sender, System.EventArgs e)
		{
			if(iGridTasks.SelectedRows.Count == 1 
				&& iGridTasks.SelectedRows[0].Tag != null && !m_bReadOnly)
			{

				// Skips double clicks that come right after a row expand or collapse recorded by
				// AfterRowStateChanged.
				if(System.DateTime.Now.Subtract(m_dtLastCollapse).TotalMilliseconds > 100)
				{
					ZALDETIA.CommonLibrary.Task task = (ZALDETIA.CommonLibrary.Task)iGridTasks.SelectedRows[0].Tag;
					int taskCount = 0;
					bool isInWFOrQuote = false;
					if(m_bManufacturer)
					{
						taskCount = m_oAppObj.RemoteDataAccessSQL.GetCountTasksWithTaskID(task.TaskID);
					}
					else
					{
						m_oAppObj.RemoteDataAccess.GetCountTasksWithTaskID(task.TaskID, ref taskCount);
					}
						if(m_oWorkflow.Tasks[task.TaskID] != null || taskCount > 0)
						{
							ZALDETIABox.Show(WorkflowProjectResource.Strings.ThisTaskCannotBeEditedBecauseItIsAssociatedWith + "\n" +
								WorkflowProjectResource.Strings.ActiveWorkflowsOrPendingQuotes + "\n" +
								WorkflowProjectResource.Strings.HintSaveYourWorkflowAndTryAgain, WorkflowProjectResource.Strings.EditTask);
							isInWFOrQuote = true;
						}

					FormEditTask formET = new FormEditTask(task, false, isInWFOrQuote, true, false);
					
					formET.Icon = this.Icon;
					// An accepted edit is saved to the database at once, independent of the
					// workflow's own Save. The grid is then rebuilt from m_alTasks.
					if(formET.ShowDialog() == DialogResult.OK)
					{
						task = formET.Task;
						if(m_bManufacturer)
						{
							task.TaskID = m_oAppObj.RemoteDataAccessSQL.SaveTask(task);
						}
						else
						{
							int id = 0;
							m_oAppObj.RemoteDataAccess.SaveTask(task, ref id);
							task.TaskID = id;
						}
						FillTaskList();
					}
				}
			}
		}

		/// <summary>
		/// Packs the selected rows that hold tasks into a TaskList and starts a drag. DoDragDrop
		/// returns once the drop ends.
		/// </summary>
		private void iGridTasks_StartDragCell(object sender, TenTec.Windows.iGridLib.iGStartDragCellEventArgs e)
		{
			//Put the selected row in a TaskList

			if(iGridTasks.SelectedRows.Count > 0)
			{	
				ZALDETIA.CommonLibrary.TaskList alTasks = new ZALDETIA.CommonLibrary.TaskList();
				foreach(iGRow row in iGridTasks.SelectedRows)
				{
					ZALDETIA.CommonLibrary.Task task = (ZALDETIA.CommonLibrary.Task)row.Tag;
					if(task != null)
						alTasks.Add(task);
				}

				if(alTasks.Count > 0)
				{
					DragDropEffects res = this.DoDragDrop(alTasks, DragDropEffects.All);
					
					// A Move result means a target accepted the tasks; refilling drops any that
					// are now in the workflow from the grid.
					if(res == DragDropEffects.Move)
						FillTaskList();
				}
			}
		}

		/// <summary>
		/// Text up to and including the first colon is removed from the group row caption. For
		/// example, "Type: Review" becomes " Review", keeping the leading space. Without a colon,
		/// IndexOf gives -1, the substring starts at 0 and the text is kept whole.
		/// </summary>
		private void iGridTasks_AfterAutoGroupRowCreated(object sender, TenTec.Windows.iGridLib.iGAfterAutoGroupRowCreatedEventArgs e)
		{
			//Remove the characters up to and including ":" in the cell "Type" column of the
            //autogroup created rows
			iGCell c = iGridTasks.RowTextCol.Cells[e.AutoGroupRowIndex];
			string v = (string)c.Value;
			c.Value = v.Substring(v.IndexOf(':')+1);
		}

		private void iGridTasks_AfterRowStateChanged(object sender, TenTec.Windows.iGridLib.iGAfterRowStateChangedEventArgs e)
		{
			m_dtLastCollapse = System.DateTime.Now;
		}

		/// <summary>
		/// A new task is saved to the database as soon as the editor returns OK, then added to
		/// m_alTasks so the refill shows it.
		/// </summary>
		private void btnAddTask_Click(object sender, System.EventArgs e)
		{
			FormEditTask formET = new FormEditTask(false, true, false);
			formET.Icon = this.Icon;
			if(formET.ShowDialog() == DialogResult.OK)
			{
				ZALDETIA.CommonLibrary.Task task = formET.Task;
				if(m_bManufacturer)
				{
					task.TaskID = m_oAppObj.RemoteDataAccessSQL.SaveTask(task);
				}
				else
				{
					int id = 0;
					m_oAppObj.RemoteDataAccess.SaveTask(task, ref id);
					task.TaskID = id;
				}
				m_alTasks.Add(task);
				FillTaskList();
			}
		}

		/// <summary>
		/// Deletion is refused for tasks in the current workflow or counted as in use elsewhere. A
		/// confirmed delete hits the database immediately and removes the row and the list entry
		/// directly, without a refill.
		/// </summary>
		private void btnDeleteTask_Click(object sender, System.EventArgs e)
		{
			if((iGridTasks.SelectedRows.Count == 1)
				&& (iGridTasks.SelectedRows[0].Tag != null) && (!m_bReadOnly))
			{
				ZALDETIA.CommonLibrary.Task task = (ZALDETIA.CommonLibrary.Task)iGridTasks.SelectedRows[0].Tag;

				int taskCount = 0;
				if(m_bManufacturer)
				{
					taskCount = m_oAppObj.RemoteDataAccessSQL.GetCountTasksWithTaskID(task.TaskID);
				}
				else
				{
					m_oAppObj.RemoteDataAccess.GetCountTasksWithTaskID(task.TaskID, ref taskCount);
				}

				if(m_oWorkflow.Tasks[task.TaskID] != null || taskCount > 0)
				{
					ZALDETIABox.Show(WorkflowProjectResource.Strings.ThisTaskCannotBeDeletedBecauseItIsAssociatedWith + "\n" +
						WorkflowProjectResource.Strings.ActiveWorkflowsOrPendingQuotes, WorkflowProjectResource.Strings.EditTask);
					return;
				}

				if(ZALDETIABox.Show(WorkflowProjectResource.Strings.AreYouSureYouWantToDeleteThisTask, WorkflowProjectResource.Strings.DeleteTask, MessageBoxButtons.YesNo) == DialogResult.Yes)
				{
					if(m_bManufacturer)
					{
						m_oAppObj.RemoteDataAccessSQL.DeleteTask(task.TaskID);
					}
					else
					{
						m_oAppObj.RemoteDataAccess.DeleteTask(task.TaskID);
					}

					iGridTasks.Rows.RemoveAt(iGridTasks.SelectedRows[0].Index);
					m_alTasks.Remove(task);
				}
			}
		}

		/// <summary>
		/// Toggling the checkbox counts as a workflow edit.
		/// </summary>
		private void chbxEmailSubmitter_CheckedChanged(object sender, System.EventArgs e)
		{
			DoWorkflowSetDirty(sender, e);
		}

		private void DoWorkflowSetDirty(object sender, System.EventArgs e)
		{
			// Changes raised while the constructor is still running are ignored.
			if(!m_bLoading)
			{
				m_bDirty = true;
				btnAccept.Enabled = true;
				btnSave.Enabled = true;
			}
		}

		/// <summary>
		/// A task removed from the diagram is no longer in the workflow, so the refill brings it
		/// back into the grid.
		/// </summary>
		private void workflowControl1_TaskDeleted(object sender, TaskEventArgs e)
		{
			FillTaskList();
		}

		/// <summary>
		/// With unsaved changes: Cancel keeps the form open; No closes without saving; Yes runs
		/// Accept and cancels the close if validation left DialogResult at None.
		/// </summary>
		private void FormCustomProcessWF_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			if(m_bDirty)
			{
				DialogResult savePrompt = ZALDETIABox.Show(WorkflowProjectResource.Strings.ThisWorkflowHasBeenModifiedWouldYouLikeToSaveYourChanges, WorkflowProjectResource.Strings.EditWorkflow, MessageBoxButtons.YesNoCancel);
				if(savePrompt != DialogResult.Cancel)
				{
					if(savePrompt == DialogResult.Yes)
					{
						this.btnAccept_Click(sender, e);
						if(this.DialogResult == DialogResult.None)
						{
							e.Cancel = true;
						}
					}
				}
				else
				{
					e.Cancel = true;
				}
			}
		}
		
	}
}
