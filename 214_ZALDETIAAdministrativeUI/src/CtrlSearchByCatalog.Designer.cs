namespace ZALDETIA.AdministrativeUI
{
    partial class CtrlSearchByCatalog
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

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CtrlSearchByCatalog));
            this.btnExport = new System.Windows.Forms.Button();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.cbCatalog = new System.Windows.Forms.ComboBox();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.cbVersion = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.lblDatePublished = new System.Windows.Forms.Label();
            this.lblDateDownloaded = new System.Windows.Forms.Label();
            this.dgvClients = new System.Windows.Forms.DataGridView();
            this.lblNumberOfClients = new System.Windows.Forms.Label();
            this.btnSearch = new System.Windows.Forms.Button();
            this.groupBox1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvClients)).BeginInit();
            this.SuspendLayout();
            // 
            // btnExport
            // 
            resources.ApplyResources(this.btnExport, "btnExport");
            this.btnExport.Name = "btnExport";
            this.btnExport.UseVisualStyleBackColor = true;
            this.btnExport.Click += new System.EventHandler(this.btnExport_Click);
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.cbCatalog);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // cbCatalog
            // 
            this.cbCatalog.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.cbCatalog.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            resources.ApplyResources(this.cbCatalog, "cbCatalog");
            this.cbCatalog.FormattingEnabled = true;
            this.cbCatalog.Name = "cbCatalog";
            this.cbCatalog.SelectedIndexChanged += new System.EventHandler(this.cbCatalog_SelectedIndexChanged);
            this.cbCatalog.TextChanged += new System.EventHandler(this.cbCatalog_TextChanged);
            this.cbCatalog.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cbCatalog_KeyDown);
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.cbVersion);
            this.groupBox2.Controls.Add(this.label3);
            this.groupBox2.Controls.Add(this.label4);
            this.groupBox2.Controls.Add(this.lblDatePublished);
            this.groupBox2.Controls.Add(this.lblDateDownloaded);
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // cbVersion
            // 
            resources.ApplyResources(this.cbVersion, "cbVersion");
            this.cbVersion.FormattingEnabled = true;
            this.cbVersion.Name = "cbVersion";
            this.cbVersion.SelectedIndexChanged += new System.EventHandler(this.cbVersion_SelectedIndexChanged);
            this.cbVersion.TextChanged += new System.EventHandler(this.cbVersion_TextChanged);
            this.cbVersion.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cbVersion_KeyDown);
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // lblDatePublished
            // 
            resources.ApplyResources(this.lblDatePublished, "lblDatePublished");
            this.lblDatePublished.Name = "lblDatePublished";
            // 
            // lblDateDownloaded
            // 
            resources.ApplyResources(this.lblDateDownloaded, "lblDateDownloaded");
            this.lblDateDownloaded.Name = "lblDateDownloaded";
            // 
            // dgvClients
            // 
            this.dgvClients.AllowUserToAddRows = false;
            this.dgvClients.AllowUserToDeleteRows = false;
            this.dgvClients.AllowUserToResizeColumns = false;
            this.dgvClients.AllowUserToResizeRows = false;
            resources.ApplyResources(this.dgvClients, "dgvClients");
            this.dgvClients.BackgroundColor = System.Drawing.Color.White;
            this.dgvClients.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvClients.ColumnHeadersVisible = false;
            this.dgvClients.Name = "dgvClients";
            this.dgvClients.ReadOnly = true;
            this.dgvClients.RowHeadersVisible = false;
            this.dgvClients.Resize += new System.EventHandler(this.dgvClients_Resize);
            // 
            // lblNumberOfClients
            // 
            resources.ApplyResources(this.lblNumberOfClients, "lblNumberOfClients");
            this.lblNumberOfClients.Name = "lblNumberOfClients";
            // 
            // btnSearch
            // 
            resources.ApplyResources(this.btnSearch, "btnSearch");
            this.btnSearch.Name = "btnSearch";
            this.btnSearch.UseVisualStyleBackColor = true;
            this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
            // 
            // CtrlSearchByCatalog
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.btnExport);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.dgvClients);
            this.Controls.Add(this.lblNumberOfClients);
            this.Controls.Add(this.btnSearch);
            this.Name = "CtrlSearchByCatalog";
            this.groupBox1.ResumeLayout(false);
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvClients)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.Button btnExport;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.ComboBox cbCatalog;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.ComboBox cbVersion;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label lblDatePublished;
        private System.Windows.Forms.Label lblDateDownloaded;
        private System.Windows.Forms.DataGridView dgvClients;
        private System.Windows.Forms.Label lblNumberOfClients;
        private System.Windows.Forms.Button btnSearch;
    }
}
