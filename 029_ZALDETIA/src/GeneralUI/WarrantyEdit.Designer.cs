namespace ZALDETIA.GeneralUI
{
    partial class WarrantyEdit
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WarrantyEdit));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            this.chkAllClients = new System.Windows.Forms.CheckBox();
            this.lvwWarranties = new System.Windows.Forms.ListBox();
            this.errorProviderWarranty = new System.Windows.Forms.ErrorProvider(this.components);
            this.gbxDetails = new System.Windows.Forms.GroupBox();
            this.pnlLengths = new System.Windows.Forms.Panel();
            this.gbxLengths = new System.Windows.Forms.GroupBox();
            this.dgvLengths = new System.Windows.Forms.DataGridView();
            this.colID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colLength = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colStartDate = new ZALDETIA.CommonLibrary.CalendarColumn();
            this.colStopDate = new ZALDETIA.CommonLibrary.CalendarColumn();
            this.colStatus = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.lblLengthNote = new System.Windows.Forms.Label();
            this.chkShowExpired = new System.Windows.Forms.CheckBox();
            this.mnuLengths = new System.Windows.Forms.MenuStrip();
            this.tsmiNewLength = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiDeleteLength = new System.Windows.Forms.ToolStripMenuItem();
            this.pnlValues = new System.Windows.Forms.Panel();
            this.txtName = new System.Windows.Forms.TextBox();
            this.lblCode = new System.Windows.Forms.Label();
            this.lblName = new System.Windows.Forms.Label();
            this.txtCode = new System.Windows.Forms.TextBox();
            this.mnuDetails = new System.Windows.Forms.MenuStrip();
            this.tsmiCancel = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiSave = new System.Windows.Forms.ToolStripMenuItem();
            this.gbxWarranties = new System.Windows.Forms.GroupBox();
            this.mnuWarranty = new System.Windows.Forms.MenuStrip();
            this.tsmiNew = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiEdit = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiDeleteWarranty = new System.Windows.Forms.ToolStripMenuItem();
            this.ttpWarranty = new System.Windows.Forms.ToolTip(this.components);
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.btnExit = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.errorProviderWarranty)).BeginInit();
            this.gbxDetails.SuspendLayout();
            this.pnlLengths.SuspendLayout();
            this.gbxLengths.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvLengths)).BeginInit();
            this.mnuLengths.SuspendLayout();
            this.pnlValues.SuspendLayout();
            this.mnuDetails.SuspendLayout();
            this.gbxWarranties.SuspendLayout();
            this.mnuWarranty.SuspendLayout();
            this.pnlButtons.SuspendLayout();
            this.SuspendLayout();
            // 
            // chkAllClients
            // 
            resources.ApplyResources(this.chkAllClients, "chkAllClients");
            this.chkAllClients.Name = "chkAllClients";
            this.ttpWarranty.SetToolTip(this.chkAllClients, resources.GetString("chkAllClients.ToolTip"));
            this.chkAllClients.UseVisualStyleBackColor = true;
            // 
            // lvwWarranties
            // 
            resources.ApplyResources(this.lvwWarranties, "lvwWarranties");
            this.lvwWarranties.Name = "lvwWarranties";
            this.lvwWarranties.SelectedValueChanged += new System.EventHandler(this.lvwWarranties_SelectedValueChanged);
            // 
            // errorProviderWarranty
            // 
            this.errorProviderWarranty.ContainerControl = this;
            // 
            // gbxDetails
            // 
            this.gbxDetails.Controls.Add(this.pnlLengths);
            this.gbxDetails.Controls.Add(this.pnlValues);
            this.gbxDetails.Controls.Add(this.mnuDetails);
            resources.ApplyResources(this.gbxDetails, "gbxDetails");
            this.gbxDetails.Name = "gbxDetails";
            this.gbxDetails.TabStop = false;
            // 
            // pnlLengths
            // 
            this.pnlLengths.Controls.Add(this.gbxLengths);
            resources.ApplyResources(this.pnlLengths, "pnlLengths");
            this.pnlLengths.Name = "pnlLengths";
            // 
            // gbxLengths
            // 
            resources.ApplyResources(this.gbxLengths, "gbxLengths");
            this.gbxLengths.Controls.Add(this.dgvLengths);
            this.gbxLengths.Controls.Add(this.lblLengthNote);
            this.gbxLengths.Controls.Add(this.chkShowExpired);
            this.gbxLengths.Controls.Add(this.mnuLengths);
            this.gbxLengths.Name = "gbxLengths";
            this.gbxLengths.TabStop = false;
            // 
            // dgvLengths
            // 
            this.dgvLengths.AllowUserToAddRows = false;
            this.dgvLengths.AllowUserToDeleteRows = false;
            this.dgvLengths.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvLengths.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colID,
            this.colLength,
            this.colStartDate,
            this.colStopDate,
            this.colStatus});
            resources.ApplyResources(this.dgvLengths, "dgvLengths");
            this.dgvLengths.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.dgvLengths.MultiSelect = false;
            this.dgvLengths.Name = "dgvLengths";
            this.dgvLengths.CellBeginEdit += new System.Windows.Forms.DataGridViewCellCancelEventHandler(this.dgvLengths_CellBeginEdit);
            this.dgvLengths.CellValidating += new System.Windows.Forms.DataGridViewCellValidatingEventHandler(this.dgvLengths_CellValidating);
            this.dgvLengths.CellEndEdit += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvLengths_CellEndEdit);
            this.dgvLengths.CellEnter += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvLengths_CellEnter);
            this.dgvLengths.RowHeaderMouseClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dgvLengths_RowHeaderMouseClick);
            // 
            // colID
            // 
            resources.ApplyResources(this.colID, "colID");
            this.colID.Name = "colID";
            this.colID.ReadOnly = true;
            this.colID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // colLength
            // 
            dataGridViewCellStyle1.Format = "N0";
            dataGridViewCellStyle1.NullValue = "0";
            this.colLength.DefaultCellStyle = dataGridViewCellStyle1;
            resources.ApplyResources(this.colLength, "colLength");
            this.colLength.Name = "colLength";
            this.colLength.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // colStartDate
            // 
            resources.ApplyResources(this.colStartDate, "colStartDate");
            this.colStartDate.MaxDate = new System.DateTime(9999, 12, 31, 23, 59, 59, 999);
            this.colStartDate.MinDate = new System.DateTime(((long)(0)));
            this.colStartDate.Name = "colStartDate";
            this.colStartDate.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.colStartDate.ShowCheckbox = false;
            // 
            // colStopDate
            // 
            resources.ApplyResources(this.colStopDate, "colStopDate");
            this.colStopDate.MaxDate = new System.DateTime(9999, 12, 31, 23, 59, 59, 999);
            this.colStopDate.MinDate = new System.DateTime(((long)(0)));
            this.colStopDate.Name = "colStopDate";
            this.colStopDate.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.colStopDate.ShowCheckbox = false;
            // 
            // colStatus
            // 
            resources.ApplyResources(this.colStatus, "colStatus");
            this.colStatus.Name = "colStatus";
            this.colStatus.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // lblLengthNote
            // 
            resources.ApplyResources(this.lblLengthNote, "lblLengthNote");
            this.lblLengthNote.Name = "lblLengthNote";
            // 
            // chkShowExpired
            // 
            resources.ApplyResources(this.chkShowExpired, "chkShowExpired");
            this.chkShowExpired.Name = "chkShowExpired";
            this.ttpWarranty.SetToolTip(this.chkShowExpired, resources.GetString("chkShowExpired.ToolTip"));
            this.chkShowExpired.UseVisualStyleBackColor = true;
            this.chkShowExpired.CheckedChanged += new System.EventHandler(this.chkShowExpired_CheckedChanged);
            // 
            // mnuLengths
            // 
            this.mnuLengths.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiNewLength,
            this.tsmiDeleteLength});
            resources.ApplyResources(this.mnuLengths, "mnuLengths");
            this.mnuLengths.Name = "mnuLengths";
            // 
            // tsmiNewLength
            // 
            resources.ApplyResources(this.tsmiNewLength, "tsmiNewLength");
            this.tsmiNewLength.Name = "tsmiNewLength";
            this.tsmiNewLength.Click += new System.EventHandler(this.tsmiNewLength_Click);
            // 
            // tsmiDeleteLength
            // 
            resources.ApplyResources(this.tsmiDeleteLength, "tsmiDeleteLength");
            this.tsmiDeleteLength.Name = "tsmiDeleteLength";
            this.tsmiDeleteLength.Click += new System.EventHandler(this.tsmiDeleteLength_Click);
            // 
            // pnlValues
            // 
            this.pnlValues.Controls.Add(this.txtName);
            this.pnlValues.Controls.Add(this.lblCode);
            this.pnlValues.Controls.Add(this.chkAllClients);
            this.pnlValues.Controls.Add(this.lblName);
            this.pnlValues.Controls.Add(this.txtCode);
            resources.ApplyResources(this.pnlValues, "pnlValues");
            this.pnlValues.Name = "pnlValues";
            // 
            // txtName
            // 
            resources.ApplyResources(this.txtName, "txtName");
            this.txtName.Name = "txtName";
            this.ttpWarranty.SetToolTip(this.txtName, resources.GetString("txtName.ToolTip"));
            // 
            // lblCode
            // 
            resources.ApplyResources(this.lblCode, "lblCode");
            this.lblCode.Name = "lblCode";
            // 
            // lblName
            // 
            resources.ApplyResources(this.lblName, "lblName");
            this.lblName.Name = "lblName";
            // 
            // txtCode
            // 
            resources.ApplyResources(this.txtCode, "txtCode");
            this.txtCode.Name = "txtCode";
            this.ttpWarranty.SetToolTip(this.txtCode, resources.GetString("txtCode.ToolTip"));
            // 
            // mnuDetails
            // 
            this.mnuDetails.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiCancel,
            this.tsmiSave});
            resources.ApplyResources(this.mnuDetails, "mnuDetails");
            this.mnuDetails.Name = "mnuDetails";
            // 
            // tsmiCancel
            // 
            resources.ApplyResources(this.tsmiCancel, "tsmiCancel");
            this.tsmiCancel.Name = "tsmiCancel";
            this.tsmiCancel.Click += new System.EventHandler(this.tsmiCancel_Click);
            // 
            // tsmiSave
            // 
            resources.ApplyResources(this.tsmiSave, "tsmiSave");
            this.tsmiSave.Name = "tsmiSave";
            this.tsmiSave.Click += new System.EventHandler(this.tsmiSave_Click);
            // 
            // gbxWarranties
            // 
            this.gbxWarranties.Controls.Add(this.lvwWarranties);
            this.gbxWarranties.Controls.Add(this.mnuWarranty);
            resources.ApplyResources(this.gbxWarranties, "gbxWarranties");
            this.gbxWarranties.Name = "gbxWarranties";
            this.gbxWarranties.TabStop = false;
            // 
            // mnuWarranty
            // 
            this.mnuWarranty.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiNew,
            this.tsmiEdit,
            this.tsmiDeleteWarranty});
            resources.ApplyResources(this.mnuWarranty, "mnuWarranty");
            this.mnuWarranty.Name = "mnuWarranty";
            // 
            // tsmiNew
            // 
            resources.ApplyResources(this.tsmiNew, "tsmiNew");
            this.tsmiNew.Name = "tsmiNew";
            this.tsmiNew.Click += new System.EventHandler(this.tsmiNew_Click);
            // 
            // tsmiEdit
            // 
            resources.ApplyResources(this.tsmiEdit, "tsmiEdit");
            this.tsmiEdit.Name = "tsmiEdit";
            this.tsmiEdit.Click += new System.EventHandler(this.tsmiEdit_Click);
            // 
            // tsmiDeleteWarranty
            // 
            resources.ApplyResources(this.tsmiDeleteWarranty, "tsmiDeleteWarranty");
            this.tsmiDeleteWarranty.Name = "tsmiDeleteWarranty";
            this.tsmiDeleteWarranty.Click += new System.EventHandler(this.tsmiDeleteWarranty_Click);
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.btnExit);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // btnExit
            // 
            resources.ApplyResources(this.btnExit, "btnExit");
            this.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnExit.Name = "btnExit";
            this.btnExit.UseVisualStyleBackColor = true;
            // 
            // WarrantyEdit
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnExit;
            this.Controls.Add(this.gbxDetails);
            this.Controls.Add(this.gbxWarranties);
            this.Controls.Add(this.pnlButtons);
            this.MainMenuStrip = this.mnuLengths;
            this.MinimizeBox = false;
            this.Name = "WarrantyEdit";
            this.Load += new System.EventHandler(this.WarrantyEdit_Load);
            ((System.ComponentModel.ISupportInitialize)(this.errorProviderWarranty)).EndInit();
            this.gbxDetails.ResumeLayout(false);
            this.gbxDetails.PerformLayout();
            this.pnlLengths.ResumeLayout(false);
            this.gbxLengths.ResumeLayout(false);
            this.gbxLengths.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvLengths)).EndInit();
            this.mnuLengths.ResumeLayout(false);
            this.mnuLengths.PerformLayout();
            this.pnlValues.ResumeLayout(false);
            this.pnlValues.PerformLayout();
            this.mnuDetails.ResumeLayout(false);
            this.mnuDetails.PerformLayout();
            this.gbxWarranties.ResumeLayout(false);
            this.gbxWarranties.PerformLayout();
            this.mnuWarranty.ResumeLayout(false);
            this.mnuWarranty.PerformLayout();
            this.pnlButtons.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.CheckBox chkAllClients;
        private System.Windows.Forms.ToolTip ttpWarranty;
        private System.Windows.Forms.ListBox lvwWarranties;
        private System.Windows.Forms.ErrorProvider errorProviderWarranty;
        private System.Windows.Forms.GroupBox gbxDetails;
        private System.Windows.Forms.TextBox txtCode;
        private System.Windows.Forms.Label lblCode;
        private System.Windows.Forms.TextBox txtName;
        private System.Windows.Forms.Label lblName;
        private System.Windows.Forms.GroupBox gbxWarranties;
        private System.Windows.Forms.Panel pnlLengths;
        private System.Windows.Forms.Panel pnlValues;
        private System.Windows.Forms.GroupBox gbxLengths;
        private System.Windows.Forms.DataGridView dgvLengths;
        private System.Windows.Forms.MenuStrip mnuWarranty;
        private System.Windows.Forms.ToolStripMenuItem tsmiNew;
        private System.Windows.Forms.ToolStripMenuItem tsmiEdit;
        private System.Windows.Forms.Panel pnlButtons;
        private System.Windows.Forms.Button btnExit;
        private System.Windows.Forms.MenuStrip mnuLengths;
        private System.Windows.Forms.ToolStripMenuItem tsmiNewLength;
        private System.Windows.Forms.ToolStripMenuItem tsmiDeleteLength;
        private System.Windows.Forms.MenuStrip mnuDetails;
        private System.Windows.Forms.ToolStripMenuItem tsmiCancel;
        private System.Windows.Forms.ToolStripMenuItem tsmiSave;
        private System.Windows.Forms.ToolStripMenuItem tsmiDeleteWarranty;
        private System.Windows.Forms.CheckBox chkShowExpired;
        private System.Windows.Forms.Label lblLengthNote;
        private System.Windows.Forms.DataGridViewTextBoxColumn colID;
        private System.Windows.Forms.DataGridViewTextBoxColumn colLength;
        private ZALDETIA.CommonLibrary.CalendarColumn colStartDate;
        private ZALDETIA.CommonLibrary.CalendarColumn colStopDate;
        private System.Windows.Forms.DataGridViewCheckBoxColumn colStatus;
    }
}
