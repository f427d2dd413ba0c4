namespace ZALDETIA.AdministrativeUI
{
    partial class FormViewPKStatus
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormViewPKStatus));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            this.dgvPKStatus = new System.Windows.Forms.DataGridView();
            this.gbCatalog = new System.Windows.Forms.GroupBox();
            this.cbPKBrand = new System.Windows.Forms.ComboBox();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn5 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvColumnPKVersion = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvColumnPublishVersion = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvColumnReleaseDate = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvColumnStatus = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvColumnNextStatusChange = new System.Windows.Forms.DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)(this.dgvPKStatus)).BeginInit();
            this.gbCatalog.SuspendLayout();
            this.SuspendLayout();
            // 
            // dgvPKStatus
            // 
            this.dgvPKStatus.AllowUserToAddRows = false;
            this.dgvPKStatus.AllowUserToDeleteRows = false;
            this.dgvPKStatus.AllowUserToResizeRows = false;
            resources.ApplyResources(this.dgvPKStatus, "dgvPKStatus");
            this.dgvPKStatus.BackgroundColor = System.Drawing.SystemColors.Control;
            this.dgvPKStatus.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvPKStatus.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.dgvColumnPKVersion,
            this.dgvColumnPublishVersion,
            this.dgvColumnReleaseDate,
            this.dgvColumnStatus,
            this.dgvColumnNextStatusChange});
            this.dgvPKStatus.Name = "dgvPKStatus";
            this.dgvPKStatus.RowHeadersVisible = false;
            this.dgvPKStatus.Resize += new System.EventHandler(this.dgvPKStatus_Resize);
            // 
            // gbCatalog
            // 
            resources.ApplyResources(this.gbCatalog, "gbCatalog");
            this.gbCatalog.Controls.Add(this.cbPKBrand);
            this.gbCatalog.Name = "gbCatalog";
            this.gbCatalog.TabStop = false;
            // 
            // cbPKBrand
            // 
            this.cbPKBrand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbPKBrand.FormattingEnabled = true;
            resources.ApplyResources(this.cbPKBrand, "cbPKBrand");
            this.cbPKBrand.Name = "cbPKBrand";
            this.cbPKBrand.SelectedIndexChanged += new System.EventHandler(this.cbPKBrand_SelectedIndexChanged);
            // 
            // dataGridViewTextBoxColumn1
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            this.dataGridViewTextBoxColumn1.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn2
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn2, "dataGridViewTextBoxColumn2");
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            this.dataGridViewTextBoxColumn2.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn3
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn3, "dataGridViewTextBoxColumn3");
            this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
            this.dataGridViewTextBoxColumn3.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn4
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn4, "dataGridViewTextBoxColumn4");
            this.dataGridViewTextBoxColumn4.Name = "dataGridViewTextBoxColumn4";
            this.dataGridViewTextBoxColumn4.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn5
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn5, "dataGridViewTextBoxColumn5");
            this.dataGridViewTextBoxColumn5.Name = "dataGridViewTextBoxColumn5";
            this.dataGridViewTextBoxColumn5.ReadOnly = true;
            // 
            // dgvColumnPKVersion
            // 
            resources.ApplyResources(this.dgvColumnPKVersion, "dgvColumnPKVersion");
            this.dgvColumnPKVersion.Name = "dgvColumnPKVersion";
            this.dgvColumnPKVersion.ReadOnly = true;
            // 
            // dgvColumnPublishVersion
            // 
            resources.ApplyResources(this.dgvColumnPublishVersion, "dgvColumnPublishVersion");
            this.dgvColumnPublishVersion.Name = "dgvColumnPublishVersion";
            this.dgvColumnPublishVersion.ReadOnly = true;
            // 
            // dgvColumnReleaseDate
            // 
            dataGridViewCellStyle1.Format = "d";
            dataGridViewCellStyle1.NullValue = null;
            this.dgvColumnReleaseDate.DefaultCellStyle = dataGridViewCellStyle1;
            resources.ApplyResources(this.dgvColumnReleaseDate, "dgvColumnReleaseDate");
            this.dgvColumnReleaseDate.Name = "dgvColumnReleaseDate";
            this.dgvColumnReleaseDate.ReadOnly = true;
            // 
            // dgvColumnStatus
            // 
            resources.ApplyResources(this.dgvColumnStatus, "dgvColumnStatus");
            this.dgvColumnStatus.Name = "dgvColumnStatus";
            this.dgvColumnStatus.ReadOnly = true;
            // 
            // dgvColumnNextStatusChange
            // 
            resources.ApplyResources(this.dgvColumnNextStatusChange, "dgvColumnNextStatusChange");
            this.dgvColumnNextStatusChange.Name = "dgvColumnNextStatusChange";
            this.dgvColumnNextStatusChange.ReadOnly = true;
            // 
            // FormViewPKStatus
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.gbCatalog);
            this.Controls.Add(this.dgvPKStatus);
            this.Name = "FormViewPKStatus";
            ((System.ComponentModel.ISupportInitialize)(this.dgvPKStatus)).EndInit();
            this.gbCatalog.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.DataGridView dgvPKStatus;
        private System.Windows.Forms.GroupBox gbCatalog;
        private System.Windows.Forms.ComboBox cbPKBrand;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn4;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn5;
        private System.Windows.Forms.DataGridViewTextBoxColumn dgvColumnPKVersion;
        private System.Windows.Forms.DataGridViewTextBoxColumn dgvColumnPublishVersion;
        private System.Windows.Forms.DataGridViewTextBoxColumn dgvColumnReleaseDate;
        private System.Windows.Forms.DataGridViewTextBoxColumn dgvColumnStatus;
        private System.Windows.Forms.DataGridViewTextBoxColumn dgvColumnNextStatusChange;
    }
}
