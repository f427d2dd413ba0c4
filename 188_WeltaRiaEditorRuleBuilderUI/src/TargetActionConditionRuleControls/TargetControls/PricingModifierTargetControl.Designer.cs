namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.TargetControls
{
    partial class PricingModifierTargetControl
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
            this.cbxPricingModifier = new System.Windows.Forms.ComboBox();
            this.label5 = new System.Windows.Forms.Label();
            this.pnlPricingModifier.SuspendLayout();
            this.SuspendLayout();
            this.pnlPricingModifier.AutoSize = true;
            this.pnlPricingModifier.Controls.Add(this.cbxPricingModifier);
            this.pnlPricingModifier.Controls.Add(this.label5);
            this.pnlPricingModifier.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlPricingModifier.Location = new System.Drawing.Point(0, 0);
            this.pnlPricingModifier.Name = "pnlPricingModifier";
            this.pnlPricingModifier.Size = new System.Drawing.Size(765, 21);
            this.pnlPricingModifier.TabIndex = 0;
            this.cbxPricingModifier.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxPricingModifier.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxPricingModifier.FormattingEnabled = true;
            this.cbxPricingModifier.Location = new System.Drawing.Point(82, 0);
            this.cbxPricingModifier.Name = "cbxPricingModifier";
            this.cbxPricingModifier.Size = new System.Drawing.Size(683, 21);
            this.cbxPricingModifier.TabIndex = 0;
            this.cbxPricingModifier.SelectedIndexChanged += new System.EventHandler(this.cbxPricingModifier_SelectedIndexChanged);
            this.cbxPricingModifier.SelectedValueChanged += new System.EventHandler(this.cbxPricingModifier_SelectedValueChanged);
            this.label5.AutoSize = true;
            this.label5.Dock = System.Windows.Forms.DockStyle.Left;
            this.label5.Location = new System.Drawing.Point(0, 0);
            this.label5.Name = "label5";
            this.label5.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label5.Size = new System.Drawing.Size(82, 17);
            this.label5.TabIndex = 0;
            this.label5.Text = "Pricing Modifier:";
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Controls.Add(this.pnlPricingModifier);
            this.Name = "PricingModifierTargetControl";
            this.Size = new System.Drawing.Size(765, 27);
            this.pnlPricingModifier.ResumeLayout(false);
            this.pnlPricingModifier.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion

        private System.Windows.Forms.Panel pnlPricingModifier;
        private System.Windows.Forms.ComboBox cbxPricingModifier;
        private System.Windows.Forms.Label label5;
    }
}
