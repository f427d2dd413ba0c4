namespace ZALDETIA.CenterpointUI
{
    partial class QuotePurchasingControl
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

        #region Component Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(QuotePurchasingControl));
            this.panel1 = new System.Windows.Forms.Panel();
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.btnEdit = new System.Windows.Forms.ToolStripButton();
            this.btnPrintFax = new System.Windows.Forms.ToolStripButton();
            this.panel2 = new System.Windows.Forms.Panel();
            this.dgvPurchaseOrders = new System.Windows.Forms.DataGridView();
            this.chPONumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chVendor = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chVendorInvoiceNumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chBranch = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chExpectedDate = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chStatus = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chSent = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chShippingMethod = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chShippingCost = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chFreeOnBoard = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chPurchaseDate = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chType = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chLineComment = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chComment = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn5 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn6 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn7 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn8 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn9 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn10 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn11 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn12 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn13 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.btnRefresh = new System.Windows.Forms.ToolStripButton();
            this.panel1.SuspendLayout();
            this.toolStrip1.SuspendLayout();
            this.panel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvPurchaseOrders)).BeginInit();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.toolStrip1);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // toolStrip1
            // 
            resources.ApplyResources(this.toolStrip1, "toolStrip1");
            this.toolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnEdit,
            this.btnPrintFax,
            this.btnRefresh});
            this.toolStrip1.Name = "toolStrip1";
            // 
            // btnEdit
            // 
            resources.ApplyResources(this.btnEdit, "btnEdit");
            this.btnEdit.Name = "btnEdit";
            this.btnEdit.Click += new System.EventHandler(this.btnEdit_Click);
            // 
            // btnPrintFax
            // 
            resources.ApplyResources(this.btnPrintFax, "btnPrintFax");
            this.btnPrintFax.Name = "btnPrintFax";
            this.btnPrintFax.Click += new System.EventHandler(this.btnPrintFax_Click);
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.dgvPurchaseOrders);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // dgvPurchaseOrders
            // 
            this.dgvPurchaseOrders.AllowUserToAddRows = false;
            this.dgvPurchaseOrders.AllowUserToDeleteRows = false;
            this.dgvPurchaseOrders.AllowUserToResizeRows = false;
            this.dgvPurchaseOrders.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgvPurchaseOrders.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dgvPurchaseOrders.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.chPONumber,
            this.chVendor,
            this.chVendorInvoiceNumber,
            this.chBranch,
            this.chExpectedDate,
            this.chStatus,
            this.chSent,
            this.chShippingMethod,
            this.chShippingCost,
            this.chFreeOnBoard,
            this.chPurchaseDate,
            this.chType,
            this.chLineComment,
            this.chComment});
            resources.ApplyResources(this.dgvPurchaseOrders, "dgvPurchaseOrders");
            this.dgvPurchaseOrders.MultiSelect = false;
            this.dgvPurchaseOrders.Name = "dgvPurchaseOrders";
            this.dgvPurchaseOrders.ReadOnly = true;
            this.dgvPurchaseOrders.RowHeadersVisible = false;
            this.dgvPurchaseOrders.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvPurchaseOrders.CellDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvPurchaseOrders_CellDoubleClick);
            this.dgvPurchaseOrders.SelectionChanged += new System.EventHandler(this.dgvPurchaseOrders_SelectionChanged);
            // 
            // chPONumber
            // 
            resources.ApplyResources(this.chPONumber, "chPONumber");
            this.chPONumber.Name = "chPONumber";
            this.chPONumber.ReadOnly = true;
            // 
            // chVendor
            // 
            resources.ApplyResources(this.chVendor, "chVendor");
            this.chVendor.Name = "chVendor";
            this.chVendor.ReadOnly = true;
            // 
            // chVendorInvoiceNumber
            // 
            resources.ApplyResources(this.chVendorInvoiceNumber, "chVendorInvoiceNumber");
            this.chVendorInvoiceNumber.Name = "chVendorInvoiceNumber";
            this.chVendorInvoiceNumber.ReadOnly = true;
            // 
            // chBranch
            // 
            resources.ApplyResources(this.chBranch, "chBranch");
            this.chBranch.Name = "chBranch";
            this.chBranch.ReadOnly = true;
            // 
            // chExpectedDate
            // 
            resources.ApplyResources(this.chExpectedDate, "chExpectedDate");
            this.chExpectedDate.Name = "chExpectedDate";
            this.chExpectedDate.ReadOnly = true;
            // 
            // chStatus
            // 
            resources.ApplyResources(this.chStatus, "chStatus");
            this.chStatus.Name = "chStatus";
            this.chStatus.ReadOnly = true;
            // 
            // chSent
            // 
            resources.ApplyResources(this.chSent, "chSent");
            this.chSent.Name = "chSent";
            this.chSent.ReadOnly = true;
            // 
            // chShippingMethod
            // 
            resources.ApplyResources(this.chShippingMethod, "chShippingMethod");
            this.chShippingMethod.Name = "chShippingMethod";
            this.chShippingMethod.ReadOnly = true;
            // 
            // chShippingCost
            // 
            resources.ApplyResources(this.chShippingCost, "chShippingCost");
            this.chShippingCost.Name = "chShippingCost";
            this.chShippingCost.ReadOnly = true;
            // 
            // chFreeOnBoard
            // 
            resources.ApplyResources(this.chFreeOnBoard, "chFreeOnBoard");
            this.chFreeOnBoard.Name = "chFreeOnBoard";
            this.chFreeOnBoard.ReadOnly = true;
            // 
            // chPurchaseDate
            // 
            resources.ApplyResources(this.chPurchaseDate, "chPurchaseDate");
            this.chPurchaseDate.Name = "chPurchaseDate";
            this.chPurchaseDate.ReadOnly = true;
            // 
            // chType
            // 
            resources.ApplyResources(this.chType, "chType");
            this.chType.Name = "chType";
            this.chType.ReadOnly = true;
            // 
            // chLineComment
            // 
            resources.ApplyResources(this.chLineComment, "chLineComment");
            this.chLineComment.Name = "chLineComment";
            this.chLineComment.ReadOnly = true;
            // 
            // chComment
            // 
            resources.ApplyResources(this.chComment, "chComment");
            this.chComment.Name = "chComment";
            this.chComment.ReadOnly = true;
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
            // 
            // dataGridViewTextBoxColumn3
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn3, "dataGridViewTextBoxColumn3");
            this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
            // 
            // dataGridViewTextBoxColumn4
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn4, "dataGridViewTextBoxColumn4");
            this.dataGridViewTextBoxColumn4.Name = "dataGridViewTextBoxColumn4";
            // 
            // dataGridViewTextBoxColumn5
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn5, "dataGridViewTextBoxColumn5");
            this.dataGridViewTextBoxColumn5.Name = "dataGridViewTextBoxColumn5";
            // 
            // dataGridViewTextBoxColumn6
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn6, "dataGridViewTextBoxColumn6");
            this.dataGridViewTextBoxColumn6.Name = "dataGridViewTextBoxColumn6";
            // 
            // dataGridViewTextBoxColumn7
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn7, "dataGridViewTextBoxColumn7");
            this.dataGridViewTextBoxColumn7.Name = "dataGridViewTextBoxColumn7";
            // 
            // dataGridViewTextBoxColumn8
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn8, "dataGridViewTextBoxColumn8");
            this.dataGridViewTextBoxColumn8.Name = "dataGridViewTextBoxColumn8";
            // 
            // dataGridViewTextBoxColumn9
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn9, "dataGridViewTextBoxColumn9");
            this.dataGridViewTextBoxColumn9.Name = "dataGridViewTextBoxColumn9";
            // 
            // dataGridViewTextBoxColumn10
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn10, "dataGridViewTextBoxColumn10");
            this.dataGridViewTextBoxColumn10.Name = "dataGridViewTextBoxColumn10";
            // 
            // dataGridViewTextBoxColumn11
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn11, "dataGridViewTextBoxColumn11");
            this.dataGridViewTextBoxColumn11.Name = "dataGridViewTextBoxColumn11";
            // 
            // dataGridViewTextBoxColumn12
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn12, "dataGridViewTextBoxColumn12");
            this.dataGridViewTextBoxColumn12.Name = "dataGridViewTextBoxColumn12";
            // 
            // dataGridViewTextBoxColumn13
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn13, "dataGridViewTextBoxColumn13");
            this.dataGridViewTextBoxColumn13.Name = "dataGridViewTextBoxColumn13";
            // 
            // btnRefresh
            // 
            this.btnRefresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            resources.ApplyResources(this.btnRefresh, "btnRefresh");
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
            // 
            // QuotePurchasingControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Name = "QuotePurchasingControl";
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvPurchaseOrders)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.ToolStrip toolStrip1;
        private System.Windows.Forms.ToolStripButton btnEdit;
        private System.Windows.Forms.ToolStripButton btnPrintFax;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.DataGridView dgvPurchaseOrders;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn4;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn5;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn6;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn7;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn8;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn9;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn10;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn11;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn12;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn13;
        private System.Windows.Forms.DataGridViewTextBoxColumn chPONumber;
        private System.Windows.Forms.DataGridViewTextBoxColumn chVendor;
        private System.Windows.Forms.DataGridViewTextBoxColumn chVendorInvoiceNumber;
        private System.Windows.Forms.DataGridViewTextBoxColumn chBranch;
        private System.Windows.Forms.DataGridViewTextBoxColumn chExpectedDate;
        private System.Windows.Forms.DataGridViewTextBoxColumn chStatus;
        private System.Windows.Forms.DataGridViewTextBoxColumn chSent;
        private System.Windows.Forms.DataGridViewTextBoxColumn chShippingMethod;
        private System.Windows.Forms.DataGridViewTextBoxColumn chShippingCost;
        private System.Windows.Forms.DataGridViewTextBoxColumn chFreeOnBoard;
        private System.Windows.Forms.DataGridViewTextBoxColumn chPurchaseDate;
        private System.Windows.Forms.DataGridViewTextBoxColumn chType;
        private System.Windows.Forms.DataGridViewTextBoxColumn chLineComment;
        private System.Windows.Forms.DataGridViewTextBoxColumn chComment;
        private System.Windows.Forms.ToolStripButton btnRefresh;
    }
}
