namespace WeltaRiaEditor.RuleBuilder.UI
{
	partial class RuleDetailsControl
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

		private void InitializeComponent()
		{
			this.oTargetActionConditionRuleDetailsControl = new WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.TargetActionConditionRuleDetailsControl();
			this.SuspendLayout();
			// 
			// oTargetActionConditionRuleDetailsControl
			// 
			this.oTargetActionConditionRuleDetailsControl.Dock = System.Windows.Forms.DockStyle.Fill;
			this.oTargetActionConditionRuleDetailsControl.Location = new System.Drawing.Point(0, 0);
			this.oTargetActionConditionRuleDetailsControl.Name = "oTargetActionConditionRuleDetailsControl";
			this.oTargetActionConditionRuleDetailsControl.Size = new System.Drawing.Size(353, 395);
			this.oTargetActionConditionRuleDetailsControl.SourceRule = null;
			this.oTargetActionConditionRuleDetailsControl.TabIndex = 0;
			this.oTargetActionConditionRuleDetailsControl.AddEditTableLookupClicked += new System.EventHandler(this.oTargetActionConditionRuleDetailsControl_AddEditTableLookupClicked);
			// 
			// RuleDetailsControl
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.Controls.Add(this.oTargetActionConditionRuleDetailsControl);
			this.Name = "RuleDetailsControl";
			this.Size = new System.Drawing.Size(353, 395);
			this.ResumeLayout(false);
		}

		private WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.TargetActionConditionRuleDetailsControl oTargetActionConditionRuleDetailsControl;
	}
}
