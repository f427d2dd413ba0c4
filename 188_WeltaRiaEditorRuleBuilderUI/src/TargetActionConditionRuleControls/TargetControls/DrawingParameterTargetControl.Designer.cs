namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.TargetControls
{
    partial class DrawingParameterTargetControl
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
            this.pnlPricingModifier = new System.Windows.Forms.Panel();
            this.cbxDrawingParameter = new System.Windows.Forms.ComboBox();
            this.label5 = new System.Windows.Forms.Label();
            this.pnlPricingModifier.SuspendLayout();
            this.SuspendLayout();
            this.pnlPricingModifier.AutoSize = true;
            this.pnlPricingModifier.Controls.Add(this.cbxDrawingParameter);
            this.pnlPricingModifier.Controls.Add(this.label5);
            this.pnlPricingModifier.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlPricingModifier.Location = new System.Drawing.Point(0, 0);
            this.pnlPricingModifier.Name = "pnlPricingModifier";
            this.pnlPricingModifier.Size = new System.Drawing.Size(602, 21);
            this.pnlPricingModifier.TabIndex = 1;
            this.cbxDrawingParameter.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxDrawingParameter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxDrawingParameter.FormattingEnabled = true;
            this.cbxDrawingParameter.Location = new System.Drawing.Point(100, 0);
            this.cbxDrawingParameter.Name = "cbxDrawingParameter";
            this.cbxDrawingParameter.Size = new System.Drawing.Size(502, 21);
            this.cbxDrawingParameter.TabIndex = 0;
            this.cbxDrawingParameter.SelectedIndexChanged += new System.EventHandler(this.cbxDrawingParameter_SelectedIndexChanged);
            this.label5.AutoSize = true;
            this.label5.Dock = System.Windows.Forms.DockStyle.Left;
            this.label5.Location = new System.Drawing.Point(0, 0);
            this.label5.Name = "label5";
            this.label5.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label5.Size = new System.Drawing.Size(100, 17);
            this.label5.TabIndex = 0;
            this.label5.Text = "Drawing Parameter:";
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Controls.Add(this.pnlPricingModifier);
            this.Name = "DrawingParameterTargetControl";
            this.Size = new System.Drawing.Size(602, 28);
            this.pnlPricingModifier.ResumeLayout(false);
            this.pnlPricingModifier.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion

        private System.Windows.Forms.Panel pnlPricingModifier;
        private System.Windows.Forms.ComboBox cbxDrawingParameter;
        private System.Windows.Forms.Label label5;
    }
}
