namespace ZALDETIA.StockUnitConfigurator
{
    public partial class frmStockUnitQuickEntry
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.DataGridView dgvStockUnits;
        private System.Windows.Forms.Panel pnlButtons;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.ToolStrip toolStripOptions;
        private System.Windows.Forms.ToolStripButton btnRemove;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripButton btnFullText;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmSKUNumber;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmQuantity;
        private System.Windows.Forms.DataGridViewCheckBoxColumn clmAvailable;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmActualPrice;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmListPrice;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmDescription;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmSearch;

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
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmStockUnitQuickEntry));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            this.dgvStockUnits = new System.Windows.Forms.DataGridView();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.toolStripOptions = new System.Windows.Forms.ToolStrip();
            this.btnRemove = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.btnFullText = new System.Windows.Forms.ToolStripButton();
            this.clmSKUNumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmQuantity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmAvailable = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.clmActualPrice = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmListPrice = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmDescription = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmSearch = new System.Windows.Forms.DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)(this.dgvStockUnits)).BeginInit();
            this.pnlButtons.SuspendLayout();
            this.toolStripOptions.SuspendLayout();
            this.SuspendLayout();
            // 
            // dgvStockUnits
            // 
            this.dgvStockUnits.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvStockUnits.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvStockUnits.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.clmSKUNumber,
            this.clmQuantity,
            this.clmAvailable,
            this.clmActualPrice,
            this.clmListPrice,
            this.clmDescription,
            this.clmSearch});
            resources.ApplyResources(this.dgvStockUnits, "dgvStockUnits");
            this.dgvStockUnits.MultiSelect = false;
            this.dgvStockUnits.Name = "dgvStockUnits";
            this.dgvStockUnits.CellBeginEdit += new System.Windows.Forms.DataGridViewCellCancelEventHandler(this.dgvStockUnits_CellBeginEdit);
            this.dgvStockUnits.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvStockUnits_CellClick);
            this.dgvStockUnits.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvStockUnits_CellContentClick);
            this.dgvStockUnits.CellEndEdit += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvStockUnits_CellEndEdit);
            this.dgvStockUnits.CellValidating += new System.Windows.Forms.DataGridViewCellValidatingEventHandler(this.dgvStockUnits_CellValidating);
            this.dgvStockUnits.RowValidating += new System.Windows.Forms.DataGridViewCellCancelEventHandler(this.dgvStockUnits_RowValidating);
            this.dgvStockUnits.UserDeletingRow += new System.Windows.Forms.DataGridViewRowCancelEventHandler(this.dgvStockUnits_UserDeletingRow);
            // 
            // pnlButtons
            // 
            this.pnlButtons.CausesValidation = false;
            this.pnlButtons.Controls.Add(this.btnAccept);
            this.pnlButtons.Controls.Add(this.btnCancel);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.CausesValidation = false;
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // toolStripOptions
            // 
            this.toolStripOptions.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripOptions.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnRemove,
            this.toolStripSeparator1,
            this.btnFullText});
            resources.ApplyResources(this.toolStripOptions, "toolStripOptions");
            this.toolStripOptions.Name = "toolStripOptions";
            // 
            // btnRemove
            // 
            resources.ApplyResources(this.btnRemove, "btnRemove");
            this.btnRemove.Name = "btnRemove";
            this.btnRemove.Click += new System.EventHandler(this.btnRemove_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            // 
            // btnFullText
            // 
            this.btnFullText.CheckOnClick = true;
            this.btnFullText.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            resources.ApplyResources(this.btnFullText, "btnFullText");
            this.btnFullText.Name = "btnFullText";
            // 
            // clmSKUNumber
            // 
            this.clmSKUNumber.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.GrayText;
            dataGridViewCellStyle1.NullValue = "Type to search (* for wildcard)";
            this.clmSKUNumber.DefaultCellStyle = dataGridViewCellStyle1;
            this.clmSKUNumber.Frozen = true;
            resources.ApplyResources(this.clmSKUNumber, "clmSKUNumber");
            this.clmSKUNumber.Name = "clmSKUNumber";
            // 
            // clmQuantity
            // 
            this.clmQuantity.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            this.clmQuantity.Frozen = true;
            resources.ApplyResources(this.clmQuantity, "clmQuantity");
            this.clmQuantity.Name = "clmQuantity";
            // 
            // clmAvailable
            // 
            this.clmAvailable.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            this.clmAvailable.Frozen = true;
            resources.ApplyResources(this.clmAvailable, "clmAvailable");
            this.clmAvailable.Name = "clmAvailable";
            this.clmAvailable.ReadOnly = true;
            // 
            // clmActualPrice
            // 
            this.clmActualPrice.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            this.clmActualPrice.Frozen = true;
            resources.ApplyResources(this.clmActualPrice, "clmActualPrice");
            this.clmActualPrice.Name = "clmActualPrice";
            this.clmActualPrice.ReadOnly = true;
            // 
            // clmListPrice
            // 
            this.clmListPrice.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            this.clmListPrice.Frozen = true;
            resources.ApplyResources(this.clmListPrice, "clmListPrice");
            this.clmListPrice.Name = "clmListPrice";
            this.clmListPrice.ReadOnly = true;
            // 
            // clmDescription
            // 
            this.clmDescription.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.GrayText;
            dataGridViewCellStyle2.NullValue = "Type to search (* for wildcard)";
            this.clmDescription.DefaultCellStyle = dataGridViewCellStyle2;
            resources.ApplyResources(this.clmDescription, "clmDescription");
            this.clmDescription.Name = "clmDescription";
            // 
            // clmSearch
            // 
            this.clmSearch.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            resources.ApplyResources(this.clmSearch, "clmSearch");
            this.clmSearch.Name = "clmSearch";
            this.clmSearch.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // frmStockUnitQuickEntry
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.dgvStockUnits);
            this.Controls.Add(this.pnlButtons);
            this.Controls.Add(this.toolStripOptions);
            this.Name = "frmStockUnitQuickEntry";
            ((System.ComponentModel.ISupportInitialize)(this.dgvStockUnits)).EndInit();
            this.pnlButtons.ResumeLayout(false);
            this.toolStripOptions.ResumeLayout(false);
            this.toolStripOptions.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
