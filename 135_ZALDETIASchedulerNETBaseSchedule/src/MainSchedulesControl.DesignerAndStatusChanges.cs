/*
 * Builds the schedules control's layout and handles the actions that change the hold status, plan
 * ship date or completion date of the selected schedule items. The left pane stacks a date filter,
 * a schedule tree and a fixed legend; the right pane shows one status view per tab. Each change
 * handler takes the selected items, reads a starting value from them, and shows a modal dialog
 * when one is needed. After a confirmed change, it calls AbortThreadAll, writes through
 * m_oDataAccess under a wait cursor, and reruns DoSearch to reload the views. Five exception types
 * are caught and shown through ExceptionHandler instead of being rethrown.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.View;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
    public partial class MainSchedulesControl : System.Windows.Forms.UserControl
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.tabSchedules = new System.Windows.Forms.TabControl();
            this.tpPending = new System.Windows.Forms.TabPage();
            this.pendingControl1 = new ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.PendingControl();
            this.tpWIP = new System.Windows.Forms.TabPage();
            this.wipControl1 = new ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.WIPControl();
            this.tpBatched = new System.Windows.Forms.TabPage();
            this.ctlBatch = new ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.BatchControl();
            this.tpComplete = new System.Windows.Forms.TabPage();
            this.completeControl1 = new ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.CompleteControl();
            this.tpAll = new System.Windows.Forms.TabPage();
            this.allControl1 = new ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.AllControl();
            this.comboxBoxTypeDate = new System.Windows.Forms.ComboBox();
            this.dtEndDate = new System.Windows.Forms.DateTimePicker();
            this.dtStartDate = new System.Windows.Forms.DateTimePicker();
            this.tvSchedules = new System.Windows.Forms.TreeView();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.splitScheduleLegend = new System.Windows.Forms.SplitContainer();
            this.grpSchedules = new System.Windows.Forms.GroupBox();
            this.lblYellowExpl = new System.Windows.Forms.Label();
            this.lblYellow = new System.Windows.Forms.Label();
            this.lblBlackExpl = new System.Windows.Forms.Label();
            this.lblBlack = new System.Windows.Forms.Label();
            this.lblBlueExplanation = new System.Windows.Forms.Label();
            this.lblBlue = new System.Windows.Forms.Label();
            this.lblRushRework = new System.Windows.Forms.Label();
            this.lblRework = new System.Windows.Forms.Label();
            this.lblRush = new System.Windows.Forms.Label();
            this.picRushRework = new System.Windows.Forms.PictureBox();
            this.picRework = new System.Windows.Forms.PictureBox();
            this.picRush = new System.Windows.Forms.PictureBox();
            this.toolStripFilters = new System.Windows.Forms.ToolStrip();
            this.btnFind = new System.Windows.Forms.ToolStripButton();
            this.btnRefresh = new System.Windows.Forms.ToolStripButton();
            this.btnLegend = new System.Windows.Forms.ToolStripButton();
            this.grpDateFilter = new System.Windows.Forms.GroupBox();
            this.lblTo = new System.Windows.Forms.Label();
            this.lblFrom = new System.Windows.Forms.Label();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.tabSchedules.SuspendLayout();
            this.tpPending.SuspendLayout();
            this.tpWIP.SuspendLayout();
            this.tpBatched.SuspendLayout();
            this.tpComplete.SuspendLayout();
            this.tpAll.SuspendLayout();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.splitScheduleLegend.Panel1.SuspendLayout();
            this.splitScheduleLegend.Panel2.SuspendLayout();
            this.splitScheduleLegend.SuspendLayout();
            this.grpSchedules.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picRushRework)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.picRework)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.picRush)).BeginInit();
            this.toolStripFilters.SuspendLayout();
            this.grpDateFilter.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabSchedules
            // 
            this.tabSchedules.Controls.Add(this.tpPending);
            this.tabSchedules.Controls.Add(this.tpWIP);
            this.tabSchedules.Controls.Add(this.tpBatched);
            this.tabSchedules.Controls.Add(this.tpComplete);
            this.tabSchedules.Controls.Add(this.tpAll);
            this.tabSchedules.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabSchedules.Location = new System.Drawing.Point(0, 0);
            this.tabSchedules.Name = "tabSchedules";
            this.tabSchedules.SelectedIndex = 0;
            this.tabSchedules.Size = new System.Drawing.Size(761, 640);
            this.tabSchedules.TabIndex = 0;
            this.tabSchedules.SelectedIndexChanged += new System.EventHandler(this.tabSchedules_SelectedIndexChanged);
            // 
            // tpPending
            // 
            this.tpPending.Controls.Add(this.pendingControl1);
            this.tpPending.Location = new System.Drawing.Point(4, 22);
            this.tpPending.Name = "tpPending";
            this.tpPending.Padding = new System.Windows.Forms.Padding(3);
            this.tpPending.Size = new System.Drawing.Size(753, 614);
            this.tpPending.TabIndex = 0;
            this.tpPending.Text = "Pending";
            this.tpPending.UseVisualStyleBackColor = true;
            // 
            // pendingControl1
            // 
            this.pendingControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pendingControl1.Location = new System.Drawing.Point(3, 3);
            this.pendingControl1.Name = "pendingControl1";
            this.pendingControl1.Size = new System.Drawing.Size(747, 608);
            this.pendingControl1.TabIndex = 0;
            this.pendingControl1.ViewType = ZALDETIA.View.ViewTypes.AssemblyToSchedule;
            // 
            // tpWIP
            // 
            this.tpWIP.Controls.Add(this.wipControl1);
            this.tpWIP.Location = new System.Drawing.Point(4, 22);
            this.tpWIP.Name = "tpWIP";
            this.tpWIP.Padding = new System.Windows.Forms.Padding(3);
            this.tpWIP.Size = new System.Drawing.Size(753, 614);
            this.tpWIP.TabIndex = 1;
            this.tpWIP.Text = "WIP";
            this.tpWIP.UseVisualStyleBackColor = true;
            // 
            // wipControl1
            // 
            this.wipControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.wipControl1.Location = new System.Drawing.Point(3, 3);
            this.wipControl1.Name = "wipControl1";
            this.wipControl1.Size = new System.Drawing.Size(747, 608);
            this.wipControl1.TabIndex = 3;
            this.wipControl1.ViewType = ZALDETIA.View.ViewTypes.AssemblyToSchedule;
            // 
            // tpBatched
            // 
            this.tpBatched.Controls.Add(this.ctlBatch);
            this.tpBatched.Location = new System.Drawing.Point(4, 22);
            this.tpBatched.Name = "tpBatched";
            this.tpBatched.Padding = new System.Windows.Forms.Padding(3);
            this.tpBatched.Size = new System.Drawing.Size(753, 614);
            this.tpBatched.TabIndex = 2;
            this.tpBatched.Text = "Batched";
            this.tpBatched.UseVisualStyleBackColor = true;
            // 
            // ctlBatch
            // 
            this.ctlBatch.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ctlBatch.Location = new System.Drawing.Point(3, 3);
            this.ctlBatch.Name = "ctlBatch";
            this.ctlBatch.Size = new System.Drawing.Size(747, 608);
            this.ctlBatch.TabIndex = 6;
            // 
            // tpComplete
            // 
            this.tpComplete.Controls.Add(this.completeControl1);
            this.tpComplete.Location = new System.Drawing.Point(4, 22);
            this.tpComplete.Name = "tpComplete";
            this.tpComplete.Padding = new System.Windows.Forms.Padding(3);
            this.tpComplete.Size = new System.Drawing.Size(753, 614);
            this.tpComplete.TabIndex = 3;
            this.tpComplete.Text = "Complete";
            this.tpComplete.UseVisualStyleBackColor = true;
            // 
            // completeControl1
            // 
            this.completeControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.completeControl1.Location = new System.Drawing.Point(3, 3);
            this.completeControl1.Name = "completeControl1";
            this.completeControl1.Size = new System.Drawing.Size(747, 608);
            this.completeControl1.TabIndex = 4;
            this.completeControl1.ViewType = ZALDETIA.View.ViewTypes.AssemblyToSchedule;
            // 
            // tpAll
            // 
            this.tpAll.Controls.Add(this.allControl1);
            this.tpAll.Location = new System.Drawing.Point(4, 22);
            this.tpAll.Name = "tpAll";
            this.tpAll.Padding = new System.Windows.Forms.Padding(3);
            this.tpAll.Size = new System.Drawing.Size(753, 614);
            this.tpAll.TabIndex = 4;
            this.tpAll.Text = "All";
            this.tpAll.UseVisualStyleBackColor = true;
            // 
            // allControl1
            // 
            this.allControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.allControl1.Location = new System.Drawing.Point(3, 3);
            this.allControl1.Name = "allControl1";
            this.allControl1.Size = new System.Drawing.Size(747, 608);
            this.allControl1.TabIndex = 5;
            this.allControl1.ViewType = ZALDETIA.View.ViewTypes.AssemblyToSchedule;
            // 
            // comboxBoxTypeDate
            // 
            this.comboxBoxTypeDate.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.comboxBoxTypeDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboxBoxTypeDate.Location = new System.Drawing.Point(4, 16);
            this.comboxBoxTypeDate.Name = "comboxBoxTypeDate";
            this.comboxBoxTypeDate.Size = new System.Drawing.Size(204, 21);
            this.comboxBoxTypeDate.TabIndex = 0;
            this.comboxBoxTypeDate.SelectedIndexChanged += new System.EventHandler(this.comboxBoxTypeDate_SelectedIndexChanged);
            // 
            // dtEndDate
            // 
            this.dtEndDate.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.dtEndDate.Enabled = false;
            this.dtEndDate.Location = new System.Drawing.Point(4, 108);
            this.dtEndDate.Name = "dtEndDate";
            this.dtEndDate.Size = new System.Drawing.Size(204, 20);
            this.dtEndDate.TabIndex = 4;
            this.dtEndDate.ValueChanged += new System.EventHandler(this.dtEndDate_ValueChanged);
            // 
            // dtStartDate
            // 
            this.dtStartDate.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.dtStartDate.Enabled = false;
            this.dtStartDate.Location = new System.Drawing.Point(4, 64);
            this.dtStartDate.Name = "dtStartDate";
            this.dtStartDate.Size = new System.Drawing.Size(204, 20);
            this.dtStartDate.TabIndex = 2;
            this.dtStartDate.ValueChanged += new System.EventHandler(this.dtStartDate_ValueChanged);
            // 
            // tvSchedules
            // 
            this.tvSchedules.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tvSchedules.FullRowSelect = true;
            this.tvSchedules.HideSelection = false;
            this.tvSchedules.Location = new System.Drawing.Point(4, 16);
            this.tvSchedules.Name = "tvSchedules";
            this.tvSchedules.Size = new System.Drawing.Size(206, 209);
            this.tvSchedules.TabIndex = 0;
            this.tvSchedules.NodeMouseDoubleClick += new System.Windows.Forms.TreeNodeMouseClickEventHandler(this.tvSchedules_NodeMouseDoubleClick);
            // 
            // splitContainer1
            // 
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.Location = new System.Drawing.Point(0, 0);
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.splitScheduleLegend);
            this.splitContainer1.Panel1.Controls.Add(this.toolStripFilters);
            this.splitContainer1.Panel1.Controls.Add(this.grpDateFilter);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.tabSchedules);
            this.splitContainer1.Size = new System.Drawing.Size(984, 640);
            this.splitContainer1.SplitterDistance = 219;
            this.splitContainer1.TabIndex = 0;
            // 
            // splitScheduleLegend
            // 
            this.splitScheduleLegend.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.splitScheduleLegend.IsSplitterFixed = true;
            this.splitScheduleLegend.Location = new System.Drawing.Point(4, 168);
            this.splitScheduleLegend.Name = "splitScheduleLegend";
            this.splitScheduleLegend.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // splitScheduleLegend.Panel1
            // 
            this.splitScheduleLegend.Panel1.Controls.Add(this.grpSchedules);
            // 
            // splitScheduleLegend.Panel2
            // 
            this.splitScheduleLegend.Panel2.BackColor = System.Drawing.SystemColors.Window;
            this.splitScheduleLegend.Panel2.Controls.Add(this.lblYellowExpl);
            this.splitScheduleLegend.Panel2.Controls.Add(this.lblYellow);
            this.splitScheduleLegend.Panel2.Controls.Add(this.lblBlackExpl);
            this.splitScheduleLegend.Panel2.Controls.Add(this.lblBlack);
            this.splitScheduleLegend.Panel2.Controls.Add(this.lblBlueExplanation);
            this.splitScheduleLegend.Panel2.Controls.Add(this.lblBlue);
            this.splitScheduleLegend.Panel2.Controls.Add(this.lblRushRework);
            this.splitScheduleLegend.Panel2.Controls.Add(this.lblRework);
            this.splitScheduleLegend.Panel2.Controls.Add(this.lblRush);
            this.splitScheduleLegend.Panel2.Controls.Add(this.picRushRework);
            this.splitScheduleLegend.Panel2.Controls.Add(this.picRework);
            this.splitScheduleLegend.Panel2.Controls.Add(this.picRush);
            this.splitScheduleLegend.Size = new System.Drawing.Size(212, 468);
            this.splitScheduleLegend.SplitterDistance = 225;
            this.splitScheduleLegend.TabIndex = 3;
            // 
            // grpSchedules
            // 
            this.grpSchedules.Controls.Add(this.tvSchedules);
            this.grpSchedules.Dock = System.Windows.Forms.DockStyle.Fill;
            this.grpSchedules.Location = new System.Drawing.Point(0, 0);
            this.grpSchedules.Name = "grpSchedules";
            this.grpSchedules.Size = new System.Drawing.Size(212, 225);
            this.grpSchedules.TabIndex = 1;
            this.grpSchedules.TabStop = false;
            this.grpSchedules.Text = "Schedules";
            // 
            // lblYellowExpl
            // 
            this.lblYellowExpl.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblYellowExpl.Location = new System.Drawing.Point(96, 204);
            this.lblYellowExpl.Name = "lblYellowExpl";
            this.lblYellowExpl.Size = new System.Drawing.Size(112, 32);
            this.lblYellowExpl.TabIndex = 12;
            this.lblYellowExpl.Text = "The assembly is on hold";
            // 
            // lblYellow
            // 
            this.lblYellow.BackColor = System.Drawing.Color.Yellow;
            this.lblYellow.Location = new System.Drawing.Point(4, 204);
            this.lblYellow.Name = "lblYellow";
            this.lblYellow.Size = new System.Drawing.Size(80, 32);
            this.lblYellow.TabIndex = 11;
            this.lblYellow.Text = "Yellow highlight";
            // 
            // lblBlackExpl
            // 
            this.lblBlackExpl.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblBlackExpl.Location = new System.Drawing.Point(96, 168);
            this.lblBlackExpl.Name = "lblBlackExpl";
            this.lblBlackExpl.Size = new System.Drawing.Size(112, 32);
            this.lblBlackExpl.TabIndex = 10;
            this.lblBlackExpl.Text = "The assembly has had its start date overriden";
            // 
            // lblBlack
            // 
            this.lblBlack.Location = new System.Drawing.Point(8, 168);
            this.lblBlack.Name = "lblBlack";
            this.lblBlack.Size = new System.Drawing.Size(64, 23);
            this.lblBlack.TabIndex = 9;
            this.lblBlack.Text = "Black font";
            // 
            // lblBlueExplanation
            // 
            this.lblBlueExplanation.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblBlueExplanation.Location = new System.Drawing.Point(96, 120);
            this.lblBlueExplanation.Name = "lblBlueExplanation";
            this.lblBlueExplanation.Size = new System.Drawing.Size(112, 44);
            this.lblBlueExplanation.TabIndex = 8;
            this.lblBlueExplanation.Text = "The assembly has not had its start date overriden";
            // 
            // lblBlue
            // 
            this.lblBlue.ForeColor = System.Drawing.Color.Blue;
            this.lblBlue.Location = new System.Drawing.Point(8, 120);
            this.lblBlue.Name = "lblBlue";
            this.lblBlue.Size = new System.Drawing.Size(56, 23);
            this.lblBlue.TabIndex = 7;
            this.lblBlue.Text = "Blue font";
            // 
            // lblRushRework
            // 
            this.lblRushRework.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblRushRework.Location = new System.Drawing.Point(96, 76);
            this.lblRushRework.Name = "lblRushRework";
            this.lblRushRework.Size = new System.Drawing.Size(112, 40);
            this.lblRushRework.TabIndex = 6;
            this.lblRushRework.Text = "This assembly has been reworked and marked rush";
            // 
            // lblRework
            // 
            this.lblRework.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblRework.Location = new System.Drawing.Point(96, 40);
            this.lblRework.Name = "lblRework";
            this.lblRework.Size = new System.Drawing.Size(112, 32);
            this.lblRework.TabIndex = 4;
            this.lblRework.Text = "This assembly has been reworked";
            // 
            // lblRush
            // 
            this.lblRush.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblRush.Location = new System.Drawing.Point(96, 4);
            this.lblRush.Name = "lblRush";
            this.lblRush.Size = new System.Drawing.Size(112, 28);
            this.lblRush.TabIndex = 2;
            this.lblRush.Text = "This order has been marked rush";
            // 
            // picRushRework
            // 
            this.picRushRework.Image = ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.Properties.Resources.XPRushRework;
            this.picRushRework.Location = new System.Drawing.Point(8, 76);
            this.picRushRework.Name = "picRushRework";
            this.picRushRework.Size = new System.Drawing.Size(32, 32);
            this.picRushRework.TabIndex = 5;
            this.picRushRework.TabStop = false;
            // 
            // picRework
            // 
            this.picRework.Image = ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.Properties.Resources.XPRework1;
            this.picRework.Location = new System.Drawing.Point(8, 40);
            this.picRework.Name = "picRework";
            this.picRework.Size = new System.Drawing.Size(32, 32);
            this.picRework.TabIndex = 3;
            this.picRework.TabStop = false;
            // 
            // picRush
            // 
            this.picRush.Image = ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.Properties.Resources.XPRush;
            this.picRush.Location = new System.Drawing.Point(8, 4);
            this.picRush.Name = "picRush";
            this.picRush.Size = new System.Drawing.Size(32, 32);
            this.picRush.TabIndex = 1;
            this.picRush.TabStop = false;
            // 
            // toolStripFilters
            // 
            this.toolStripFilters.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripFilters.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnFind,
            this.btnRefresh,
            this.btnLegend});
            this.toolStripFilters.Location = new System.Drawing.Point(0, 0);
            this.toolStripFilters.Name = "toolStripFilters";
            this.toolStripFilters.Size = new System.Drawing.Size(219, 25);
            this.toolStripFilters.Stretch = true;
            this.toolStripFilters.TabIndex = 2;
            // 
            // btnFind
            // 
            this.btnFind.Image = ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.Properties.Resources.XPSearch;
            this.btnFind.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnFind.Name = "btnFind";
            this.btnFind.Size = new System.Drawing.Size(60, 22);
            this.btnFind.Text = "Search";
            this.btnFind.ToolTipText = "Search based on the date filter and selected schedule";
            this.btnFind.Click += new System.EventHandler(this.btnFind_Click);
            // 
            // btnRefresh
            // 
            this.btnRefresh.Image = ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.Properties.Resources.XPRefresh;
            this.btnRefresh.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new System.Drawing.Size(65, 22);
            this.btnRefresh.Text = "Refresh";
            this.btnRefresh.ToolTipText = "Refresh the schedules list";
            this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
            // 
            // btnLegend
            // 
            this.btnLegend.Image = ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.Properties.Resources.XPHelp;
            this.btnLegend.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnLegend.Name = "btnLegend";
            this.btnLegend.Size = new System.Drawing.Size(62, 22);
            this.btnLegend.Text = "Legend";
            this.btnLegend.ToolTipText = "Show/hide the legend";
            this.btnLegend.Click += new System.EventHandler(this.btnLegend_Click);
            // 
            // grpDateFilter
            // 
            this.grpDateFilter.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.grpDateFilter.Controls.Add(this.lblTo);
            this.grpDateFilter.Controls.Add(this.lblFrom);
            this.grpDateFilter.Controls.Add(this.dtEndDate);
            this.grpDateFilter.Controls.Add(this.comboxBoxTypeDate);
            this.grpDateFilter.Controls.Add(this.dtStartDate);
            this.grpDateFilter.Location = new System.Drawing.Point(4, 28);
            this.grpDateFilter.Name = "grpDateFilter";
            this.grpDateFilter.Size = new System.Drawing.Size(212, 136);
            this.grpDateFilter.TabIndex = 0;
            this.grpDateFilter.TabStop = false;
            this.grpDateFilter.Text = "Date Filter";
            // 
            // lblTo
            // 
            this.lblTo.AutoSize = true;
            this.lblTo.Location = new System.Drawing.Point(4, 88);
            this.lblTo.Name = "lblTo";
            this.lblTo.Size = new System.Drawing.Size(23, 13);
            this.lblTo.TabIndex = 3;
            this.lblTo.Text = "To:";
            // 
            // lblFrom
            // 
            this.lblFrom.AutoSize = true;
            this.lblFrom.Location = new System.Drawing.Point(4, 44);
            this.lblFrom.Name = "lblFrom";
            this.lblFrom.Size = new System.Drawing.Size(33, 13);
            this.lblFrom.TabIndex = 1;
            this.lblFrom.Text = "From:";
            // 
            // MainSchedulesControl
            // 
            this.Controls.Add(this.splitContainer1);
            this.Name = "MainSchedulesControl";
            this.Size = new System.Drawing.Size(984, 640);
            this.tabSchedules.ResumeLayout(false);
            this.tpPending.ResumeLayout(false);
            this.tpWIP.ResumeLayout(false);
            this.tpBatched.ResumeLayout(false);
            this.tpComplete.ResumeLayout(false);
            this.tpAll.ResumeLayout(false);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel1.PerformLayout();
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            this.splitScheduleLegend.Panel1.ResumeLayout(false);
            this.splitScheduleLegend.Panel2.ResumeLayout(false);
            this.splitScheduleLegend.ResumeLayout(false);
            this.grpSchedules.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.picRushRework)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.picRework)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.picRush)).EndInit();
            this.toolStripFilters.ResumeLayout(false);
            this.toolStripFilters.PerformLayout();
            this.grpDateFilter.ResumeLayout(false);
            this.grpDateFilter.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.GroupBox grpDateFilter;
        private System.Windows.Forms.Label lblTo;
        private System.Windows.Forms.Label lblFrom;
        private System.Windows.Forms.GroupBox grpSchedules;
        private System.Windows.Forms.TreeView tvSchedules;
        /// <summary>
        /// Its selection is handled by comboxBoxTypeDate_SelectedIndexChanged; both date pickers
        /// below start disabled, so their enabled state is changed only outside this layout code.
        /// </summary>
        private System.Windows.Forms.ComboBox comboxBoxTypeDate;
        private System.Windows.Forms.DateTimePicker dtStartDate;
        private System.Windows.Forms.DateTimePicker dtEndDate;
        /// <summary>
        /// The tabs are added in the order Pending, WIP, Batched, Complete, All, which gives
        /// SelectedIndex values 0 to 4 as seen by tabSchedules_SelectedIndexChanged.
        /// </summary>
        private System.Windows.Forms.TabControl tabSchedules;
        private System.Windows.Forms.TabPage tpPending;
        private System.Windows.Forms.TabPage tpWIP;
        private System.Windows.Forms.TabPage tpBatched;
        private System.Windows.Forms.TabPage tpComplete;
        private PendingControl pendingControl1;
        private WIPControl wipControl1;
        private CompleteControl completeControl1;
        private System.Windows.Forms.TabPage tpAll;
        private AllControl allControl1;
        private System.Windows.Forms.SplitContainer splitContainer1;
        /// <summary>
        /// Horizontal split with a fixed splitter: Panel1 holds the schedule tree and Panel2 holds
        /// the legend of icons, font colours and highlights.
        /// </summary>
        private System.Windows.Forms.SplitContainer splitScheduleLegend;
        private System.Windows.Forms.Label lblRushRework;
        private System.Windows.Forms.PictureBox picRushRework;
        private System.Windows.Forms.Label lblRework;
        private System.Windows.Forms.PictureBox picRework;
        private System.Windows.Forms.Label lblRush;
        private System.Windows.Forms.PictureBox picRush;
        private System.Windows.Forms.ToolStrip toolStripFilters;
        private System.Windows.Forms.ToolStripButton btnFind;
        private System.Windows.Forms.ToolStripButton btnRefresh;
        private System.Windows.Forms.ToolStripButton btnLegend;
        private System.Windows.Forms.Label lblYellowExpl;
        private System.Windows.Forms.Label lblYellow;
        private System.Windows.Forms.Label lblBlackExpl;
        private System.Windows.Forms.Label lblBlack;
        private System.Windows.Forms.Label lblBlueExplanation;
        private System.Windows.Forms.Label lblBlue;
        private System.Windows.Forms.ToolTip toolTip1;
        /// <summary>
        /// Unlike the four other tab controls, this one gets no ViewType in InitializeComponent.
        /// </summary>
        private BatchControl ctlBatch;

        /// <summary>
        /// Forwards SetFocusItems to the control of the view being shown. m_bShowAll takes
        /// precedence over the status; a status other than the three listed makes no call.
        /// </summary>
        private void SetFocusItems()
        {
            if (m_bShowAll)
                allControl1.SetFocusItems();
            else
            {
                switch (m_eCurrentStatusView)
                {
                    case AssemblyStatus.Pending:
                        pendingControl1.SetFocusItems();
                        break;

                    case AssemblyStatus.WIP:
                        wipControl1.SetFocusItems();
                        break;
                       
                    case AssemblyStatus.Complete:
                        completeControl1.SetFocusItems();
                        break;
                }
            }
        }

        /// <summary>
        /// Sets or releases hold on the given items; bHold true opens a comment dialog first, false
        /// releases at once. The foreach casts every element to IViewTag.
        /// </summary>
        protected void OnChangeToHold(ArrayList items, bool bHold)
        {
            try
            {
                string strComment = string.Empty;

                // Prefills the comment from the first assembly-to-schedule or work order tag with
                // a non-blank hold comment. For example, items with comments "" then "awaiting
                // parts" give "awaiting parts"; other tag types are skipped.
                foreach (IViewTag oItem in items)
                {
                    if (oItem is ZALDETIA.View.AssemblyToScheduleViewTag
                       || oItem is ZALDETIA.View.WorkOrderViewTag)
                    {
                        //only grab the first instance where a comment is non-empty
                        if (oItem.CommentHold.Trim().Length > 0)
                        {
                            strComment = oItem.CommentHold;
                            break;
                        }
                    }
                }

                //if we're holding, need to show something.
                if (bHold)
                {
                    // The edited comment is read back even when the dialog is cancelled, but it is
                    // only stored on OK.
                    using (FormComment oForm = new FormComment(strComment))
                    {
                        DialogResult oDR = oForm.ShowDialog(this);

                        strComment = oForm.Comment;
                        oForm.Close();
                        oForm.Dispose();

                        // Repaints the control after the dialog closes, before the blocking update
                        // starts.
                        this.Refresh();

                        if (oDR == DialogResult.OK)
                        {
                            // The sequence is AbortThreadAll, wait cursor, write, DoSearch to
                            // reload the results, then default cursor; the release branch below
                            // follows the same sequence.
                            AbortThreadAll();
                            this.Cursor = Cursors.WaitCursor;

                            m_oDataAccess.UpdateStatusToHold(items, strComment, bHold);

                            DoSearch();
                            this.Cursor = Cursors.Default;
                        }
                    }
                }
                //otherwise just do it as those items are being released.
                else
                {
                    // Release needs no dialog: the prefilled comment is passed unchanged with
                    // bHold false.
                    AbortThreadAll();
                    this.Cursor = Cursors.WaitCursor;

                    m_oDataAccess.UpdateStatusToHold(items, strComment, bHold);

                    DoSearch();
                    this.Cursor = Cursors.Default;
                }
            }
            catch (ViewNotReadyException oViewEx)
            {
                ExceptionHandler.ShowException(oViewEx);
            }
            catch (UserNotPermittedException oPermEx)
            {
                ExceptionHandler.ShowException(oPermEx);
            }
            catch (LockViolationException oLockEx)
            {
                ExceptionHandler.ShowException(oLockEx);
            }
            catch (NetworkException oNetEx)
            {
                ExceptionHandler.ShowException(oNetEx);
            }
            catch (GeneralException oEx)
            {
                ExceptionHandler.ShowException(oEx);
            }

        }

        /// <summary>
        /// Changes the plan ship date of the given items through a dialog prefilled from the first
        /// item; oDateTime is not read here.
        /// </summary>
        protected void OnChangePlanShipDate(ArrayList items, DateTime oDateTime)
        {
            try
            {

                // With an empty list the dialog opens on DateTime.MinValue, and no lookup is made.
                DateTime oCompletionDate = DateTime.MinValue;

                //get the completion date
                if (items.Count > 0)
                {
                    //just use the first one.
                    IViewTag oVT = (IViewTag)items[0];

                    string strSequenceID = Guid.Empty.ToString();
                    // Type 2 is passed for assembly-to-schedule and assembly-to-workcenter tags,
                    // otherwise 1. For example, a first item that is an
                    // AssemblyToWorkcenterViewTag looks up its sequence ID with type 2.
                    byte bType = 1;  //assumption here that we're working at work center level
                    if (oVT is AssemblyToScheduleViewTag ||
                       oVT is AssemblyToWorkcenterViewTag)
                    {
                        bType = 2;
                    }

                    strSequenceID = oVT.SequenceID;

                    oCompletionDate = m_oDataAccess.GetDateValueFromData(strSequenceID, bType, FilterTypeDateSchedule.PlanShipDate);
                }

                // The true flag and the communication setting are passed to the dialog, which
                // supplies the date and notes used below.
                using (FormChangeCompletion oForm = new FormChangeCompletion(this.ParentForm.Icon, oCompletionDate, true,
                    m_oConfig.SendShipDateCommunication))
                {

                    oForm.SetText = "New plan ship date";

                    DialogResult oDR = oForm.ShowDialog(this);

                    if (oDR == DialogResult.OK)
                    {
                        this.Refresh();
                        AbortThreadAll();
                        this.Cursor = Cursors.WaitCursor;

                        //send the shipping schedule changed communications
                        if (m_oConfig.SendShipDateCommunication)
                        {
                            // create a workorderlist containing the workorders at hand
                            WorkOrderList oAffectedOrders = new WorkOrderList();

                            // A new WorkOrder carrying only its ID is built for each selected
                            // item; int.Parse requires every WorkOrderID to be a decimal integer
                            // string.
                            WorkOrder oWO = null;
                            foreach (IViewTag oVT in items)
                            {
                                oWO = new WorkOrder();
                                oWO.WorkOrderID = int.Parse(oVT.WorkOrderID);
                                oAffectedOrders.Add(oWO);
                            }
                            // Only the orders the data layer reports as having a changed plan ship
                            // date, checked against the new date, are queued with the dialog's
                            // notes. This happens before the new date is saved.
                            WorkOrderList oShipDateOrders = m_oDataAccess.GetWorkOrdersWithChangedShipDate(oAffectedOrders, oForm.CompletionDate,
                                (int)ShipDateCheckTypes.WorkOrderPlanShipDate);

                            m_oDataAccess.SendWorkOrdersToShipDateComQueue(oShipDateOrders, oForm.CommunicationNotes);
                        }
                        //save the new value to the unserlying properties
                        m_oDataAccess.UpdateDateValueFromData(items, m_eCurrentViewType, oForm.CompletionDate, FilterTypeDateSchedule.PlanShipDate,
                            oForm.CommunicationNotes);

                        // Reloads the views after the new date and notes are written for the
                        // current view type.
                        DoSearch();
                        this.Cursor = Cursors.Default;
                    }
                }
            }
            catch (ViewNotReadyException oViewEx)
            {
                ExceptionHandler.ShowException(oViewEx);
            }
            catch (UserNotPermittedException oPermEx)
            {
                ExceptionHandler.ShowException(oPermEx);
            }
            catch (LockViolationException oLockEx)
            {
                ExceptionHandler.ShowException(oLockEx);
            }
            catch (NetworkException oNetEx)
            {
                ExceptionHandler.ShowException(oNetEx);
            }
            catch (GeneralException oEx)
            {
                ExceptionHandler.ShowException(oEx);
            }

        }

        /// <summary>
        /// Changes the completion date and recalculates start dates of the given items through a
        /// dialog; the completionDate parameter is not read.
        /// </summary>
        private void OnChangeCompletion(ArrayList items, DateTime completionDate)
        {
            try
            {

                DateTime oCompletionDate = DateTime.MinValue;
                List<string> aryIDs = new List<string>();

                bool bShipDate = false;

                //get the completion date
                if (items.Count > 0)
                {
                    //just use the first one.
                    IViewTag oVT = (IViewTag)items[0];

                    string strSequenceID = Guid.Empty.ToString();
                    // Type 2 applies to assembly-to-workcenter and assembly-to-schedule tags,
                    // otherwise 1, for the completion lookup on the first item.
                    byte bType = 1;  //assumption here that we're working at work center level

                    if (oVT is AssemblyToWorkcenterViewTag ||
                       oVT is AssemblyToScheduleViewTag)
                    {
                        bType = 2;
                    }

                    strSequenceID = oVT.SequenceID;

                    // Work order tags contribute their SequenceID and set bShipDate; every other
                    // tag contributes its WorkOrderID. For example, a WorkOrderViewTag with
                    // sequence "S1" followed by an assembly tag for work order "42" gives ["S1",
                    // "42"] with bShipDate true.
                    for (int i = 0; i < items.Count; i++)
                    {
                        IViewTag vt = (IViewTag)items[i];
                        if (vt is WorkOrderViewTag)
                        {
                            (aryIDs).Add(vt.SequenceID);
                            bShipDate = true;
                        }
                        else
                            (aryIDs).Add(vt.WorkOrderID);
                    }
                    oCompletionDate = m_oDataAccess.GetCompletionDate(strSequenceID, bType);
                }

                // The dialog receives the data access, config, app object, collected IDs, items
                // and current master schedule, so it can compute its own results before returning.
                using (FormChangeCompletion oForm = new FormChangeCompletion(this.ParentForm.Icon, oCompletionDate, m_oDataAccess,
                    m_oConfig, m_clsAppObject, aryIDs, items, m_oCurrentMasterSchedule, bShipDate))
                {
                    DialogResult oDR = oForm.ShowDialog(this);

                    if (oDR == DialogResult.OK)
                    {
                        this.Refresh();
                        AbortThreadAll();
                        this.Cursor = Cursors.WaitCursor;

                        // Saves both the new completion date and the dialog's start-date
                        // recalculation choice in a single call.
                        m_oDataAccess.UpdateCompleteDateAndStartDates(items, oForm.CompletionDate, oForm.startDateRecalculation);

                        DoSearch();

                        this.Cursor = Cursors.Default;
                    }
                }

            }
            catch (ViewNotReadyException oViewEx)
            {
                ExceptionHandler.ShowException(oViewEx);
            }
            catch (UserNotPermittedException oPermEx)
            {
                ExceptionHandler.ShowException(oPermEx);
            }
            catch (LockViolationException oLockEx)
            {
                ExceptionHandler.ShowException(oLockEx);
            }
            catch (NetworkException oNetEx)
            {
                ExceptionHandler.ShowException(oNetEx);
            }
            catch (GeneralException oEx)
            {
                ExceptionHandler.ShowException(oEx);
            }
        }
    }
}
