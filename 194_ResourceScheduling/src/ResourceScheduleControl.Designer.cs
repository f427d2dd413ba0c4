namespace ResourceScheduling
{
    partial class ResourceScheduleControl
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ResourceScheduleControl));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            this.cmsTimeTable = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsmnuAddAppointment = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmnuEditAppointment = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmnuCancelAppointment = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.tsmnuOverlay = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmnuShowCancelled = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.tsmnuPrint = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmnuPreview = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmnuReport = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator6 = new System.Windows.Forms.ToolStripSeparator();
            this.tsmnuCompleteAppointment = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmnuConfirm = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmnuServiceDetails = new System.Windows.Forms.ToolStripMenuItem();
            this.splitSchedule = new System.Windows.Forms.SplitContainer();
            this.splitCalendar = new System.Windows.Forms.SplitContainer();
            this.mfMonthRange = new MindFusion.Scheduling.WinForms.Calendar();
            this.grpResourceGroup = new System.Windows.Forms.GroupBox();
            this.dgvUsers = new System.Windows.Forms.DataGridView();
            this.cboResourceGroup = new System.Windows.Forms.ComboBox();
            this.mfTimeTable = new MindFusion.Scheduling.WinForms.Calendar();
            this.tsTimeTable = new System.Windows.Forms.ToolStrip();
            this.tsbtnAddAppointment = new System.Windows.Forms.ToolStripButton();
            this.tsbtnEditAppointment = new System.Windows.Forms.ToolStripButton();
            this.tsbtnCancelAppointment = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.tsbtnOverlay = new System.Windows.Forms.ToolStripButton();
            this.tsbtnShowCancelled = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.tsbtnPrint = new System.Windows.Forms.ToolStripButton();
            this.tsbtnPreview = new System.Windows.Forms.ToolStripButton();
            this.tsbtnReport = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
            this.tsbtnCompleteAppointment = new System.Windows.Forms.ToolStripButton();
            this.tsbtnConfirm = new System.Windows.Forms.ToolStripButton();
            this.splitInstall = new System.Windows.Forms.SplitContainer();
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabServiceItems = new System.Windows.Forms.TabPage();
            this.tabQuoteTasks = new System.Windows.Forms.TabPage();
            this.advancedServiceQuoteSearchControl = new AdvancedServiceQuoteSearchControl();
            this.scheduledQuoteTaskSearchControl = new ScheduledQuoteTaskSearchControl();
            this.chUserCheck = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.chUserName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chUserID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chkUsers = new System.Windows.Forms.CheckBox();
            this.cmsTimeTable.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitSchedule)).BeginInit();
            this.splitSchedule.Panel1.SuspendLayout();
            this.splitSchedule.Panel2.SuspendLayout();
            this.splitSchedule.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitCalendar)).BeginInit();
            this.splitCalendar.Panel1.SuspendLayout();
            this.splitCalendar.Panel2.SuspendLayout();
            this.splitCalendar.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.mfMonthRange)).BeginInit();
            this.grpResourceGroup.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvUsers)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.mfTimeTable)).BeginInit();
            this.tsTimeTable.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitInstall)).BeginInit();
            this.splitInstall.Panel1.SuspendLayout();
            this.splitInstall.Panel2.SuspendLayout();
            this.splitInstall.SuspendLayout();
            this.tabControl1.SuspendLayout();
            this.tabServiceItems.SuspendLayout();
            this.tabQuoteTasks.SuspendLayout();
            this.SuspendLayout();
            // 
            // cmsTimeTable
            // 
            this.cmsTimeTable.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmnuAddAppointment,
            this.tsmnuEditAppointment,
            this.tsmnuCancelAppointment,
            this.toolStripSeparator1,
            this.tsmnuOverlay,
            this.tsmnuShowCancelled,
            this.toolStripSeparator3,
            this.tsmnuPrint,
            this.tsmnuPreview,
            this.tsmnuReport,
            this.toolStripSeparator6,
            this.tsmnuCompleteAppointment,
            this.tsmnuConfirm,
            this.tsmnuServiceDetails});
            this.cmsTimeTable.Name = "cmsTimeTable";
            resources.ApplyResources(this.cmsTimeTable, "cmsTimeTable");
            // 
            // tsmnuAddAppointment
            // 
            this.tsmnuAddAppointment.Image = global::ResourceScheduling.Properties.Resources.XPNew;
            this.tsmnuAddAppointment.Name = "tsmnuAddAppointment";
            resources.ApplyResources(this.tsmnuAddAppointment, "tsmnuAddAppointment");
            this.tsmnuAddAppointment.Click += new System.EventHandler(this.tsmnuAddAppointment_Click);
            // 
            // tsmnuEditAppointment
            // 
            this.tsmnuEditAppointment.Image = global::ResourceScheduling.Properties.Resources.XPEdit;
            this.tsmnuEditAppointment.Name = "tsmnuEditAppointment";
            resources.ApplyResources(this.tsmnuEditAppointment, "tsmnuEditAppointment");
            this.tsmnuEditAppointment.Click += new System.EventHandler(this.tsmnuEditAppointment_Click);
            // 
            // tsmnuCancelAppointment
            // 
            this.tsmnuCancelAppointment.Image = global::ResourceScheduling.Properties.Resources.XPDelete;
            this.tsmnuCancelAppointment.Name = "tsmnuCancelAppointment";
            resources.ApplyResources(this.tsmnuCancelAppointment, "tsmnuCancelAppointment");
            this.tsmnuCancelAppointment.Click += new System.EventHandler(this.tsmnuCancelAppointment_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            // 
            // tsmnuOverlay
            // 
            this.tsmnuOverlay.CheckOnClick = true;
            this.tsmnuOverlay.Name = "tsmnuOverlay";
            resources.ApplyResources(this.tsmnuOverlay, "tsmnuOverlay");
            this.tsmnuOverlay.Click += new System.EventHandler(this.tsmnuOverlay_Click);
            // 
            // tsmnuShowCancelled
            // 
            this.tsmnuShowCancelled.CheckOnClick = true;
            this.tsmnuShowCancelled.Name = "tsmnuShowCancelled";
            resources.ApplyResources(this.tsmnuShowCancelled, "tsmnuShowCancelled");
            this.tsmnuShowCancelled.Click += new System.EventHandler(this.tsmnuShowCancelled_Click);
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            resources.ApplyResources(this.toolStripSeparator3, "toolStripSeparator3");
            // 
            // tsmnuPrint
            // 
            this.tsmnuPrint.Image = global::ResourceScheduling.Properties.Resources.XPPrint;
            this.tsmnuPrint.Name = "tsmnuPrint";
            resources.ApplyResources(this.tsmnuPrint, "tsmnuPrint");
            this.tsmnuPrint.Click += new System.EventHandler(this.tsmnuPrint_Click);
            // 
            // tsmnuPreview
            // 
            this.tsmnuPreview.Image = global::ResourceScheduling.Properties.Resources.XPPrint;
            this.tsmnuPreview.Name = "tsmnuPreview";
            resources.ApplyResources(this.tsmnuPreview, "tsmnuPreview");
            this.tsmnuPreview.Click += new System.EventHandler(this.tsmnuPreview_Click);
            // 
            // tsmnuReport
            // 
            this.tsmnuReport.Image = global::ResourceScheduling.Properties.Resources.XPPaperwork;
            this.tsmnuReport.Name = "tsmnuReport";
            resources.ApplyResources(this.tsmnuReport, "tsmnuReport");
            this.tsmnuReport.Click += new System.EventHandler(this.tsmnuReport_Click);
            // 
            // toolStripSeparator6
            // 
            this.toolStripSeparator6.Name = "toolStripSeparator6";
            resources.ApplyResources(this.toolStripSeparator6, "toolStripSeparator6");
            // 
            // tsmnuCompleteAppointment
            // 
            resources.ApplyResources(this.tsmnuCompleteAppointment, "tsmnuCompleteAppointment");
            this.tsmnuCompleteAppointment.Image = global::ResourceScheduling.Properties.Resources.XPApptComplete;
            this.tsmnuCompleteAppointment.Name = "tsmnuCompleteAppointment";
            this.tsmnuCompleteAppointment.Click += new System.EventHandler(this.tsmnuCompleteAppointment_Click);
            // 
            // tsmnuConfirm
            // 
            resources.ApplyResources(this.tsmnuConfirm, "tsmnuConfirm");
            this.tsmnuConfirm.Name = "tsmnuConfirm";
            this.tsmnuConfirm.Click += new System.EventHandler(this.tsmnuConfirm_Click);
            // 
            // tsmnuServiceDetails
            // 
            this.tsmnuServiceDetails.Name = "tsmnuServiceDetails";
            resources.ApplyResources(this.tsmnuServiceDetails, "tsmnuServiceDetails");
            this.tsmnuServiceDetails.Click += new System.EventHandler(this.tsmnuServiceDetails_Click);
            // 
            // splitSchedule
            // 
            resources.ApplyResources(this.splitSchedule, "splitSchedule");
            this.splitSchedule.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.splitSchedule.Name = "splitSchedule";
            // 
            // splitSchedule.Panel1
            // 
            this.splitSchedule.Panel1.Controls.Add(this.splitCalendar);
            // 
            // splitSchedule.Panel2
            // 
            this.splitSchedule.Panel2.Controls.Add(this.mfTimeTable);
            this.splitSchedule.Panel2.Controls.Add(this.tsTimeTable);
            // 
            // splitCalendar
            // 
            resources.ApplyResources(this.splitCalendar, "splitCalendar");
            this.splitCalendar.Name = "splitCalendar";
            // 
            // splitCalendar.Panel1
            // 
            this.splitCalendar.Panel1.Controls.Add(this.mfMonthRange);
            // 
            // splitCalendar.Panel2
            // 
            this.splitCalendar.Panel2.Controls.Add(this.grpResourceGroup);
            this.splitCalendar.SplitterMoved += new System.Windows.Forms.SplitterEventHandler(this.splitCalendar_SplitterMoved);
            // 
            // mfMonthRange
            // 
            this.mfMonthRange.CurrentTime = new System.DateTime(2008, 4, 13, 0, 0, 0, 0);
            this.mfMonthRange.CurrentView = MindFusion.Scheduling.WinForms.CalendarView.MonthRange;
            this.mfMonthRange.Date = new System.DateTime(2008, 4, 17, 0, 0, 0, 0);
            this.mfMonthRange.DateTimeFormat = ((System.Globalization.DateTimeFormatInfo)(resources.GetObject("mfMonthRange.DateTimeFormat")));
            resources.ApplyResources(this.mfMonthRange, "mfMonthRange");
            this.mfMonthRange.EndDate = new System.DateTime(2008, 8, 27, 0, 0, 0, 0);
            this.mfMonthRange.MonthRangeSettings.MonthsPerRow = 1;
            this.mfMonthRange.MonthRangeSettings.NumberOfMonths = 2;
            this.mfMonthRange.MonthRangeSettings.ScrollInterval = 1;
            this.mfMonthRange.MonthRangeSettings.VisibleRows = 2;
            this.mfMonthRange.Name = "mfMonthRange";
            this.mfMonthRange.ShowToolTips = true;
            this.mfMonthRange.Theme = MindFusion.Scheduling.WinForms.ThemeType.Blue;
            this.mfMonthRange.TooltipDisplaying += new MindFusion.Scheduling.WinForms.TooltipEventHandler(this.mfMonthRange_TooltipDisplaying);
            // 
            // grpResourceGroup
            // 
            this.grpResourceGroup.Controls.Add(this.chkUsers);
            this.grpResourceGroup.Controls.Add(this.dgvUsers);
            this.grpResourceGroup.Controls.Add(this.cboResourceGroup);
            resources.ApplyResources(this.grpResourceGroup, "grpResourceGroup");
            this.grpResourceGroup.Name = "grpResourceGroup";
            this.grpResourceGroup.TabStop = false;
            // 
            // chkUsers
            // 
            resources.ApplyResources(this.chkUsers, "chkUsers");
            this.chkUsers.Name = "chkUsers";
            this.chkUsers.UseVisualStyleBackColor = true;
            this.chkUsers.CheckedChanged += new System.EventHandler(this.chkUsers_CheckedChanged);
            // 
            // dgvUsers
            // 
            this.dgvUsers.AllowUserToAddRows = false;
            this.dgvUsers.AllowUserToDeleteRows = false;
            this.dgvUsers.AllowUserToResizeRows = false;
            this.dgvUsers.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvUsers.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgvUsers.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dgvUsers.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            this.dgvUsers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dgvUsers.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.chUserCheck,
            this.chUserName,
            this.chUserID});
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvUsers.DefaultCellStyle = dataGridViewCellStyle2;
            resources.ApplyResources(this.dgvUsers, "dgvUsers");
            this.dgvUsers.MultiSelect = false;
            this.dgvUsers.Name = "dgvUsers";
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dgvUsers.RowHeadersDefaultCellStyle = dataGridViewCellStyle3;
            this.dgvUsers.RowHeadersVisible = false;
            this.dgvUsers.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvUsers.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvUsers_CellValueChanged);
            this.dgvUsers.CurrentCellDirtyStateChanged += new System.EventHandler(this.dgvUsers_CurrentCellDirtyStateChanged);
            // 
            // cboResourceGroup
            // 
            resources.ApplyResources(this.cboResourceGroup, "cboResourceGroup");
            this.cboResourceGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboResourceGroup.FormattingEnabled = true;
            this.cboResourceGroup.Name = "cboResourceGroup";
            this.cboResourceGroup.SelectedIndexChanged += new System.EventHandler(this.cboResourceGroup_SelectedIndexChanged);
            // 
            // mfTimeTable
            // 
            this.mfTimeTable.AllowAutoScroll = false;
            this.mfTimeTable.AllowDrop = true;
            this.mfTimeTable.AllowInplaceCreate = false;
            this.mfTimeTable.ContextMenuStrip = this.cmsTimeTable;
            this.mfTimeTable.CurrentTime = new System.DateTime(2008, 4, 18, 15, 33, 21, 729);
            this.mfTimeTable.CurrentView = MindFusion.Scheduling.WinForms.CalendarView.Timetable;
            this.mfTimeTable.CustomDraw = MindFusion.Scheduling.WinForms.CustomDrawElements.TimetableCell;
            this.mfTimeTable.Date = new System.DateTime(2008, 4, 17, 0, 0, 0, 0);
            this.mfTimeTable.DateTimeFormat = ((System.Globalization.DateTimeFormatInfo)(resources.GetObject("mfTimeTable.DateTimeFormat")));
            resources.ApplyResources(this.mfTimeTable, "mfTimeTable");
            this.mfTimeTable.DragItemsOnDisabledAreas = false;
            this.mfTimeTable.EndDate = new System.DateTime(2008, 5, 17, 0, 0, 0, 0);
            this.mfTimeTable.Name = "mfTimeTable";
            this.mfTimeTable.ShowToolTips = true;
            this.mfTimeTable.Theme = MindFusion.Scheduling.WinForms.ThemeType.Blue;
            this.mfTimeTable.TimetableSettings.AllowResizeColumns = MindFusion.Scheduling.WinForms.State.Enabled;
            this.mfTimeTable.TimetableSettings.CellSize = 25;
            this.mfTimeTable.TimetableSettings.CellTime = System.TimeSpan.Parse("01:00:00");
            this.mfTimeTable.TimetableSettings.VisibleColumns = 4;
            this.mfTimeTable.DateClick += new MindFusion.Scheduling.WinForms.ResourceDateEventHandler(this.mfTimeTable_DateClick);
            this.mfTimeTable.ItemClick += new MindFusion.Scheduling.WinForms.ItemMouseEventHandler(this.mfTimeTable_ItemClick);
            this.mfTimeTable.ItemDeleting += new MindFusion.Scheduling.WinForms.ItemConfirmEventHandler(this.mfTimeTable_ItemDeleting);
            this.mfTimeTable.ItemModified += new MindFusion.Scheduling.WinForms.ItemModifiedEventHandler(this.mfTimeTable_ItemModified);
            this.mfTimeTable.Draw += new MindFusion.Scheduling.WinForms.CustomDraw(this.mfTimeTable_Draw);
            this.mfTimeTable.ItemTooltipDisplaying += new MindFusion.Scheduling.WinForms.ItemTooltipEventHandler(this.mfTimeTable_ItemTooltipDisplaying);
            this.mfTimeTable.DragDrop += new System.Windows.Forms.DragEventHandler(this.mfTimeTable_DragDrop);
            this.mfTimeTable.DragEnter += new System.Windows.Forms.DragEventHandler(this.mfTimeTable_DragEnter);
            this.mfTimeTable.DragOver += new System.Windows.Forms.DragEventHandler(this.mfTimeTable_DragOver);
            this.mfTimeTable.DragLeave += new System.EventHandler(this.mfTimeTable_DragLeave);
            // 
            // tsTimeTable
            // 
            this.tsTimeTable.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tsTimeTable.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbtnAddAppointment,
            this.tsbtnEditAppointment,
            this.tsbtnCancelAppointment,
            this.toolStripSeparator2,
            this.tsbtnOverlay,
            this.tsbtnShowCancelled,
            this.toolStripSeparator4,
            this.tsbtnPrint,
            this.tsbtnPreview,
            this.tsbtnReport,
            this.toolStripSeparator5,
            this.tsbtnCompleteAppointment,
            this.tsbtnConfirm});
            resources.ApplyResources(this.tsTimeTable, "tsTimeTable");
            this.tsTimeTable.Name = "tsTimeTable";
            // 
            // tsbtnAddAppointment
            // 
            this.tsbtnAddAppointment.Image = global::ResourceScheduling.Properties.Resources.XPNew;
            resources.ApplyResources(this.tsbtnAddAppointment, "tsbtnAddAppointment");
            this.tsbtnAddAppointment.Name = "tsbtnAddAppointment";
            this.tsbtnAddAppointment.Click += new System.EventHandler(this.tsbtnAddAppointment_Click);
            // 
            // tsbtnEditAppointment
            // 
            this.tsbtnEditAppointment.Image = global::ResourceScheduling.Properties.Resources.XPEdit;
            resources.ApplyResources(this.tsbtnEditAppointment, "tsbtnEditAppointment");
            this.tsbtnEditAppointment.Name = "tsbtnEditAppointment";
            this.tsbtnEditAppointment.Click += new System.EventHandler(this.tsbtnEditAppointment_Click);
            // 
            // tsbtnCancelAppointment
            // 
            this.tsbtnCancelAppointment.Image = global::ResourceScheduling.Properties.Resources.XPDelete;
            resources.ApplyResources(this.tsbtnCancelAppointment, "tsbtnCancelAppointment");
            this.tsbtnCancelAppointment.Name = "tsbtnCancelAppointment";
            this.tsbtnCancelAppointment.Click += new System.EventHandler(this.tsbtnCancelAppointment_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            resources.ApplyResources(this.toolStripSeparator2, "toolStripSeparator2");
            // 
            // tsbtnOverlay
            // 
            resources.ApplyResources(this.tsbtnOverlay, "tsbtnOverlay");
            this.tsbtnOverlay.CheckOnClick = true;
            this.tsbtnOverlay.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.tsbtnOverlay.Name = "tsbtnOverlay";
            this.tsbtnOverlay.Click += new System.EventHandler(this.tsbtnOverlay_Click);
            // 
            // tsbtnShowCancelled
            // 
            resources.ApplyResources(this.tsbtnShowCancelled, "tsbtnShowCancelled");
            this.tsbtnShowCancelled.CheckOnClick = true;
            this.tsbtnShowCancelled.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.tsbtnShowCancelled.Name = "tsbtnShowCancelled";
            this.tsbtnShowCancelled.Click += new System.EventHandler(this.tsbtnShowCancelled_Click);
            // 
            // toolStripSeparator4
            // 
            this.toolStripSeparator4.Name = "toolStripSeparator4";
            resources.ApplyResources(this.toolStripSeparator4, "toolStripSeparator4");
            // 
            // tsbtnPrint
            // 
            this.tsbtnPrint.Image = global::ResourceScheduling.Properties.Resources.XPPrint;
            resources.ApplyResources(this.tsbtnPrint, "tsbtnPrint");
            this.tsbtnPrint.Name = "tsbtnPrint";
            this.tsbtnPrint.Click += new System.EventHandler(this.tsbtnPrint_Click);
            // 
            // tsbtnPreview
            // 
            this.tsbtnPreview.Image = global::ResourceScheduling.Properties.Resources.XPPrint;
            resources.ApplyResources(this.tsbtnPreview, "tsbtnPreview");
            this.tsbtnPreview.Name = "tsbtnPreview";
            this.tsbtnPreview.Click += new System.EventHandler(this.tsbtnPreview_Click);
            // 
            // tsbtnReport
            // 
            this.tsbtnReport.Image = global::ResourceScheduling.Properties.Resources.XPPaperwork;
            resources.ApplyResources(this.tsbtnReport, "tsbtnReport");
            this.tsbtnReport.Name = "tsbtnReport";
            this.tsbtnReport.Click += new System.EventHandler(this.tsbtnReport_Click);
            // 
            // toolStripSeparator5
            // 
            this.toolStripSeparator5.Name = "toolStripSeparator5";
            resources.ApplyResources(this.toolStripSeparator5, "toolStripSeparator5");
            // 
            // tsbtnCompleteAppointment
            // 
            resources.ApplyResources(this.tsbtnCompleteAppointment, "tsbtnCompleteAppointment");
            this.tsbtnCompleteAppointment.Image = global::ResourceScheduling.Properties.Resources.XPApptComplete;
            this.tsbtnCompleteAppointment.Name = "tsbtnCompleteAppointment";
            this.tsbtnCompleteAppointment.Click += new System.EventHandler(this.tsbtnCompleteAppointment_Click);
            // 
            // tsbtnConfirm
            // 
            resources.ApplyResources(this.tsbtnConfirm, "tsbtnConfirm");
            this.tsbtnConfirm.Name = "tsbtnConfirm";
            this.tsbtnConfirm.Click += new System.EventHandler(this.tsbtnConfirm_Click);
            // 
            // splitInstall
            // 
            resources.ApplyResources(this.splitInstall, "splitInstall");
            this.splitInstall.FixedPanel = System.Windows.Forms.FixedPanel.Panel2;
            this.splitInstall.Name = "splitInstall";
            // 
            // splitInstall.Panel1
            // 
            this.splitInstall.Panel1.Controls.Add(this.splitSchedule);
            // 
            // splitInstall.Panel2
            // 
            this.splitInstall.Panel2.Controls.Add(this.tabControl1);
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tabServiceItems);
            this.tabControl1.Controls.Add(this.tabQuoteTasks);
            resources.ApplyResources(this.tabControl1, "tabControl1");
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            // 
            // tabServiceItems
            // 
            this.tabServiceItems.Controls.Add(this.advancedServiceQuoteSearchControl);
            resources.ApplyResources(this.tabServiceItems, "tabServiceItems");
            this.tabServiceItems.Name = "tabServiceItems";
            this.tabServiceItems.UseVisualStyleBackColor = true;
            // 
            // tabQuoteTasks
            // 
            this.tabQuoteTasks.Controls.Add(this.scheduledQuoteTaskSearchControl);
            resources.ApplyResources(this.tabQuoteTasks, "tabQuoteTasks");
            this.tabQuoteTasks.Name = "tabQuoteTasks";
            this.tabQuoteTasks.UseVisualStyleBackColor = true;
            // 
            // advancedServiceQuoteSearchControl
            // 
            resources.ApplyResources(this.advancedServiceQuoteSearchControl, "advancedServiceQuoteSearchControl");
            this.advancedServiceQuoteSearchControl.Name = "advancedServiceQuoteSearchControl";
            // 
            // scheduledQuoteTaskSearchControl
            // 
            resources.ApplyResources(this.scheduledQuoteTaskSearchControl, "scheduledQuoteTaskSearchControl");
            this.scheduledQuoteTaskSearchControl.Name = "scheduledQuoteTaskSearchControl";
            // 
            // chUserCheck
            // 
            this.chUserCheck.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            this.chUserCheck.FillWeight = 20F;
            resources.ApplyResources(this.chUserCheck, "chUserCheck");
            this.chUserCheck.Name = "chUserCheck";
            // 
            // chUserName
            // 
            this.chUserName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.chUserName.DataPropertyName = "Name";
            this.chUserName.FillWeight = 80F;
            resources.ApplyResources(this.chUserName, "chUserName");
            this.chUserName.Name = "chUserName";
            this.chUserName.ReadOnly = true;
            // 
            // chUserID
            // 
            this.chUserID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells;
            this.chUserID.DataPropertyName = "UserID";
            resources.ApplyResources(this.chUserID, "chUserID");
            this.chUserID.Name = "chUserID";
            this.chUserID.ReadOnly = true;
            // 
            // ResourceScheduleControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitInstall);
            this.Name = "ResourceScheduleControl";
            this.cmsTimeTable.ResumeLayout(false);
            this.splitSchedule.Panel1.ResumeLayout(false);
            this.splitSchedule.Panel2.ResumeLayout(false);
            this.splitSchedule.Panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitSchedule)).EndInit();
            this.splitSchedule.ResumeLayout(false);
            this.splitCalendar.Panel1.ResumeLayout(false);
            this.splitCalendar.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitCalendar)).EndInit();
            this.splitCalendar.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.mfMonthRange)).EndInit();
            this.grpResourceGroup.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvUsers)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.mfTimeTable)).EndInit();
            this.tsTimeTable.ResumeLayout(false);
            this.tsTimeTable.PerformLayout();
            this.splitInstall.Panel1.ResumeLayout(false);
            this.splitInstall.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitInstall)).EndInit();
            this.splitInstall.ResumeLayout(false);
            this.tabControl1.ResumeLayout(false);
            this.tabServiceItems.ResumeLayout(false);
            this.tabQuoteTasks.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private MindFusion.Scheduling.WinForms.Calendar mfTimeTable;
        private System.Windows.Forms.SplitContainer splitSchedule;
        private System.Windows.Forms.DataGridView dgvUsers;
        private MindFusion.Scheduling.WinForms.Calendar mfMonthRange;
        private System.Windows.Forms.ComboBox cboResourceGroup;
        private System.Windows.Forms.GroupBox grpResourceGroup;
        private System.Windows.Forms.ContextMenuStrip cmsTimeTable;
        private System.Windows.Forms.ToolStripMenuItem tsmnuAddAppointment;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripMenuItem tsmnuOverlay;
        private System.Windows.Forms.SplitContainer splitCalendar;
        private System.Windows.Forms.ToolStripMenuItem tsmnuCancelAppointment;
        private System.Windows.Forms.ToolStrip tsTimeTable;
        private System.Windows.Forms.ToolStripButton tsbtnAddAppointment;
        private System.Windows.Forms.ToolStripButton tsbtnEditAppointment;
        private System.Windows.Forms.ToolStripButton tsbtnCancelAppointment;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripButton tsbtnPrint;
        private System.Windows.Forms.ToolStripButton tsbtnPreview;
        private System.Windows.Forms.ToolStripButton tsbtnReport;
        private System.Windows.Forms.ToolStripMenuItem tsmnuEditAppointment;
        private System.Windows.Forms.ToolStripMenuItem tsmnuPrint;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
        private System.Windows.Forms.ToolStripMenuItem tsmnuPreview;
        private System.Windows.Forms.ToolStripMenuItem tsmnuReport;
        private System.Windows.Forms.ToolStripButton tsbtnOverlay;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator4;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator5;
        private System.Windows.Forms.ToolStripButton tsbtnCompleteAppointment;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator6;
        private System.Windows.Forms.ToolStripMenuItem tsmnuCompleteAppointment;
        private System.Windows.Forms.ToolStripButton tsbtnShowCancelled;
        private System.Windows.Forms.ToolStripMenuItem tsmnuShowCancelled;
        private System.Windows.Forms.SplitContainer splitInstall;
        private System.Windows.Forms.ToolStripButton tsbtnConfirm;
        private System.Windows.Forms.ToolStripMenuItem tsmnuConfirm;
        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.TabPage tabServiceItems;
        private AdvancedServiceQuoteSearchControl advancedServiceQuoteSearchControl;
        private System.Windows.Forms.TabPage tabQuoteTasks;
        private ScheduledQuoteTaskSearchControl scheduledQuoteTaskSearchControl;
        private System.Windows.Forms.ToolStripMenuItem tsmnuServiceDetails;
        private System.Windows.Forms.DataGridViewCheckBoxColumn chUserCheck;
        private System.Windows.Forms.DataGridViewTextBoxColumn chUserName;
        private System.Windows.Forms.DataGridViewTextBoxColumn chUserID;
        private System.Windows.Forms.CheckBox chkUsers;
    }
}
