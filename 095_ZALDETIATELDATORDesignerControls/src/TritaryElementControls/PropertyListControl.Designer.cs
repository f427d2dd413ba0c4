namespace ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls
{
    partial class PropertyListControl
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
            this.pnlPropertyControls = new System.Windows.Forms.Panel();
            this.SuspendLayout();
            // 
            // pnlPropertyControls
            // 
            this.pnlPropertyControls.AutoScroll = true;
            this.pnlPropertyControls.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlPropertyControls.Location = new System.Drawing.Point(0, 0);
            this.pnlPropertyControls.Name = "pnlPropertyControls";
            this.pnlPropertyControls.Size = new System.Drawing.Size(234, 318);
            this.pnlPropertyControls.TabIndex = 0;
            // 
            // PropertyListControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlPropertyControls);
            this.Name = "PropertyListControl";
            this.Size = new System.Drawing.Size(234, 318);
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.Panel pnlPropertyControls;
    }
}
