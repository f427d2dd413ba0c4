namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls
{
    partial class ExcludeIncludeActionControl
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
            this.panel1 = new System.Windows.Forms.Panel();
            this.radAdd = new System.Windows.Forms.RadioButton();
            this.radRemove = new System.Windows.Forms.RadioButton();
            this.label1 = new System.Windows.Forms.Label();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            this.panel1.Controls.Add(this.radAdd);
            this.panel1.Controls.Add(this.radRemove);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(590, 20);
            this.panel1.TabIndex = 0;
            this.radAdd.AutoSize = true;
            this.radAdd.Dock = System.Windows.Forms.DockStyle.Left;
            this.radAdd.Location = new System.Drawing.Point(65, 0);
            this.radAdd.Name = "radAdd";
            this.radAdd.Size = new System.Drawing.Size(84, 20);
            this.radAdd.TabIndex = 1;
            this.radAdd.TabStop = true;
            this.radAdd.Text = "Add Back In";
            this.radAdd.UseVisualStyleBackColor = true;
            this.radAdd.CheckedChanged += new System.EventHandler(this.radAdd_CheckedChanged);
            this.radRemove.AutoSize = true;
            this.radRemove.Dock = System.Windows.Forms.DockStyle.Left;
            this.radRemove.Location = new System.Drawing.Point(0, 0);
            this.radRemove.Name = "radRemove";
            this.radRemove.Size = new System.Drawing.Size(65, 20);
            this.radRemove.TabIndex = 0;
            this.radRemove.TabStop = true;
            this.radRemove.Text = "Remove";
            this.radRemove.UseVisualStyleBackColor = true;
            this.radRemove.CheckedChanged += new System.EventHandler(this.radRemove_CheckedChanged);
            this.label1.AutoSize = true;
            this.label1.Dock = System.Windows.Forms.DockStyle.Top;
            this.label1.Location = new System.Drawing.Point(0, 20);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(462, 13);
            this.label1.TabIndex = 1;
            this.label1.Text = "Select \"Remove\" to exclude the target.  Select \"Add Back In\" to undo a previous exclusion rule.";
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.panel1);
            this.Name = "ExcludeIncludeActionControl";
            this.Size = new System.Drawing.Size(590, 45);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion

        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.RadioButton radAdd;
        private System.Windows.Forms.RadioButton radRemove;
        private System.Windows.Forms.Label label1;
    }
}
