namespace ResourceScheduling
{
    partial class ScheduledQuoteTaskSearchControl
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ScheduledQuoteTaskSearchControl));
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.cboServiceType = new System.Windows.Forms.ComboBox();
            this.lblServiceType = new System.Windows.Forms.Label();
            this.tsSearch = new System.Windows.Forms.ToolStrip();
            this.btnSearch = new System.Windows.Forms.ToolStripButton();
            this.lblResultsDirty = new System.Windows.Forms.ToolStripLabel();
            this.grpAppointmentDate = new System.Windows.Forms.GroupBox();
            this.lblApptDateFrom = new System.Windows.Forms.Label();
            this.lblApptDateTo = new System.Windows.Forms.Label();
            this.dtpAppointmentDateFrom = new System.Windows.Forms.DateTimePicker();
            this.dtpAppointmentDateTo = new System.Windows.Forms.DateTimePicker();
            this.cboClientID = new System.Windows.Forms.ComboBox();
            this.cboClientName = new System.Windows.Forms.ComboBox();
            this.cboTaskStatus = new System.Windows.Forms.ComboBox();
            this.lblStatus = new System.Windows.Forms.Label();
            this.lblClientID = new System.Windows.Forms.Label();
            this.lblClientName = new System.Windows.Forms.Label();
            this.dgvSearchResults = new System.Windows.Forms.DataGridView();
            this.tsSearchResults = new System.Windows.Forms.ToolStrip();
            this.tsbtnConfirm = new System.Windows.Forms.ToolStripButton();
            this.tsbtnEditServiceDetails = new System.Windows.Forms.ToolStripButton();
            this.tsDDView = new System.Windows.Forms.ToolStripDropDownButton();
            this.tsmnuStandardView = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmnuConfirmationView = new System.Windows.Forms.ToolStripMenuItem();
            this.cmsServiceLines = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsmnuConfirm = new System.Windows.Forms.ToolStripMenuItem();
            this.editDetailsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.tsSearch.SuspendLayout();
            this.grpAppointmentDate.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvSearchResults)).BeginInit();
            this.tsSearchResults.SuspendLayout();
            this.cmsServiceLines.SuspendLayout();
            this.SuspendLayout();
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.cboServiceType);
            this.splitContainer1.Panel1.Controls.Add(this.lblServiceType);
            this.splitContainer1.Panel1.Controls.Add(this.tsSearch);
            this.splitContainer1.Panel1.Controls.Add(this.grpAppointmentDate);
            this.splitContainer1.Panel1.Controls.Add(this.cboClientID);
            this.splitContainer1.Panel1.Controls.Add(this.cboClientName);
            this.splitContainer1.Panel1.Controls.Add(this.cboTaskStatus);
            this.splitContainer1.Panel1.Controls.Add(this.lblStatus);
            this.splitContainer1.Panel1.Controls.Add(this.lblClientID);
            this.splitContainer1.Panel1.Controls.Add(this.lblClientName);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.dgvSearchResults);
            this.splitContainer1.Panel2.Controls.Add(this.tsSearchResults);
            // 
            // cboServiceType
            // 
            resources.ApplyResources(this.cboServiceType, "cboServiceType");
            this.cboServiceType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboServiceType.FormattingEnabled = true;
            this.cboServiceType.Name = "cboServiceType";
            // 
            // lblServiceType
            // 
            resources.ApplyResources(this.lblServiceType, "lblServiceType");
            this.lblServiceType.Name = "lblServiceType";
            // 
            // tsSearch
            // 
            this.tsSearch.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tsSearch.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnSearch,
            this.lblResultsDirty});
            resources.ApplyResources(this.tsSearch, "tsSearch");
            this.tsSearch.Name = "tsSearch";
            // 
            // btnSearch
            // 
            this.btnSearch.BackColor = System.Drawing.SystemColors.Control;
            this.btnSearch.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnSearch.Image = global::ResourceScheduling.Properties.Resources.XPSearch;
            resources.ApplyResources(this.btnSearch, "btnSearch");
            this.btnSearch.Name = "btnSearch";
            this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
            // 
            // lblResultsDirty
            // 
            this.lblResultsDirty.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            resources.ApplyResources(this.lblResultsDirty, "lblResultsDirty");
            this.lblResultsDirty.ForeColor = System.Drawing.Color.Red;
            this.lblResultsDirty.Name = "lblResultsDirty";
            // 
            // grpAppointmentDate
            // 
            resources.ApplyResources(this.grpAppointmentDate, "grpAppointmentDate");
            this.grpAppointmentDate.Controls.Add(this.lblApptDateFrom);
            this.grpAppointmentDate.Controls.Add(this.lblApptDateTo);
            this.grpAppointmentDate.Controls.Add(this.dtpAppointmentDateFrom);
            this.grpAppointmentDate.Controls.Add(this.dtpAppointmentDateTo);
            this.grpAppointmentDate.Name = "grpAppointmentDate";
            this.grpAppointmentDate.TabStop = false;
            // 
            // lblApptDateFrom
            // 
            resources.ApplyResources(this.lblApptDateFrom, "lblApptDateFrom");
            this.lblApptDateFrom.Name = "lblApptDateFrom";
            // 
            // lblApptDateTo
            // 
            resources.ApplyResources(this.lblApptDateTo, "lblApptDateTo");
            this.lblApptDateTo.Name = "lblApptDateTo";
            // 
            // dtpAppointmentDateFrom
            // 
            resources.ApplyResources(this.dtpAppointmentDateFrom, "dtpAppointmentDateFrom");
            this.dtpAppointmentDateFrom.Checked = false;
            this.dtpAppointmentDateFrom.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.dtpAppointmentDateFrom.Name = "dtpAppointmentDateFrom";
            this.dtpAppointmentDateFrom.ShowCheckBox = true;
            // 
            // dtpAppointmentDateTo
            // 
            resources.ApplyResources(this.dtpAppointmentDateTo, "dtpAppointmentDateTo");
            this.dtpAppointmentDateTo.Checked = false;
            this.dtpAppointmentDateTo.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.dtpAppointmentDateTo.Name = "dtpAppointmentDateTo";
            this.dtpAppointmentDateTo.ShowCheckBox = true;
            // 
            // cboClientID
            // 
            resources.ApplyResources(this.cboClientID, "cboClientID");
            this.cboClientID.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.cboClientID.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.cboClientID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboClientID.FormattingEnabled = true;
            this.cboClientID.Name = "cboClientID";
            // 
            // cboClientName
            // 
            resources.ApplyResources(this.cboClientName, "cboClientName");
            this.cboClientName.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.cboClientName.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.cboClientName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboClientName.FormattingEnabled = true;
            this.cboClientName.Name = "cboClientName";
            // 
            // cboTaskStatus
            // 
            resources.ApplyResources(this.cboTaskStatus, "cboTaskStatus");
            this.cboTaskStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboTaskStatus.FormattingEnabled = true;
            this.cboTaskStatus.Name = "cboTaskStatus";
            // 
            // lblStatus
            // 
            resources.ApplyResources(this.lblStatus, "lblStatus");
            this.lblStatus.Name = "lblStatus";
            // 
            // lblClientID
            // 
            resources.ApplyResources(this.lblClientID, "lblClientID");
            this.lblClientID.Name = "lblClientID";
            // 
            // lblClientName
            // 
            resources.ApplyResources(this.lblClientName, "lblClientName");
            this.lblClientName.Name = "lblClientName";
            // 
            // dgvSearchResults
            // 
            this.dgvSearchResults.AllowUserToAddRows = false;
            this.dgvSearchResults.AllowUserToDeleteRows = false;
            this.dgvSearchResults.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells;
            this.dgvSearchResults.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgvSearchResults.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            this.dgvSearchResults.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            resources.ApplyResources(this.dgvSearchResults, "dgvSearchResults");
            this.dgvSearchResults.GridColor = System.Drawing.SystemColors.Window;
            this.dgvSearchResults.Name = "dgvSearchResults";
            this.dgvSearchResults.ReadOnly = true;
            this.dgvSearchResults.RowHeadersVisible = false;
            this.dgvSearchResults.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvSearchResults.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.dgvSearchResults_CellFormatting);
            this.dgvSearchResults.CellMouseDown += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dgvSearchResults_CellMouseDown);
            this.dgvSearchResults.SelectionChanged += new System.EventHandler(this.dgvSearchResults_SelectionChanged);
            this.dgvSearchResults.DragOver += new System.Windows.Forms.DragEventHandler(this.dgvSearchResults_DragOver);
            this.dgvSearchResults.MouseDown += new System.Windows.Forms.MouseEventHandler(this.dgvSearchResults_MouseDown);
            this.dgvSearchResults.MouseMove += new System.Windows.Forms.MouseEventHandler(this.dgvSearchResults_MouseMove);
            // 
            // tsSearchResults
            // 
            this.tsSearchResults.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tsSearchResults.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbtnConfirm,
            this.tsbtnEditServiceDetails,
            this.tsDDView});
            resources.ApplyResources(this.tsSearchResults, "tsSearchResults");
            this.tsSearchResults.Name = "tsSearchResults";
            // 
            // tsbtnConfirm
            // 
            this.tsbtnConfirm.Image = global::ResourceScheduling.Properties.Resources.XPConfirmation;
            resources.ApplyResources(this.tsbtnConfirm, "tsbtnConfirm");
            this.tsbtnConfirm.Name = "tsbtnConfirm";
            this.tsbtnConfirm.Click += new System.EventHandler(this.tsbtnConfirm_Click);
            // 
            // tsbtnEditServiceDetails
            // 
            this.tsbtnEditServiceDetails.Image = global::ResourceScheduling.Properties.Resources.XPEdit;
            resources.ApplyResources(this.tsbtnEditServiceDetails, "tsbtnEditServiceDetails");
            this.tsbtnEditServiceDetails.Name = "tsbtnEditServiceDetails";
            this.tsbtnEditServiceDetails.Click += new System.EventHandler(this.tsbtnEditServiceDetails_Click);
            // 
            // tsDDView
            // 
            this.tsDDView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.tsDDView.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmnuStandardView,
            this.tsmnuConfirmationView});
            resources.ApplyResources(this.tsDDView, "tsDDView");
            this.tsDDView.Name = "tsDDView";
            // 
            // tsmnuStandardView
            // 
            this.tsmnuStandardView.Checked = true;
            this.tsmnuStandardView.CheckState = System.Windows.Forms.CheckState.Checked;
            this.tsmnuStandardView.Name = "tsmnuStandardView";
            resources.ApplyResources(this.tsmnuStandardView, "tsmnuStandardView");
            this.tsmnuStandardView.Click += new System.EventHandler(this.tsmnuStandardView_Click);
            // 
            // tsmnuConfirmationView
            // 
            this.tsmnuConfirmationView.Name = "tsmnuConfirmationView";
            resources.ApplyResources(this.tsmnuConfirmationView, "tsmnuConfirmationView");
            this.tsmnuConfirmationView.Click += new System.EventHandler(this.tsmnuConfirmationView_Click);
            // 
            // cmsServiceLines
            // 
            this.cmsServiceLines.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmnuConfirm,
            this.editDetailsToolStripMenuItem});
            this.cmsServiceLines.Name = "contextMenuStrip1";
            resources.ApplyResources(this.cmsServiceLines, "cmsServiceLines");
            // 
            // tsmnuConfirm
            // 
            this.tsmnuConfirm.Image = global::ResourceScheduling.Properties.Resources.XPConfirmation;
            this.tsmnuConfirm.Name = "tsmnuConfirm";
            resources.ApplyResources(this.tsmnuConfirm, "tsmnuConfirm");
            this.tsmnuConfirm.Click += new System.EventHandler(this.tsmnuConfirm_Click);
            // 
            // editDetailsToolStripMenuItem
            // 
            this.editDetailsToolStripMenuItem.Image = global::ResourceScheduling.Properties.Resources.XPEdit;
            this.editDetailsToolStripMenuItem.Name = "editDetailsToolStripMenuItem";
            resources.ApplyResources(this.editDetailsToolStripMenuItem, "editDetailsToolStripMenuItem");
            this.editDetailsToolStripMenuItem.Click += new System.EventHandler(this.editDetailsToolStripMenuItem_Click);
            // 
            // ScheduledQuoteTaskSearchControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitContainer1);
            this.Name = "ScheduledQuoteTaskSearchControl";
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel1.PerformLayout();
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.Panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
            this.splitContainer1.ResumeLayout(false);
            this.tsSearch.ResumeLayout(false);
            this.tsSearch.PerformLayout();
            this.grpAppointmentDate.ResumeLayout(false);
            this.grpAppointmentDate.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvSearchResults)).EndInit();
            this.tsSearchResults.ResumeLayout(false);
            this.tsSearchResults.PerformLayout();
            this.cmsServiceLines.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.SplitContainer splitContainer1;
        private System.Windows.Forms.ToolStrip tsSearch;
        private System.Windows.Forms.ToolStripButton btnSearch;
        private System.Windows.Forms.ToolStripLabel lblResultsDirty;
        private System.Windows.Forms.GroupBox grpAppointmentDate;
        private System.Windows.Forms.Label lblApptDateFrom;
        private System.Windows.Forms.Label lblApptDateTo;
        private System.Windows.Forms.DateTimePicker dtpAppointmentDateFrom;
        private System.Windows.Forms.DateTimePicker dtpAppointmentDateTo;
        private System.Windows.Forms.ComboBox cboClientID;
        private System.Windows.Forms.ComboBox cboClientName;
        private System.Windows.Forms.ComboBox cboTaskStatus;
        private System.Windows.Forms.Label lblStatus;
        private System.Windows.Forms.Label lblClientID;
        private System.Windows.Forms.Label lblClientName;
        private System.Windows.Forms.DataGridView dgvSearchResults;
        private System.Windows.Forms.ToolStrip tsSearchResults;
        private System.Windows.Forms.ToolStripButton tsbtnConfirm;
        private System.Windows.Forms.ToolStripButton tsbtnEditServiceDetails;
        private System.Windows.Forms.ToolStripDropDownButton tsDDView;
        private System.Windows.Forms.ToolStripMenuItem tsmnuStandardView;
        private System.Windows.Forms.ToolStripMenuItem tsmnuConfirmationView;
        private System.Windows.Forms.ContextMenuStrip cmsServiceLines;
        private System.Windows.Forms.ToolStripMenuItem tsmnuConfirm;
        private System.Windows.Forms.ToolStripMenuItem editDetailsToolStripMenuItem;
        private System.Windows.Forms.Label lblServiceType;
        private System.Windows.Forms.ComboBox cboServiceType;
    }
}
