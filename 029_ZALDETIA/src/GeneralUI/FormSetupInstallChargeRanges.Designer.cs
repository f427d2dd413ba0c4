namespace ZALDETIA.GeneralUI {
    partial class FormSetupInstallChargeRanges {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormSetupInstallChargeRanges));
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.toolStripChargeRanges = new System.Windows.Forms.ToolStrip();
            this.tsbAdd = new System.Windows.Forms.ToolStripButton();
            this.tsbDelete = new System.Windows.Forms.ToolStripButton();
            this.pnlChargeName = new System.Windows.Forms.Panel();
            this.lblMessage = new System.Windows.Forms.Label();
            this.lblChargeName = new System.Windows.Forms.Label();
            this.dgvRanges = new System.Windows.Forms.DataGridView();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colMinValue = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colMaxValue = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colDealerPrice = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colCustomerPrice = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.pnlButtons.SuspendLayout();
            this.toolStripChargeRanges.SuspendLayout();
            this.pnlChargeName.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvRanges)).BeginInit();
            this.SuspendLayout();
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.btnAccept);
            this.pnlButtons.Controls.Add(this.btnCancel);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.DialogResult = System.Windows.Forms.DialogResult.OK;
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
            // toolStripChargeRanges
            // 
            this.toolStripChargeRanges.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbAdd,
            this.tsbDelete});
            resources.ApplyResources(this.toolStripChargeRanges, "toolStripChargeRanges");
            this.toolStripChargeRanges.Name = "toolStripChargeRanges";
            // 
            // tsbAdd
            // 
            resources.ApplyResources(this.tsbAdd, "tsbAdd");
            this.tsbAdd.Name = "tsbAdd";
            this.tsbAdd.Click += new System.EventHandler(this.tsbAdd_Click);
            // 
            // tsbDelete
            // 
            resources.ApplyResources(this.tsbDelete, "tsbDelete");
            this.tsbDelete.Name = "tsbDelete";
            this.tsbDelete.Click += new System.EventHandler(this.tsbDelete_Click);
            // 
            // pnlChargeName
            // 
            this.pnlChargeName.Controls.Add(this.lblMessage);
            this.pnlChargeName.Controls.Add(this.lblChargeName);
            resources.ApplyResources(this.pnlChargeName, "pnlChargeName");
            this.pnlChargeName.Name = "pnlChargeName";
            // 
            // lblMessage
            // 
            resources.ApplyResources(this.lblMessage, "lblMessage");
            this.lblMessage.Name = "lblMessage";
            // 
            // lblChargeName
            // 
            resources.ApplyResources(this.lblChargeName, "lblChargeName");
            this.lblChargeName.Name = "lblChargeName";
            // 
            // dgvRanges
            // 
            this.dgvRanges.AllowUserToAddRows = false;
            this.dgvRanges.AllowUserToDeleteRows = false;
            this.dgvRanges.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvRanges.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvRanges.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colMinValue,
            this.colMaxValue,
            this.colDealerPrice,
            this.colCustomerPrice});
            resources.ApplyResources(this.dgvRanges, "dgvRanges");
            this.dgvRanges.MultiSelect = false;
            this.dgvRanges.Name = "dgvRanges";
            this.dgvRanges.RowHeadersVisible = false;
            this.dgvRanges.SelectionChanged += new System.EventHandler(this.dgvRanges_SelectionChanged);
            // 
            // dataGridViewTextBoxColumn1
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            // 
            // dataGridViewTextBoxColumn2
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn2, "dataGridViewTextBoxColumn2");
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            this.dataGridViewTextBoxColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.dataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // dataGridViewTextBoxColumn3
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn3, "dataGridViewTextBoxColumn3");
            this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
            // 
            // colMinValue
            // 
            this.colMinValue.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.colMinValue.FillWeight = 20F;
            resources.ApplyResources(this.colMinValue, "colMinValue");
            this.colMinValue.Name = "colMinValue";
            this.colMinValue.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.colMinValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // colMaxValue
            // 
            this.colMaxValue.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.colMaxValue.FillWeight = 20F;
            resources.ApplyResources(this.colMaxValue, "colMaxValue");
            this.colMaxValue.Name = "colMaxValue";
            // 
            // colDealerPrice
            // 
            this.colDealerPrice.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.colDealerPrice.FillWeight = 30F;
            resources.ApplyResources(this.colDealerPrice, "colDealerPrice");
            this.colDealerPrice.Name = "colDealerPrice";
            // 
            // colCustomerPrice
            // 
            this.colCustomerPrice.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.colCustomerPrice.FillWeight = 30F;
            resources.ApplyResources(this.colCustomerPrice, "colCustomerPrice");
            this.colCustomerPrice.Name = "colCustomerPrice";
            // 
            // FormSetupInstallChargeRanges
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.dgvRanges);
            this.Controls.Add(this.pnlChargeName);
            this.Controls.Add(this.toolStripChargeRanges);
            this.Controls.Add(this.pnlButtons);
            this.Name = "FormSetupInstallChargeRanges";
            this.ShowInTaskbar = false;
            this.pnlButtons.ResumeLayout(false);
            this.toolStripChargeRanges.ResumeLayout(false);
            this.toolStripChargeRanges.PerformLayout();
            this.pnlChargeName.ResumeLayout(false);
            this.pnlChargeName.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvRanges)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Panel pnlButtons;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.ToolStrip toolStripChargeRanges;
        private System.Windows.Forms.ToolStripButton tsbAdd;
        private System.Windows.Forms.ToolStripButton tsbDelete;
        private System.Windows.Forms.Panel pnlChargeName;
        private System.Windows.Forms.DataGridView dgvRanges;
        private System.Windows.Forms.Label lblChargeName;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
        private System.Windows.Forms.Label lblMessage;
        private System.Windows.Forms.DataGridViewTextBoxColumn colMinValue;
        private System.Windows.Forms.DataGridViewTextBoxColumn colMaxValue;
        private System.Windows.Forms.DataGridViewTextBoxColumn colDealerPrice;
        private System.Windows.Forms.DataGridViewTextBoxColumn colCustomerPrice;
    }
}
