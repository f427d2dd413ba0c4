namespace ZALDETIA.GeneralUI
{
    partial class TouchTimePricingSetup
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TouchTimePricingSetup));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
            this.menuStrip = new System.Windows.Forms.MenuStrip();
            this.mnuAdd = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuDelete = new System.Windows.Forms.ToolStripMenuItem();
            this.pnlTouchTimes = new System.Windows.Forms.Panel();
            this.dgvPricing = new System.Windows.Forms.DataGridView();
            this.colType = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.colCrewSize = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.colRate = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colInterval = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colMinCharge = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colMinCutoff = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnClose = new System.Windows.Forms.Button();
            this.ttpTouchTimes = new System.Windows.Forms.ToolTip(this.components);
            this.menuStrip.SuspendLayout();
            this.pnlTouchTimes.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvPricing)).BeginInit();
            this.pnlButtons.SuspendLayout();
            this.SuspendLayout();
            // 
            // menuStrip
            // 
            this.menuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuAdd,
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
            // mnuDelete
            // 
            resources.ApplyResources(this.mnuDelete, "mnuDelete");
            this.mnuDelete.Name = "mnuDelete";
            this.mnuDelete.Click += new System.EventHandler(this.mnuDelete_Click);
            // 
            // pnlTouchTimes
            // 
            this.pnlTouchTimes.Controls.Add(this.dgvPricing);
            resources.ApplyResources(this.pnlTouchTimes, "pnlTouchTimes");
            this.pnlTouchTimes.Name = "pnlTouchTimes";
            // 
            // dgvPricing
            // 
            this.dgvPricing.AllowUserToAddRows = false;
            this.dgvPricing.AllowUserToDeleteRows = false;
            this.dgvPricing.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvPricing.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colType,
            this.colCrewSize,
            this.colRate,
            this.colInterval,
            this.colMinCharge,
            this.colMinCutoff});
            resources.ApplyResources(this.dgvPricing, "dgvPricing");
            this.dgvPricing.MultiSelect = false;
            this.dgvPricing.Name = "dgvPricing";
            this.dgvPricing.CellBeginEdit += new System.Windows.Forms.DataGridViewCellCancelEventHandler(this.dgvPricing_CellBeginEdit);
            this.dgvPricing.CellEndEdit += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvPricing_CellEndEdit);
            this.dgvPricing.CellEnter += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvPricing_CellEnter);
            this.dgvPricing.RowHeaderMouseClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dgvPricing_RowHeaderMouseClick);
            // 
            // colType
            // 
            resources.ApplyResources(this.colType, "colType");
            this.colType.Name = "colType";
            this.colType.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.colType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            // 
            // colCrewSize
            // 
            dataGridViewCellStyle1.Format = "N0";
            dataGridViewCellStyle1.NullValue = "0";
            this.colCrewSize.DefaultCellStyle = dataGridViewCellStyle1;
            resources.ApplyResources(this.colCrewSize, "colCrewSize");
            this.colCrewSize.Name = "colCrewSize";
            this.colCrewSize.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.colCrewSize.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            // 
            // colRate
            // 
            dataGridViewCellStyle2.Format = "C2";
            dataGridViewCellStyle2.NullValue = "0";
            this.colRate.DefaultCellStyle = dataGridViewCellStyle2;
            resources.ApplyResources(this.colRate, "colRate");
            this.colRate.Name = "colRate";
            // 
            // colInterval
            // 
            dataGridViewCellStyle3.Format = "N0";
            dataGridViewCellStyle3.NullValue = "0";
            this.colInterval.DefaultCellStyle = dataGridViewCellStyle3;
            resources.ApplyResources(this.colInterval, "colInterval");
            this.colInterval.Name = "colInterval";
            // 
            // colMinCharge
            // 
            dataGridViewCellStyle4.Format = "N0";
            dataGridViewCellStyle4.NullValue = "0";
            this.colMinCharge.DefaultCellStyle = dataGridViewCellStyle4;
            resources.ApplyResources(this.colMinCharge, "colMinCharge");
            this.colMinCharge.Name = "colMinCharge";
            // 
            // colMinCutoff
            // 
            dataGridViewCellStyle5.Format = "N0";
            dataGridViewCellStyle5.NullValue = "0";
            this.colMinCutoff.DefaultCellStyle = dataGridViewCellStyle5;
            resources.ApplyResources(this.colMinCutoff, "colMinCutoff");
            this.colMinCutoff.Name = "colMinCutoff";
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.btnOK);
            this.pnlButtons.Controls.Add(this.btnClose);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Name = "btnClose";
            this.btnClose.UseVisualStyleBackColor = true;
            // 
            // TouchTimePricingSetup
            // 
            this.AcceptButton = this.btnOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.Controls.Add(this.pnlTouchTimes);
            this.Controls.Add(this.pnlButtons);
            this.Controls.Add(this.menuStrip);
            this.MinimizeBox = false;
            this.Name = "TouchTimePricingSetup";
            this.Load += new System.EventHandler(this.TouchTimePricing_Load);
            this.menuStrip.ResumeLayout(false);
            this.menuStrip.PerformLayout();
            this.pnlTouchTimes.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvPricing)).EndInit();
            this.pnlButtons.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.MenuStrip menuStrip;
        private System.Windows.Forms.ToolStripMenuItem mnuAdd;
        private System.Windows.Forms.ToolStripMenuItem mnuDelete;
        private System.Windows.Forms.Panel pnlTouchTimes;
        private System.Windows.Forms.DataGridView dgvPricing;
        private System.Windows.Forms.Panel pnlButtons;
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.ToolTip ttpTouchTimes;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.DataGridViewComboBoxColumn colType;
        private System.Windows.Forms.DataGridViewComboBoxColumn colCrewSize;
        private System.Windows.Forms.DataGridViewTextBoxColumn colRate;
        private System.Windows.Forms.DataGridViewTextBoxColumn colInterval;
        private System.Windows.Forms.DataGridViewTextBoxColumn colMinCharge;
        private System.Windows.Forms.DataGridViewTextBoxColumn colMinCutoff;
    }
}
