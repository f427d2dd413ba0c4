namespace ZALDETIA.CenterpointUI
{
    partial class FormCreditCalculation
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormCreditCalculation));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            this.pnlFullForm = new System.Windows.Forms.Panel();
            this.pnlGridsSection = new System.Windows.Forms.Panel();
            this.scGrids = new System.Windows.Forms.SplitContainer();
            this.pnlSummaryGrid = new System.Windows.Forms.Panel();
            this.dgvSummary = new System.Windows.Forms.DataGridView();
            this.pnlSummaryLabel = new System.Windows.Forms.Panel();
            this.lblSummary = new System.Windows.Forms.Label();
            this.pnlDetailsGrid = new System.Windows.Forms.Panel();
            this.dgvDetailsGrid = new System.Windows.Forms.DataGridView();
            this.QuoteLineNumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.POLineNumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.LineType = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Description = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.InvoicedDate = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.InvoicedPrice = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.BACPrice = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.BranchListPrice = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ElvovioListPrice = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.NetPrice = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DiscPctOffBranchList = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DiscPctOffElvovioList = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.pnlDetailsLabel = new System.Windows.Forms.Panel();
            this.lblDetails = new System.Windows.Forms.Label();
            this.pnlFooterSection = new System.Windows.Forms.Panel();
            this.lblActualDiscPct = new System.Windows.Forms.Label();
            this.txtActualDiscPct = new System.Windows.Forms.TextBox();
            this.lblMinMaxDiscPct = new System.Windows.Forms.Label();
            this.txtMinMaxDiscPct = new System.Windows.Forms.TextBox();
            this.lblAccountStatus = new System.Windows.Forms.Label();
            this.txtAccountStatus = new System.Windows.Forms.TextBox();
            this.lblMarketSegment = new System.Windows.Forms.Label();
            this.txtMarketSegment = new System.Windows.Forms.TextBox();
            this.lblBusinessSegment = new System.Windows.Forms.Label();
            this.txtBusinessSegment = new System.Windows.Forms.TextBox();
            this.txtTotalCreditPrice = new System.Windows.Forms.TextBox();
            this.lblTotalCreditPrice = new System.Windows.Forms.Label();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnExportToCSV = new System.Windows.Forms.Button();
            this.btnDisclaimer = new System.Windows.Forms.Button();
            this.sumLineType = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.sumInvoicedPrice = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.sumBACPrice = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.sumBranchListPrice = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.sumElvovioListPrice = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.sumNetPrice = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.sumDiscPctOffBranchList = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.sumDiscPctOffElvovioList = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.pnlFullForm.SuspendLayout();
            this.pnlGridsSection.SuspendLayout();
            this.scGrids.Panel1.SuspendLayout();
            this.scGrids.Panel2.SuspendLayout();
            this.scGrids.SuspendLayout();
            this.pnlSummaryGrid.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvSummary)).BeginInit();
            this.pnlSummaryLabel.SuspendLayout();
            this.pnlDetailsGrid.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvDetailsGrid)).BeginInit();
            this.pnlDetailsLabel.SuspendLayout();
            this.pnlFooterSection.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlFullForm
            // 
            this.pnlFullForm.Controls.Add(this.pnlGridsSection);
            this.pnlFullForm.Controls.Add(this.pnlFooterSection);
            resources.ApplyResources(this.pnlFullForm, "pnlFullForm");
            this.pnlFullForm.Name = "pnlFullForm";
            // 
            // pnlGridsSection
            // 
            this.pnlGridsSection.Controls.Add(this.scGrids);
            resources.ApplyResources(this.pnlGridsSection, "pnlGridsSection");
            this.pnlGridsSection.Name = "pnlGridsSection";
            // 
            // scGrids
            // 
            resources.ApplyResources(this.scGrids, "scGrids");
            this.scGrids.Name = "scGrids";
            // 
            // scGrids.Panel1
            // 
            this.scGrids.Panel1.Controls.Add(this.pnlSummaryGrid);
            this.scGrids.Panel1.Controls.Add(this.pnlSummaryLabel);
            // 
            // scGrids.Panel2
            // 
            this.scGrids.Panel2.Controls.Add(this.pnlDetailsGrid);
            this.scGrids.Panel2.Controls.Add(this.pnlDetailsLabel);
            // 
            // pnlSummaryGrid
            // 
            this.pnlSummaryGrid.Controls.Add(this.dgvSummary);
            resources.ApplyResources(this.pnlSummaryGrid, "pnlSummaryGrid");
            this.pnlSummaryGrid.Name = "pnlSummaryGrid";
            // 
            // dgvSummary
            // 
            this.dgvSummary.AllowUserToAddRows = false;
            this.dgvSummary.AllowUserToDeleteRows = false;
            this.dgvSummary.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells;
            this.dgvSummary.CausesValidation = false;
            this.dgvSummary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvSummary.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.sumLineType,
            this.sumInvoicedPrice,
            this.sumBACPrice,
            this.sumBranchListPrice,
            this.sumElvovioListPrice,
            this.sumNetPrice,
            this.sumDiscPctOffBranchList,
            this.sumDiscPctOffElvovioList});
            resources.ApplyResources(this.dgvSummary, "dgvSummary");
            this.dgvSummary.Name = "dgvSummary";
            this.dgvSummary.RowHeadersVisible = false;
            // 
            // pnlSummaryLabel
            // 
            this.pnlSummaryLabel.Controls.Add(this.lblSummary);
            resources.ApplyResources(this.pnlSummaryLabel, "pnlSummaryLabel");
            this.pnlSummaryLabel.Name = "pnlSummaryLabel";
            // 
            // lblSummary
            // 
            resources.ApplyResources(this.lblSummary, "lblSummary");
            this.lblSummary.Name = "lblSummary";
            // 
            // pnlDetailsGrid
            // 
            this.pnlDetailsGrid.Controls.Add(this.dgvDetailsGrid);
            resources.ApplyResources(this.pnlDetailsGrid, "pnlDetailsGrid");
            this.pnlDetailsGrid.Name = "pnlDetailsGrid";
            // 
            // dgvDetailsGrid
            // 
            this.dgvDetailsGrid.AllowUserToAddRows = false;
            this.dgvDetailsGrid.AllowUserToDeleteRows = false;
            this.dgvDetailsGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells;
            this.dgvDetailsGrid.CausesValidation = false;
            this.dgvDetailsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvDetailsGrid.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.QuoteLineNumber,
            this.POLineNumber,
            this.LineType,
            this.Description,
            this.InvoicedDate,
            this.InvoicedPrice,
            this.BACPrice,
            this.BranchListPrice,
            this.ElvovioListPrice,
            this.NetPrice,
            this.DiscPctOffBranchList,
            this.DiscPctOffElvovioList});
            resources.ApplyResources(this.dgvDetailsGrid, "dgvDetailsGrid");
            this.dgvDetailsGrid.Name = "dgvDetailsGrid";
            this.dgvDetailsGrid.RowHeadersVisible = false;
            // 
            // QuoteLineNumber
            // 
            dataGridViewCellStyle1.Format = "N0";
            dataGridViewCellStyle1.NullValue = null;
            this.QuoteLineNumber.DefaultCellStyle = dataGridViewCellStyle1;
            resources.ApplyResources(this.QuoteLineNumber, "QuoteLineNumber");
            this.QuoteLineNumber.Name = "QuoteLineNumber";
            this.QuoteLineNumber.ReadOnly = true;
            // 
            // POLineNumber
            // 
            dataGridViewCellStyle2.Format = "N0";
            dataGridViewCellStyle2.NullValue = null;
            this.POLineNumber.DefaultCellStyle = dataGridViewCellStyle2;
            resources.ApplyResources(this.POLineNumber, "POLineNumber");
            this.POLineNumber.Name = "POLineNumber";
            this.POLineNumber.ReadOnly = true;
            // 
            // LineType
            // 
            resources.ApplyResources(this.LineType, "LineType");
            this.LineType.Name = "LineType";
            this.LineType.ReadOnly = true;
            // 
            // Description
            // 
            this.Description.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            resources.ApplyResources(this.Description, "Description");
            this.Description.Name = "Description";
            this.Description.ReadOnly = true;
            // 
            // InvoicedDate
            // 
            resources.ApplyResources(this.InvoicedDate, "InvoicedDate");
            this.InvoicedDate.Name = "InvoicedDate";
            this.InvoicedDate.ReadOnly = true;
            // 
            // InvoicedPrice
            // 
            resources.ApplyResources(this.InvoicedPrice, "InvoicedPrice");
            this.InvoicedPrice.Name = "InvoicedPrice";
            this.InvoicedPrice.ReadOnly = true;
            // 
            // BACPrice
            // 
            resources.ApplyResources(this.BACPrice, "BACPrice");
            this.BACPrice.Name = "BACPrice";
            this.BACPrice.ReadOnly = true;
            // 
            // BranchListPrice
            // 
            resources.ApplyResources(this.BranchListPrice, "BranchListPrice");
            this.BranchListPrice.Name = "BranchListPrice";
            this.BranchListPrice.ReadOnly = true;
            // 
            // ElvovioListPrice
            // 
            resources.ApplyResources(this.ElvovioListPrice, "ElvovioListPrice");
            this.ElvovioListPrice.Name = "ElvovioListPrice";
            this.ElvovioListPrice.ReadOnly = true;
            // 
            // NetPrice
            // 
            resources.ApplyResources(this.NetPrice, "NetPrice");
            this.NetPrice.Name = "NetPrice";
            this.NetPrice.ReadOnly = true;
            // 
            // DiscPctOffBranchList
            // 
            resources.ApplyResources(this.DiscPctOffBranchList, "DiscPctOffBranchList");
            this.DiscPctOffBranchList.Name = "DiscPctOffBranchList";
            this.DiscPctOffBranchList.ReadOnly = true;
            // 
            // DiscPctOffElvovioList
            // 
            resources.ApplyResources(this.DiscPctOffElvovioList, "DiscPctOffElvovioList");
            this.DiscPctOffElvovioList.Name = "DiscPctOffElvovioList";
            this.DiscPctOffElvovioList.ReadOnly = true;
            // 
            // pnlDetailsLabel
            // 
            this.pnlDetailsLabel.Controls.Add(this.lblDetails);
            resources.ApplyResources(this.pnlDetailsLabel, "pnlDetailsLabel");
            this.pnlDetailsLabel.Name = "pnlDetailsLabel";
            // 
            // lblDetails
            // 
            resources.ApplyResources(this.lblDetails, "lblDetails");
            this.lblDetails.Name = "lblDetails";
            // 
            // pnlFooterSection
            // 
            this.pnlFooterSection.Controls.Add(this.lblActualDiscPct);
            this.pnlFooterSection.Controls.Add(this.txtActualDiscPct);
            this.pnlFooterSection.Controls.Add(this.lblMinMaxDiscPct);
            this.pnlFooterSection.Controls.Add(this.txtMinMaxDiscPct);
            this.pnlFooterSection.Controls.Add(this.lblAccountStatus);
            this.pnlFooterSection.Controls.Add(this.txtAccountStatus);
            this.pnlFooterSection.Controls.Add(this.lblMarketSegment);
            this.pnlFooterSection.Controls.Add(this.txtMarketSegment);
            this.pnlFooterSection.Controls.Add(this.lblBusinessSegment);
            this.pnlFooterSection.Controls.Add(this.txtBusinessSegment);
            this.pnlFooterSection.Controls.Add(this.txtTotalCreditPrice);
            this.pnlFooterSection.Controls.Add(this.lblTotalCreditPrice);
            this.pnlFooterSection.Controls.Add(this.btnOK);
            this.pnlFooterSection.Controls.Add(this.btnExportToCSV);
            this.pnlFooterSection.Controls.Add(this.btnDisclaimer);
            resources.ApplyResources(this.pnlFooterSection, "pnlFooterSection");
            this.pnlFooterSection.Name = "pnlFooterSection";
            // 
            // lblActualDiscPct
            // 
            resources.ApplyResources(this.lblActualDiscPct, "lblActualDiscPct");
            this.lblActualDiscPct.Name = "lblActualDiscPct";
            // 
            // txtActualDiscPct
            // 
            resources.ApplyResources(this.txtActualDiscPct, "txtActualDiscPct");
            this.txtActualDiscPct.Name = "txtActualDiscPct";
            this.txtActualDiscPct.ReadOnly = true;
            // 
            // lblMinMaxDiscPct
            // 
            resources.ApplyResources(this.lblMinMaxDiscPct, "lblMinMaxDiscPct");
            this.lblMinMaxDiscPct.Name = "lblMinMaxDiscPct";
            // 
            // txtMinMaxDiscPct
            // 
            resources.ApplyResources(this.txtMinMaxDiscPct, "txtMinMaxDiscPct");
            this.txtMinMaxDiscPct.Name = "txtMinMaxDiscPct";
            this.txtMinMaxDiscPct.ReadOnly = true;
            // 
            // lblAccountStatus
            // 
            resources.ApplyResources(this.lblAccountStatus, "lblAccountStatus");
            this.lblAccountStatus.Name = "lblAccountStatus";
            // 
            // txtAccountStatus
            // 
            resources.ApplyResources(this.txtAccountStatus, "txtAccountStatus");
            this.txtAccountStatus.Name = "txtAccountStatus";
            this.txtAccountStatus.ReadOnly = true;
            // 
            // lblMarketSegment
            // 
            resources.ApplyResources(this.lblMarketSegment, "lblMarketSegment");
            this.lblMarketSegment.Name = "lblMarketSegment";
            // 
            // txtMarketSegment
            // 
            resources.ApplyResources(this.txtMarketSegment, "txtMarketSegment");
            this.txtMarketSegment.Name = "txtMarketSegment";
            this.txtMarketSegment.ReadOnly = true;
            // 
            // lblBusinessSegment
            // 
            resources.ApplyResources(this.lblBusinessSegment, "lblBusinessSegment");
            this.lblBusinessSegment.Name = "lblBusinessSegment";
            // 
            // txtBusinessSegment
            // 
            resources.ApplyResources(this.txtBusinessSegment, "txtBusinessSegment");
            this.txtBusinessSegment.Name = "txtBusinessSegment";
            this.txtBusinessSegment.ReadOnly = true;
            // 
            // txtTotalCreditPrice
            // 
            resources.ApplyResources(this.txtTotalCreditPrice, "txtTotalCreditPrice");
            this.txtTotalCreditPrice.Name = "txtTotalCreditPrice";
            this.txtTotalCreditPrice.ReadOnly = true;
            // 
            // lblTotalCreditPrice
            // 
            resources.ApplyResources(this.lblTotalCreditPrice, "lblTotalCreditPrice");
            this.lblTotalCreditPrice.Name = "lblTotalCreditPrice";
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnExportToCSV
            // 
            resources.ApplyResources(this.btnExportToCSV, "btnExportToCSV");
            this.btnExportToCSV.Name = "btnExportToCSV";
            this.btnExportToCSV.UseVisualStyleBackColor = true;
            this.btnExportToCSV.Click += new System.EventHandler(this.btnExportToCSV_Click);
            // 
            // btnDisclaimer
            // 
            resources.ApplyResources(this.btnDisclaimer, "btnDisclaimer");
            this.btnDisclaimer.Name = "btnDisclaimer";
            this.btnDisclaimer.UseVisualStyleBackColor = true;
            this.btnDisclaimer.Click += new System.EventHandler(this.btnDisclaimer_Click);
            // 
            // sumLineType
            // 
            this.sumLineType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            resources.ApplyResources(this.sumLineType, "sumLineType");
            this.sumLineType.Name = "sumLineType";
            this.sumLineType.ReadOnly = true;
            this.sumLineType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // sumInvoicedPrice
            // 
            resources.ApplyResources(this.sumInvoicedPrice, "sumInvoicedPrice");
            this.sumInvoicedPrice.Name = "sumInvoicedPrice";
            this.sumInvoicedPrice.ReadOnly = true;
            this.sumInvoicedPrice.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // sumBACPrice
            // 
            resources.ApplyResources(this.sumBACPrice, "sumBACPrice");
            this.sumBACPrice.Name = "sumBACPrice";
            this.sumBACPrice.ReadOnly = true;
            this.sumBACPrice.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // sumBranchListPrice
            // 
            resources.ApplyResources(this.sumBranchListPrice, "sumBranchListPrice");
            this.sumBranchListPrice.Name = "sumBranchListPrice";
            this.sumBranchListPrice.ReadOnly = true;
            this.sumBranchListPrice.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // sumElvovioListPrice
            // 
            resources.ApplyResources(this.sumElvovioListPrice, "sumElvovioListPrice");
            this.sumElvovioListPrice.Name = "sumElvovioListPrice";
            this.sumElvovioListPrice.ReadOnly = true;
            this.sumElvovioListPrice.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // sumNetPrice
            // 
            resources.ApplyResources(this.sumNetPrice, "sumNetPrice");
            this.sumNetPrice.Name = "sumNetPrice";
            this.sumNetPrice.ReadOnly = true;
            this.sumNetPrice.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // sumDiscPctOffBranchList
            // 
            resources.ApplyResources(this.sumDiscPctOffBranchList, "sumDiscPctOffBranchList");
            this.sumDiscPctOffBranchList.Name = "sumDiscPctOffBranchList";
            this.sumDiscPctOffBranchList.ReadOnly = true;
            this.sumDiscPctOffBranchList.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // sumDiscPctOffElvovioList
            // 
            resources.ApplyResources(this.sumDiscPctOffElvovioList, "sumDiscPctOffElvovioList");
            this.sumDiscPctOffElvovioList.Name = "sumDiscPctOffElvovioList";
            this.sumDiscPctOffElvovioList.ReadOnly = true;
            this.sumDiscPctOffElvovioList.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // FormCreditCalculation
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlFullForm);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormCreditCalculation";
            this.ShowInTaskbar = false;
            this.pnlFullForm.ResumeLayout(false);
            this.pnlGridsSection.ResumeLayout(false);
            this.scGrids.Panel1.ResumeLayout(false);
            this.scGrids.Panel2.ResumeLayout(false);
            this.scGrids.ResumeLayout(false);
            this.pnlSummaryGrid.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvSummary)).EndInit();
            this.pnlSummaryLabel.ResumeLayout(false);
            this.pnlSummaryLabel.PerformLayout();
            this.pnlDetailsGrid.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvDetailsGrid)).EndInit();
            this.pnlDetailsLabel.ResumeLayout(false);
            this.pnlDetailsLabel.PerformLayout();
            this.pnlFooterSection.ResumeLayout(false);
            this.pnlFooterSection.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel pnlFullForm;
        private System.Windows.Forms.Panel pnlGridsSection;
        private System.Windows.Forms.Panel pnlFooterSection;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnExportToCSV;
        private System.Windows.Forms.Button btnDisclaimer;
        private System.Windows.Forms.TextBox txtTotalCreditPrice;
        private System.Windows.Forms.Label lblTotalCreditPrice;
        private System.Windows.Forms.SplitContainer scGrids;
        private System.Windows.Forms.Panel pnlSummaryGrid;
        private System.Windows.Forms.Panel pnlSummaryLabel;
        private System.Windows.Forms.Panel pnlDetailsGrid;
        private System.Windows.Forms.Panel pnlDetailsLabel;
        private System.Windows.Forms.DataGridView dgvSummary;
        private System.Windows.Forms.Label lblSummary;
        private System.Windows.Forms.DataGridView dgvDetailsGrid;
        private System.Windows.Forms.Label lblDetails;
        private System.Windows.Forms.Label lblBusinessSegment;
        private System.Windows.Forms.TextBox txtBusinessSegment;
        private System.Windows.Forms.Label lblAccountStatus;
        private System.Windows.Forms.TextBox txtAccountStatus;
        private System.Windows.Forms.Label lblMarketSegment;
        private System.Windows.Forms.TextBox txtMarketSegment;
        private System.Windows.Forms.Label lblMinMaxDiscPct;
        private System.Windows.Forms.TextBox txtMinMaxDiscPct;
        private System.Windows.Forms.Label lblActualDiscPct;
        private System.Windows.Forms.TextBox txtActualDiscPct;
        private System.Windows.Forms.DataGridViewTextBoxColumn QuoteLineNumber;
        private System.Windows.Forms.DataGridViewTextBoxColumn POLineNumber;
        private System.Windows.Forms.DataGridViewTextBoxColumn LineType;
        private System.Windows.Forms.DataGridViewTextBoxColumn Description;
        private System.Windows.Forms.DataGridViewTextBoxColumn InvoicedDate;
        private System.Windows.Forms.DataGridViewTextBoxColumn InvoicedPrice;
        private System.Windows.Forms.DataGridViewTextBoxColumn BACPrice;
        private System.Windows.Forms.DataGridViewTextBoxColumn BranchListPrice;
        private System.Windows.Forms.DataGridViewTextBoxColumn ElvovioListPrice;
        private System.Windows.Forms.DataGridViewTextBoxColumn NetPrice;
        private System.Windows.Forms.DataGridViewTextBoxColumn DiscPctOffBranchList;
        private System.Windows.Forms.DataGridViewTextBoxColumn DiscPctOffElvovioList;
        private System.Windows.Forms.DataGridViewTextBoxColumn sumLineType;
        private System.Windows.Forms.DataGridViewTextBoxColumn sumInvoicedPrice;
        private System.Windows.Forms.DataGridViewTextBoxColumn sumBACPrice;
        private System.Windows.Forms.DataGridViewTextBoxColumn sumBranchListPrice;
        private System.Windows.Forms.DataGridViewTextBoxColumn sumElvovioListPrice;
        private System.Windows.Forms.DataGridViewTextBoxColumn sumNetPrice;
        private System.Windows.Forms.DataGridViewTextBoxColumn sumDiscPctOffBranchList;
        private System.Windows.Forms.DataGridViewTextBoxColumn sumDiscPctOffElvovioList;
    }
}
