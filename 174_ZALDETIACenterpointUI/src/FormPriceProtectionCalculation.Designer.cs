namespace ZALDETIA.CenterpointUI {
    
    
    partial class FormPriceProtectionCalculation {
        
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        
        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormPriceProtectionCalculation));
            this.txtLastDay = new System.Windows.Forms.TextBox();
            this.txtToday = new System.Windows.Forms.TextBox();
            this.lblLastProtectedDate = new System.Windows.Forms.Label();
            this.lblToday = new System.Windows.Forms.Label();
            this.dgvProtectedItems = new System.Windows.Forms.DataGridView();
            this.clmQuoteLineNum = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmPOLineNum = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmDescription = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmInvoiceDate = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmInvoiceAmount = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmProtectedAmount = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmCredit = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmCreditPercent = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.btnExport = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.txtTotalCreditPct = new System.Windows.Forms.TextBox();
            this.lblTotalCreditPct = new System.Windows.Forms.Label();
            this.pnlDates = new System.Windows.Forms.Panel();
            this.txtPKVersion = new System.Windows.Forms.TextBox();
            this.lblPKVersion = new System.Windows.Forms.Label();
            this.pnlGridView = new System.Windows.Forms.Panel();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.lblDateLimitationIgnored = new System.Windows.Forms.Label();
            this.lblTotalCredit = new System.Windows.Forms.Label();
            this.txtTotalCreditDol = new System.Windows.Forms.TextBox();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn5 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn6 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn7 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn8 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)(this.dgvProtectedItems)).BeginInit();
            this.pnlDates.SuspendLayout();
            this.pnlGridView.SuspendLayout();
            this.pnlButtons.SuspendLayout();
            this.SuspendLayout();
            // 
            // txtLastDay
            // 
            resources.ApplyResources(this.txtLastDay, "txtLastDay");
            this.txtLastDay.BackColor = System.Drawing.SystemColors.Control;
            this.txtLastDay.Name = "txtLastDay";
            this.txtLastDay.ReadOnly = true;
            // 
            // txtToday
            // 
            resources.ApplyResources(this.txtToday, "txtToday");
            this.txtToday.BackColor = System.Drawing.SystemColors.Control;
            this.txtToday.Name = "txtToday";
            this.txtToday.ReadOnly = true;
            // 
            // lblLastProtectedDate
            // 
            resources.ApplyResources(this.lblLastProtectedDate, "lblLastProtectedDate");
            this.lblLastProtectedDate.Name = "lblLastProtectedDate";
            // 
            // lblToday
            // 
            resources.ApplyResources(this.lblToday, "lblToday");
            this.lblToday.Name = "lblToday";
            // 
            // dgvProtectedItems
            // 
            resources.ApplyResources(this.dgvProtectedItems, "dgvProtectedItems");
            this.dgvProtectedItems.AllowUserToAddRows = false;
            this.dgvProtectedItems.AllowUserToDeleteRows = false;
            this.dgvProtectedItems.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvProtectedItems.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.clmQuoteLineNum,
            this.clmPOLineNum,
            this.clmDescription,
            this.clmInvoiceDate,
            this.clmInvoiceAmount,
            this.clmProtectedAmount,
            this.clmCredit,
            this.clmCreditPercent});
            this.dgvProtectedItems.Name = "dgvProtectedItems";
            // 
            // clmQuoteLineNum
            // 
            this.clmQuoteLineNum.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.clmQuoteLineNum, "clmQuoteLineNum");
            this.clmQuoteLineNum.Name = "clmQuoteLineNum";
            this.clmQuoteLineNum.ReadOnly = true;
            this.clmQuoteLineNum.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // clmPOLineNum
            // 
            this.clmPOLineNum.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.clmPOLineNum, "clmPOLineNum");
            this.clmPOLineNum.Name = "clmPOLineNum";
            this.clmPOLineNum.ReadOnly = true;
            this.clmPOLineNum.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // clmDescription
            // 
            this.clmDescription.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            resources.ApplyResources(this.clmDescription, "clmDescription");
            this.clmDescription.Name = "clmDescription";
            this.clmDescription.ReadOnly = true;
            this.clmDescription.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // clmInvoiceDate
            // 
            this.clmInvoiceDate.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.clmInvoiceDate, "clmInvoiceDate");
            this.clmInvoiceDate.Name = "clmInvoiceDate";
            this.clmInvoiceDate.ReadOnly = true;
            this.clmInvoiceDate.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // clmInvoiceAmount
            // 
            this.clmInvoiceAmount.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.clmInvoiceAmount, "clmInvoiceAmount");
            this.clmInvoiceAmount.Name = "clmInvoiceAmount";
            this.clmInvoiceAmount.ReadOnly = true;
            this.clmInvoiceAmount.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // clmProtectedAmount
            // 
            this.clmProtectedAmount.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.clmProtectedAmount, "clmProtectedAmount");
            this.clmProtectedAmount.Name = "clmProtectedAmount";
            this.clmProtectedAmount.ReadOnly = true;
            this.clmProtectedAmount.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // clmCredit
            // 
            this.clmCredit.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.clmCredit, "clmCredit");
            this.clmCredit.Name = "clmCredit";
            this.clmCredit.ReadOnly = true;
            this.clmCredit.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // clmCreditPercent
            // 
            this.clmCreditPercent.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.clmCreditPercent, "clmCreditPercent");
            this.clmCreditPercent.Name = "clmCreditPercent";
            this.clmCreditPercent.ReadOnly = true;
            this.clmCreditPercent.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // btnExport
            // 
            resources.ApplyResources(this.btnExport, "btnExport");
            this.btnExport.Name = "btnExport";
            this.btnExport.UseVisualStyleBackColor = true;
            this.btnExport.Click += new System.EventHandler(this.btnExport_Click);
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // txtTotalCreditPct
            // 
            resources.ApplyResources(this.txtTotalCreditPct, "txtTotalCreditPct");
            this.txtTotalCreditPct.AcceptsTab = true;
            this.txtTotalCreditPct.BackColor = System.Drawing.SystemColors.Control;
            this.txtTotalCreditPct.Name = "txtTotalCreditPct";
            this.txtTotalCreditPct.ReadOnly = true;
            // 
            // lblTotalCreditPct
            // 
            resources.ApplyResources(this.lblTotalCreditPct, "lblTotalCreditPct");
            this.lblTotalCreditPct.Name = "lblTotalCreditPct";
            // 
            // pnlDates
            // 
            resources.ApplyResources(this.pnlDates, "pnlDates");
            this.pnlDates.Controls.Add(this.txtPKVersion);
            this.pnlDates.Controls.Add(this.txtLastDay);
            this.pnlDates.Controls.Add(this.lblPKVersion);
            this.pnlDates.Controls.Add(this.txtToday);
            this.pnlDates.Controls.Add(this.lblLastProtectedDate);
            this.pnlDates.Controls.Add(this.lblToday);
            this.pnlDates.Name = "pnlDates";
            // 
            // txtPKVersion
            // 
            resources.ApplyResources(this.txtPKVersion, "txtPKVersion");
            this.txtPKVersion.BackColor = System.Drawing.SystemColors.Control;
            this.txtPKVersion.Name = "txtPKVersion";
            this.txtPKVersion.ReadOnly = true;
            // 
            // lblPKVersion
            // 
            resources.ApplyResources(this.lblPKVersion, "lblPKVersion");
            this.lblPKVersion.Name = "lblPKVersion";
            // 
            // pnlGridView
            // 
            resources.ApplyResources(this.pnlGridView, "pnlGridView");
            this.pnlGridView.Controls.Add(this.dgvProtectedItems);
            this.pnlGridView.Name = "pnlGridView";
            // 
            // pnlButtons
            // 
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Controls.Add(this.lblDateLimitationIgnored);
            this.pnlButtons.Controls.Add(this.lblTotalCredit);
            this.pnlButtons.Controls.Add(this.lblTotalCreditPct);
            this.pnlButtons.Controls.Add(this.btnExport);
            this.pnlButtons.Controls.Add(this.btnOK);
            this.pnlButtons.Controls.Add(this.txtTotalCreditDol);
            this.pnlButtons.Controls.Add(this.txtTotalCreditPct);
            this.pnlButtons.Name = "pnlButtons";
            // 
            // lblDateLimitationIgnored
            // 
            resources.ApplyResources(this.lblDateLimitationIgnored, "lblDateLimitationIgnored");
            this.lblDateLimitationIgnored.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))));
            this.lblDateLimitationIgnored.Name = "lblDateLimitationIgnored";
            // 
            // lblTotalCredit
            // 
            resources.ApplyResources(this.lblTotalCredit, "lblTotalCredit");
            this.lblTotalCredit.Name = "lblTotalCredit";
            // 
            // txtTotalCreditDol
            // 
            resources.ApplyResources(this.txtTotalCreditDol, "txtTotalCreditDol");
            this.txtTotalCreditDol.AcceptsTab = true;
            this.txtTotalCreditDol.BackColor = System.Drawing.SystemColors.Control;
            this.txtTotalCreditDol.Name = "txtTotalCreditDol";
            this.txtTotalCreditDol.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn1
            // 
            this.dataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            this.dataGridViewTextBoxColumn1.ReadOnly = true;
            this.dataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // dataGridViewTextBoxColumn2
            // 
            this.dataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.dataGridViewTextBoxColumn2, "dataGridViewTextBoxColumn2");
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            this.dataGridViewTextBoxColumn2.ReadOnly = true;
            this.dataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // dataGridViewTextBoxColumn3
            // 
            this.dataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            resources.ApplyResources(this.dataGridViewTextBoxColumn3, "dataGridViewTextBoxColumn3");
            this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
            this.dataGridViewTextBoxColumn3.ReadOnly = true;
            this.dataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // dataGridViewTextBoxColumn4
            // 
            this.dataGridViewTextBoxColumn4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.dataGridViewTextBoxColumn4, "dataGridViewTextBoxColumn4");
            this.dataGridViewTextBoxColumn4.Name = "dataGridViewTextBoxColumn4";
            this.dataGridViewTextBoxColumn4.ReadOnly = true;
            this.dataGridViewTextBoxColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // dataGridViewTextBoxColumn5
            // 
            this.dataGridViewTextBoxColumn5.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.dataGridViewTextBoxColumn5, "dataGridViewTextBoxColumn5");
            this.dataGridViewTextBoxColumn5.Name = "dataGridViewTextBoxColumn5";
            this.dataGridViewTextBoxColumn5.ReadOnly = true;
            this.dataGridViewTextBoxColumn5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // dataGridViewTextBoxColumn6
            // 
            this.dataGridViewTextBoxColumn6.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.dataGridViewTextBoxColumn6, "dataGridViewTextBoxColumn6");
            this.dataGridViewTextBoxColumn6.Name = "dataGridViewTextBoxColumn6";
            this.dataGridViewTextBoxColumn6.ReadOnly = true;
            this.dataGridViewTextBoxColumn6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // dataGridViewTextBoxColumn7
            // 
            this.dataGridViewTextBoxColumn7.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.dataGridViewTextBoxColumn7, "dataGridViewTextBoxColumn7");
            this.dataGridViewTextBoxColumn7.Name = "dataGridViewTextBoxColumn7";
            this.dataGridViewTextBoxColumn7.ReadOnly = true;
            this.dataGridViewTextBoxColumn7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // dataGridViewTextBoxColumn8
            // 
            this.dataGridViewTextBoxColumn8.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.dataGridViewTextBoxColumn8, "dataGridViewTextBoxColumn8");
            this.dataGridViewTextBoxColumn8.Name = "dataGridViewTextBoxColumn8";
            this.dataGridViewTextBoxColumn8.ReadOnly = true;
            this.dataGridViewTextBoxColumn8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // FormPriceProtectionCalculation
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlButtons);
            this.Controls.Add(this.pnlGridView);
            this.Controls.Add(this.pnlDates);
            this.MinimizeBox = false;
            this.Name = "FormPriceProtectionCalculation";
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.Shown += new System.EventHandler(this.FormPriceProtectionCalculation_Load);
            ((System.ComponentModel.ISupportInitialize)(this.dgvProtectedItems)).EndInit();
            this.pnlDates.ResumeLayout(false);
            this.pnlDates.PerformLayout();
            this.pnlGridView.ResumeLayout(false);
            this.pnlButtons.ResumeLayout(false);
            this.pnlButtons.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion
        private System.Windows.Forms.TextBox txtLastDay;
        private System.Windows.Forms.TextBox txtToday;
        private System.Windows.Forms.Label lblLastProtectedDate;
        private System.Windows.Forms.Label lblToday;
        private System.Windows.Forms.DataGridView dgvProtectedItems;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmQuoteLineNum;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmPOLineNum;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmDescription;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmInvoiceDate;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmInvoiceAmount;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmProtectedAmount;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmCredit;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmCreditPercent;
        private System.Windows.Forms.Button btnExport;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.TextBox txtTotalCreditPct;
        private System.Windows.Forms.Label lblTotalCreditPct;
        private System.Windows.Forms.Panel pnlDates;
        private System.Windows.Forms.Panel pnlGridView;
        private System.Windows.Forms.Panel pnlButtons;
        private System.Windows.Forms.Label lblTotalCredit;
        private System.Windows.Forms.TextBox txtTotalCreditDol;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn4;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn5;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn6;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn7;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn8;
        private System.Windows.Forms.TextBox txtPKVersion;
        private System.Windows.Forms.Label lblPKVersion;
        private System.Windows.Forms.Label lblDateLimitationIgnored;
    }
}
