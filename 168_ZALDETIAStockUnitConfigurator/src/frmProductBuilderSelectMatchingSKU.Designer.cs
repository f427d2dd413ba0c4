namespace ZALDETIA.StockUnitConfigurator
{
    partial class frmProductBuilderSelectMatchingSKU
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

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
        /// Required method for Designer support.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmProductBuilderSelectMatchingSKU));
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnAccept = new System.Windows.Forms.Button();
            this.lvStockUnits = new System.Windows.Forms.ListView();
            this.clmStockUnitNumber = new System.Windows.Forms.ColumnHeader();
            this.clmDescription = new System.Windows.Forms.ColumnHeader();
            this.pnlStockUnits = new System.Windows.Forms.Panel();
            this.pnlStockUnits.SuspendLayout();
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
            this.clmDescription});
            resources.ApplyResources(this.lvStockUnits, "lvStockUnits");
            this.lvStockUnits.FullRowSelect = true;
            this.lvStockUnits.HideSelection = false;
            this.lvStockUnits.MultiSelect = false;
            this.lvStockUnits.Name = "lvStockUnits";
            this.lvStockUnits.UseCompatibleStateImageBehavior = false;
            this.lvStockUnits.View = System.Windows.Forms.View.Details;
            this.lvStockUnits.DoubleClick += new System.EventHandler(this.lvStockUnits_DoubleClick);
            this.lvStockUnits.Resize += new System.EventHandler(this.lvStockUnits_Resize);
            // 
            // clmStockUnitNumber
            // 
            resources.ApplyResources(this.clmStockUnitNumber, "clmStockUnitNumber");
            // 
            // clmDescription
            // 
            resources.ApplyResources(this.clmDescription, "clmDescription");
            // 
            // pnlStockUnits
            // 
            resources.ApplyResources(this.pnlStockUnits, "pnlStockUnits");
            this.pnlStockUnits.Controls.Add(this.lvStockUnits);
            this.pnlStockUnits.Name = "pnlStockUnits";
            // 
            // frmProductBuilderSelectMatchingSKU
            // 
            this.AcceptButton = this.btnAccept;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.pnlStockUnits);
            this.Controls.Add(this.btnAccept);
            this.Controls.Add(this.btnCancel);
            this.Name = "frmProductBuilderSelectMatchingSKU";
            this.Load += new System.EventHandler(this.frmSelectMatchingStockUnit_Load);
            this.pnlStockUnits.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.ListView lvStockUnits;
        private System.Windows.Forms.ColumnHeader clmStockUnitNumber;
        private System.Windows.Forms.ColumnHeader clmDescription;
        private System.Windows.Forms.Panel pnlStockUnits;
    }
}
