namespace WeltaRia {
    partial class LineItemHeaderGrid {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LineItemHeaderGrid));
            this.iGrid1 = new TenTec.Windows.iGridLib.iGrid();
            ((System.ComponentModel.ISupportInitialize)(this.iGrid1)).BeginInit();
            this.SuspendLayout();
            // 
            // iGrid1
            // 
            this.iGrid1.BorderStyle = TenTec.Windows.iGridLib.iGBorderStyle.System;
            resources.ApplyResources(this.iGrid1, "iGrid1");
            this.iGrid1.GroupBox.Visible = true;
            this.iGrid1.Name = "iGrid1";
            this.iGrid1.RowHeader.Visible = true;
            this.iGrid1.BeforeCommitEdit += new TenTec.Windows.iGridLib.iGBeforeCommitEditEventHandler(this.iGrid1_BeforeCommitEdit);
            // 
            // LineItemHeaderGrid
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.iGrid1);
            this.Name = "LineItemHeaderGrid";
            ((System.ComponentModel.ISupportInitialize)(this.iGrid1)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        private TenTec.Windows.iGridLib.iGrid iGrid1;
    }
}
