namespace WeltaRiaEditor.RuleBuilder.UI.Forms
{
    partial class RuleDetailsForm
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RuleDetailsForm));
            this.btnSave = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.oRuleDetailsControl = new WeltaRiaEditor.RuleBuilder.UI.RuleDetailsControl();
            this.btnCustomFunctions = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // btnSave
            // 
            this.btnSave.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnSave.Location = new System.Drawing.Point(648, 578);
            this.btnSave.Name = "btnSave";
            this.btnSave.Size = new System.Drawing.Size(75, 23);
            this.btnSave.TabIndex = 0;
            this.btnSave.Text = "&Save";
            this.btnSave.UseVisualStyleBackColor = true;
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(729, 578);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 1;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // oRuleDetailsControl
            // 
            this.oRuleDetailsControl.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.oRuleDetailsControl.Location = new System.Drawing.Point(0, 0);
            this.oRuleDetailsControl.Name = "oRuleDetailsControl";
            this.oRuleDetailsControl.ShadowCopySourceRule = false;
            this.oRuleDetailsControl.Size = new System.Drawing.Size(804, 576);
            this.oRuleDetailsControl.SourceRule = null;
            this.oRuleDetailsControl.TabIndex = 0;
            this.oRuleDetailsControl.AddEditTableLookupClicked += new System.EventHandler(this.oRuleDetailsControl_AddEditTableLookupClicked);
            // 
            // btnCustomFunctions
            // 
            this.btnCustomFunctions.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnCustomFunctions.Location = new System.Drawing.Point(0, 578);
            this.btnCustomFunctions.Name = "btnCustomFunctions";
            this.btnCustomFunctions.Size = new System.Drawing.Size(134, 23);
            this.btnCustomFunctions.TabIndex = 2;
            this.btnCustomFunctions.Text = "C&ustom Functions";
            this.btnCustomFunctions.UseVisualStyleBackColor = true;
            this.btnCustomFunctions.Visible = false;
            this.btnCustomFunctions.Click += new System.EventHandler(this.btnCustomFunctions_Click);
            // 
            // RuleDetailsForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(804, 601);
            this.MinimumSize = new System.Drawing.Size(640, 480);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.btnCustomFunctions);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.oRuleDetailsControl);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MinimizeBox = false;
            this.Name = "RuleDetailsForm";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Rule Details";
            this.ResumeLayout(false);

        }

        #endregion

        private WeltaRiaEditor.RuleBuilder.UI.RuleDetailsControl oRuleDetailsControl;
        private System.Windows.Forms.Button btnSave;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnCustomFunctions;

        private WeltaRiaEditor.PKScriptGenerator.SimpleRule oSourceRule;
    }
}
