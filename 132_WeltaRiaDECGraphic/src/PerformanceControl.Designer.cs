namespace WeltaRia.DECGraphic
{
    partial class PerformanceControl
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

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PerformanceControl));
            this.iGridPerformance = new TenTec.Windows.iGridLib.iGrid();
            this.iGrid1DefaultCellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGrid1DefaultColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGrid1RowTextColCellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.tsbExpand = new System.Windows.Forms.ToolStripButton();
            this.tsbCollapse = new System.Windows.Forms.ToolStripButton();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.iGridPerformance)).BeginInit();
            this.toolStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // iGridPerformance
            // 
            this.iGridPerformance.DefaultCol.CellStyle = this.iGrid1DefaultCellStyle;
            this.iGridPerformance.DefaultCol.ColHdrStyle = this.iGrid1DefaultColHdrStyle;
            resources.ApplyResources(this.iGridPerformance, "iGridPerformance");
            this.iGridPerformance.Header.AllowPress = false;
            this.iGridPerformance.Name = "iGridPerformance";
            this.iGridPerformance.RowHeader.Visible = true;
            this.iGridPerformance.RowMode = true;
            this.iGridPerformance.SelectionMode = TenTec.Windows.iGridLib.iGSelectionMode.MultiExtended;
            this.iGridPerformance.ColHdrMouseEnter += new TenTec.Windows.iGridLib.iGColHdrMouseEnterLeaveEventHandler(this.iGridPerformance_ColHdrMouseEnter);
            this.iGridPerformance.ColHdrMouseLeave += new TenTec.Windows.iGridLib.iGColHdrMouseEnterLeaveEventHandler(this.iGridPerformance_ColHdrMouseLeave);
            this.iGridPerformance.CellMouseEnter += new TenTec.Windows.iGridLib.iGCellMouseEnterLeaveEventHandler(this.iGridPerformance_CellMouseEnter);
            this.iGridPerformance.CellMouseLeave += new TenTec.Windows.iGridLib.iGCellMouseEnterLeaveEventHandler(this.iGridPerformance_CellMouseLeave);
            this.iGridPerformance.SelectionChanged += new System.EventHandler(this.iGridPerformance_SelectionChanged);
            // 
            // toolStrip1
            // 
            this.toolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbExpand,
            this.tsbCollapse});
            resources.ApplyResources(this.toolStrip1, "toolStrip1");
            this.toolStrip1.Name = "toolStrip1";
            // 
            // tsbExpand
            // 
            this.tsbExpand.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.tsbExpand, "tsbExpand");
            this.tsbExpand.Name = "tsbExpand";
            this.tsbExpand.Click += new System.EventHandler(this.tsbExpand_Click);
            // 
            // tsbCollapse
            // 
            this.tsbCollapse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.tsbCollapse, "tsbCollapse");
            this.tsbCollapse.Name = "tsbCollapse";
            this.tsbCollapse.Click += new System.EventHandler(this.tsbCollapse_Click);
            // 
            // PerformanceControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.iGridPerformance);
            this.Controls.Add(this.toolStrip1);
            this.Name = "PerformanceControl";
            ((System.ComponentModel.ISupportInitialize)(this.iGridPerformance)).EndInit();
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private TenTec.Windows.iGridLib.iGrid iGridPerformance;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1DefaultCellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGrid1DefaultColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1RowTextColCellStyle;
        private System.Windows.Forms.ToolStrip toolStrip1;
        private System.Windows.Forms.ToolStripButton tsbExpand;
        private System.Windows.Forms.ToolStripButton tsbCollapse;
        private System.Windows.Forms.ToolTip toolTip1;

    }
}
