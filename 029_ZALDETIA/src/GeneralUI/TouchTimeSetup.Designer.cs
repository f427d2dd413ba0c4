namespace ZALDETIA.GeneralUI
{
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.GeneralUI.GeneralUIResources;

    partial class TouchTimeSetup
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

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TouchTimeSetup));
            this.btnClose = new System.Windows.Forms.Button();
            this.menuStrip = new System.Windows.Forms.MenuStrip();
            this.mnuAdd = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuEdit = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuDelete = new System.Windows.Forms.ToolStripMenuItem();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.dgvTouchTimes = new System.Windows.Forms.DataGridView();
            this.colID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.pnlTouchTimes = new System.Windows.Forms.Panel();
            this.pnlSelection = new System.Windows.Forms.Panel();
            this.lblCategory = new System.Windows.Forms.Label();
            this.cboTouchTime = new System.Windows.Forms.ComboBox();
            this.menuStrip.SuspendLayout();
            this.pnlButtons.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvTouchTimes)).BeginInit();
            this.pnlTouchTimes.SuspendLayout();
            this.pnlSelection.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Name = "btnClose";
            this.btnClose.UseVisualStyleBackColor = true;
            // 
            // menuStrip
            // 
            this.menuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuAdd,
            this.mnuEdit,
            this.mnuDelete});
            resources.ApplyResources(this.menuStrip, "menuStrip");
            this.menuStrip.Name = "menuStrip";
            // 
            // mnuAdd
            // 
            resources.ApplyResources(this.mnuAdd, "mnuAdd");
            this.mnuAdd.Name = "mnuAdd";
            this.mnuAdd.Click += new System.EventHandler(this.mnuAdd_Click);
            // 
            // mnuEdit
            // 
            resources.ApplyResources(this.mnuEdit, "mnuEdit");
            this.mnuEdit.Name = "mnuEdit";
            this.mnuEdit.Click += new System.EventHandler(this.mnuEdit_Click);
            // 
            // mnuDelete
            // 
            resources.ApplyResources(this.mnuDelete, "mnuDelete");
            this.mnuDelete.Name = "mnuDelete";
            this.mnuDelete.Click += new System.EventHandler(this.mnuDelete_Click);
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.btnClose);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // dgvTouchTimes
            // 
            this.dgvTouchTimes.AllowUserToAddRows = false;
            this.dgvTouchTimes.AllowUserToDeleteRows = false;
            this.dgvTouchTimes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvTouchTimes.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colID});
            resources.ApplyResources(this.dgvTouchTimes, "dgvTouchTimes");
            this.dgvTouchTimes.MultiSelect = false;
            this.dgvTouchTimes.Name = "dgvTouchTimes";
            this.dgvTouchTimes.ReadOnly = true;
            this.dgvTouchTimes.RowHeadersVisible = false;
            this.dgvTouchTimes.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            // 
            // colID
            // 
            this.colID.DataPropertyName = "ID";
            this.colID.Frozen = true;
            resources.ApplyResources(this.colID, "colID");
            this.colID.Name = "colID";
            this.colID.ReadOnly = true;
            // 
            // pnlTouchTimes
            // 
            this.pnlTouchTimes.Controls.Add(this.dgvTouchTimes);
            resources.ApplyResources(this.pnlTouchTimes, "pnlTouchTimes");
            this.pnlTouchTimes.Name = "pnlTouchTimes";
            // 
            // pnlSelection
            // 
            this.pnlSelection.Controls.Add(this.lblCategory);
            this.pnlSelection.Controls.Add(this.cboTouchTime);
            resources.ApplyResources(this.pnlSelection, "pnlSelection");
            this.pnlSelection.Name = "pnlSelection";
            // 
            // lblCategory
            // 
            resources.ApplyResources(this.lblCategory, "lblCategory");
            this.lblCategory.Name = "lblCategory";
            // 
            // cboTouchTime
            // 
            this.cboTouchTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboTouchTime.FormattingEnabled = true;
            resources.ApplyResources(this.cboTouchTime, "cboTouchTime");
            this.cboTouchTime.Name = "cboTouchTime";
            this.cboTouchTime.SelectedIndexChanged += new System.EventHandler(this.cboTouchTime_SelectedIndexChanged);
            // 
            // TouchTimeSetup
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.Controls.Add(this.pnlTouchTimes);
            this.Controls.Add(this.pnlSelection);
            this.Controls.Add(this.menuStrip);
            this.Controls.Add(this.pnlButtons);
            this.MinimizeBox = false;
            this.Name = "TouchTimeSetup";
            this.Load += new System.EventHandler(this.TouchTimeSetup_Load);
            this.menuStrip.ResumeLayout(false);
            this.menuStrip.PerformLayout();
            this.pnlButtons.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvTouchTimes)).EndInit();
            this.pnlTouchTimes.ResumeLayout(false);
            this.pnlSelection.ResumeLayout(false);
            this.pnlSelection.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.MenuStrip menuStrip;
        private System.Windows.Forms.ToolStripMenuItem mnuAdd;
        private System.Windows.Forms.ToolStripMenuItem mnuEdit;
        private System.Windows.Forms.ToolStripMenuItem mnuDelete;
        private System.Windows.Forms.Panel pnlButtons;
        private System.Windows.Forms.DataGridView dgvTouchTimes;
        private System.Windows.Forms.Panel pnlTouchTimes;
        private System.Windows.Forms.Panel pnlSelection;
        private System.Windows.Forms.ComboBox cboTouchTime;
        private System.Windows.Forms.DataGridViewTextBoxColumn colID;
        private System.Windows.Forms.Label lblCategory;
    }
}
