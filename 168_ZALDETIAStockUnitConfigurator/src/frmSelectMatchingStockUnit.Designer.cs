namespace ZALDETIA.StockUnitConfigurator {
    partial class frmSelectMatchingStockUnit {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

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
        /// Required method for Designer support.
        /// </summary>
        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmSelectMatchingStockUnit));
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnAccept = new System.Windows.Forms.Button();
            this.lvStockUnits = new System.Windows.Forms.ListView();
            this.clmStockUnitNumber = new System.Windows.Forms.ColumnHeader();
            this.clmBrand = new System.Windows.Forms.ColumnHeader();
            this.clmDescription = new System.Windows.Forms.ColumnHeader();
            this.pnlStockUnits = new System.Windows.Forms.Panel();
            this.pnlPaging = new System.Windows.Forms.Panel();
            this.btnLastPage = new System.Windows.Forms.Button();
            this.btnFirstPage = new System.Windows.Forms.Button();
            this.lblCurrentPage = new System.Windows.Forms.Label();
            this.btnNextPage = new System.Windows.Forms.Button();
            this.btnPreviousPage = new System.Windows.Forms.Button();
            this.pnlStockUnits.SuspendLayout();
            this.pnlPaging.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // lvStockUnits
            // 
            this.lvStockUnits.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.clmStockUnitNumber,
            this.clmBrand,
            this.clmDescription});
            resources.ApplyResources(this.lvStockUnits, "lvStockUnits");
            this.lvStockUnits.FullRowSelect = true;
            this.lvStockUnits.HideSelection = false;
            this.lvStockUnits.MultiSelect = false;
            this.lvStockUnits.Name = "lvStockUnits";
            this.lvStockUnits.UseCompatibleStateImageBehavior = false;
            this.lvStockUnits.View = System.Windows.Forms.View.Details;
            this.lvStockUnits.Resize += new System.EventHandler(this.lvStockUnits_Resize);
            this.lvStockUnits.DoubleClick += new System.EventHandler(this.lvStockUnits_DoubleClick);
            // 
            // clmStockUnitNumber
            // 
            resources.ApplyResources(this.clmStockUnitNumber, "clmStockUnitNumber");
            // 
            // clmBrand
            // 
            resources.ApplyResources(this.clmBrand, "clmBrand");
            // 
            // clmDescription
            // 
            resources.ApplyResources(this.clmDescription, "clmDescription");
            // 
            // pnlStockUnits
            // 
            resources.ApplyResources(this.pnlStockUnits, "pnlStockUnits");
            this.pnlStockUnits.Controls.Add(this.lvStockUnits);
            this.pnlStockUnits.Controls.Add(this.pnlPaging);
            this.pnlStockUnits.Name = "pnlStockUnits";
            // 
            // pnlPaging
            // 
            this.pnlPaging.Controls.Add(this.btnLastPage);
            this.pnlPaging.Controls.Add(this.btnFirstPage);
            this.pnlPaging.Controls.Add(this.lblCurrentPage);
            this.pnlPaging.Controls.Add(this.btnNextPage);
            this.pnlPaging.Controls.Add(this.btnPreviousPage);
            resources.ApplyResources(this.pnlPaging, "pnlPaging");
            this.pnlPaging.Name = "pnlPaging";
            // 
            // btnLastPage
            // 
            resources.ApplyResources(this.btnLastPage, "btnLastPage");
            this.btnLastPage.Name = "btnLastPage";
            this.btnLastPage.UseVisualStyleBackColor = true;
            this.btnLastPage.Click += new System.EventHandler(this.btnLastPage_Click);
            // 
            // btnFirstPage
            // 
            resources.ApplyResources(this.btnFirstPage, "btnFirstPage");
            this.btnFirstPage.Name = "btnFirstPage";
            this.btnFirstPage.UseVisualStyleBackColor = true;
            this.btnFirstPage.Click += new System.EventHandler(this.btnFirstPage_Click);
            // 
            // lblCurrentPage
            // 
            resources.ApplyResources(this.lblCurrentPage, "lblCurrentPage");
            this.lblCurrentPage.Name = "lblCurrentPage";
            // 
            // btnNextPage
            // 
            resources.ApplyResources(this.btnNextPage, "btnNextPage");
            this.btnNextPage.Name = "btnNextPage";
            this.btnNextPage.UseVisualStyleBackColor = true;
            this.btnNextPage.Click += new System.EventHandler(this.btnNextPage_Click);
            // 
            // btnPreviousPage
            // 
            resources.ApplyResources(this.btnPreviousPage, "btnPreviousPage");
            this.btnPreviousPage.Name = "btnPreviousPage";
            this.btnPreviousPage.UseVisualStyleBackColor = true;
            this.btnPreviousPage.Click += new System.EventHandler(this.btnPreviousPage_Click);
            // 
            // frmSelectMatchingStockUnit
            // 
            this.AcceptButton = this.btnAccept;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.pnlStockUnits);
            this.Controls.Add(this.btnAccept);
            this.Controls.Add(this.btnCancel);
            this.Name = "frmSelectMatchingStockUnit";
            this.Load += new System.EventHandler(this.frmSelectMatchingStockUnit_Load);
            this.pnlStockUnits.ResumeLayout(false);
            this.pnlPaging.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.ListView lvStockUnits;
        private System.Windows.Forms.ColumnHeader clmStockUnitNumber;
        private System.Windows.Forms.ColumnHeader clmBrand;
        private System.Windows.Forms.ColumnHeader clmDescription;
        private System.Windows.Forms.Panel pnlStockUnits;
        private System.Windows.Forms.Panel pnlPaging;
        private System.Windows.Forms.Button btnLastPage;
        private System.Windows.Forms.Button btnFirstPage;
        private System.Windows.Forms.Label lblCurrentPage;
        private System.Windows.Forms.Button btnNextPage;
        private System.Windows.Forms.Button btnPreviousPage;
    }
}
