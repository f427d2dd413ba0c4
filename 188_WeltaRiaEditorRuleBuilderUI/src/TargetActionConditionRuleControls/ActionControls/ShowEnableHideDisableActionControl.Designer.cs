namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls
{
    partial class ShowEnableHideDisableActionControl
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
            this.gbVisibilityOptions = new System.Windows.Forms.GroupBox();
            this.chkHide = new System.Windows.Forms.CheckBox();
            this.chkShow = new System.Windows.Forms.CheckBox();
            this.gbStateOptions = new System.Windows.Forms.GroupBox();
            this.chkDisable = new System.Windows.Forms.CheckBox();
            this.chkEnable = new System.Windows.Forms.CheckBox();
            this.pnlStandardFilterFunctions = new System.Windows.Forms.Panel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.radCustomFilterFunctions = new System.Windows.Forms.RadioButton();
            this.radStandardFilterFunctions = new System.Windows.Forms.RadioButton();
            this.pnlCustomFilterFunctions = new System.Windows.Forms.Panel();
            this.cbxCustomFunction = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.gbVisibilityOptions.SuspendLayout();
            this.gbStateOptions.SuspendLayout();
            this.pnlStandardFilterFunctions.SuspendLayout();
            this.panel2.SuspendLayout();
            this.pnlCustomFilterFunctions.SuspendLayout();
            this.SuspendLayout();
            // 
            // gbVisibilityOptions
            // 
            this.gbVisibilityOptions.Controls.Add(this.chkHide);
            this.gbVisibilityOptions.Controls.Add(this.chkShow);
            this.gbVisibilityOptions.Dock = System.Windows.Forms.DockStyle.Top;
            this.gbVisibilityOptions.Location = new System.Drawing.Point(0, 0);
            this.gbVisibilityOptions.Name = "gbVisibilityOptions";
            this.gbVisibilityOptions.Size = new System.Drawing.Size(610, 40);
            this.gbVisibilityOptions.TabIndex = 0;
            this.gbVisibilityOptions.TabStop = false;
            this.gbVisibilityOptions.Text = "Visibility";
            // 
            // chkHide
            // 
            this.chkHide.AutoSize = true;
            this.chkHide.Dock = System.Windows.Forms.DockStyle.Left;
            this.chkHide.Location = new System.Drawing.Point(56, 16);
            this.chkHide.Name = "chkHide";
            this.chkHide.Size = new System.Drawing.Size(48, 21);
            this.chkHide.TabIndex = 1;
            this.chkHide.Text = "Hide";
            this.chkHide.UseVisualStyleBackColor = true;
            this.chkHide.CheckedChanged += new System.EventHandler(this.chkHide_CheckedChanged);
            // 
            // chkShow
            // 
            this.chkShow.AutoSize = true;
            this.chkShow.Dock = System.Windows.Forms.DockStyle.Left;
            this.chkShow.Location = new System.Drawing.Point(3, 16);
            this.chkShow.Name = "chkShow";
            this.chkShow.Size = new System.Drawing.Size(53, 21);
            this.chkShow.TabIndex = 0;
            this.chkShow.Text = "Show";
            this.chkShow.UseVisualStyleBackColor = true;
            this.chkShow.CheckedChanged += new System.EventHandler(this.chkShow_CheckedChanged);
            // 
            // gbStateOptions
            // 
            this.gbStateOptions.Controls.Add(this.chkDisable);
            this.gbStateOptions.Controls.Add(this.chkEnable);
            this.gbStateOptions.Dock = System.Windows.Forms.DockStyle.Top;
            this.gbStateOptions.Location = new System.Drawing.Point(0, 40);
            this.gbStateOptions.Name = "gbStateOptions";
            this.gbStateOptions.Size = new System.Drawing.Size(610, 40);
            this.gbStateOptions.TabIndex = 1;
            this.gbStateOptions.TabStop = false;
            this.gbStateOptions.Text = "State";
            // 
            // chkDisable
            // 
            this.chkDisable.AutoSize = true;
            this.chkDisable.Dock = System.Windows.Forms.DockStyle.Left;
            this.chkDisable.Location = new System.Drawing.Point(62, 16);
            this.chkDisable.Name = "chkDisable";
            this.chkDisable.Size = new System.Drawing.Size(61, 21);
            this.chkDisable.TabIndex = 1;
            this.chkDisable.Text = "Disable";
            this.chkDisable.UseVisualStyleBackColor = true;
            this.chkDisable.CheckedChanged += new System.EventHandler(this.chkDisable_CheckedChanged);
            // 
            // chkEnable
            // 
            this.chkEnable.AutoSize = true;
            this.chkEnable.Dock = System.Windows.Forms.DockStyle.Left;
            this.chkEnable.Location = new System.Drawing.Point(3, 16);
            this.chkEnable.Name = "chkEnable";
            this.chkEnable.Size = new System.Drawing.Size(59, 21);
            this.chkEnable.TabIndex = 0;
            this.chkEnable.Text = "Enable";
            this.chkEnable.UseVisualStyleBackColor = true;
            this.chkEnable.CheckedChanged += new System.EventHandler(this.chkEnable_CheckedChanged);
            // 
            // pnlStandardFilterFunctions
            // 
            this.pnlStandardFilterFunctions.AutoSize = true;
            this.pnlStandardFilterFunctions.Controls.Add(this.gbStateOptions);
            this.pnlStandardFilterFunctions.Controls.Add(this.gbVisibilityOptions);
            this.pnlStandardFilterFunctions.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlStandardFilterFunctions.Location = new System.Drawing.Point(0, 20);
            this.pnlStandardFilterFunctions.Name = "pnlStandardFilterFunctions";
            this.pnlStandardFilterFunctions.Size = new System.Drawing.Size(610, 80);
            this.pnlStandardFilterFunctions.TabIndex = 1;
            this.pnlStandardFilterFunctions.Visible = false;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.radCustomFilterFunctions);
            this.panel2.Controls.Add(this.radStandardFilterFunctions);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel2.Location = new System.Drawing.Point(0, 0);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(610, 20);
            this.panel2.TabIndex = 0;
            // 
            // radCustomFilterFunctions
            // 
            this.radCustomFilterFunctions.AutoSize = true;
            this.radCustomFilterFunctions.Dock = System.Windows.Forms.DockStyle.Left;
            this.radCustomFilterFunctions.Location = new System.Drawing.Point(142, 0);
            this.radCustomFilterFunctions.Name = "radCustomFilterFunctions";
            this.radCustomFilterFunctions.Size = new System.Drawing.Size(60, 20);
            this.radCustomFilterFunctions.TabIndex = 0;
            this.radCustomFilterFunctions.TabStop = true;
            this.radCustomFilterFunctions.Text = "Custom";
            this.radCustomFilterFunctions.UseVisualStyleBackColor = true;
            this.radCustomFilterFunctions.CheckedChanged += new System.EventHandler(this.radCustomFilterFunctions_CheckedChanged);
            // 
            // radStandardFilterFunctions
            // 
            this.radStandardFilterFunctions.AutoSize = true;
            this.radStandardFilterFunctions.Dock = System.Windows.Forms.DockStyle.Left;
            this.radStandardFilterFunctions.Location = new System.Drawing.Point(0, 0);
            this.radStandardFilterFunctions.Name = "radStandardFilterFunctions";
            this.radStandardFilterFunctions.Size = new System.Drawing.Size(142, 20);
            this.radStandardFilterFunctions.TabIndex = 0;
            this.radStandardFilterFunctions.TabStop = true;
            this.radStandardFilterFunctions.Text = "Standard Filter Functions";
            this.radStandardFilterFunctions.UseVisualStyleBackColor = true;
            this.radStandardFilterFunctions.CheckedChanged += new System.EventHandler(this.radStandardFilterFunctions_CheckedChanged);
            // 
            // pnlCustomFilterFunctions
            // 
            this.pnlCustomFilterFunctions.AutoSize = true;
            this.pnlCustomFilterFunctions.Controls.Add(this.cbxCustomFunction);
            this.pnlCustomFilterFunctions.Controls.Add(this.label1);
            this.pnlCustomFilterFunctions.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlCustomFilterFunctions.Location = new System.Drawing.Point(0, 100);
            this.pnlCustomFilterFunctions.Name = "pnlCustomFilterFunctions";
            this.pnlCustomFilterFunctions.Size = new System.Drawing.Size(610, 21);
            this.pnlCustomFilterFunctions.TabIndex = 2;
            this.pnlCustomFilterFunctions.Visible = false;
            // 
            // cbxCustomFunction
            // 
            this.cbxCustomFunction.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxCustomFunction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxCustomFunction.FormattingEnabled = true;
            this.cbxCustomFunction.Location = new System.Drawing.Point(89, 0);
            this.cbxCustomFunction.Name = "cbxCustomFunction";
            this.cbxCustomFunction.Size = new System.Drawing.Size(521, 21);
            this.cbxCustomFunction.TabIndex = 0;
            this.cbxCustomFunction.SelectedIndexChanged += new System.EventHandler(this.cbxCustomFunction_SelectedIndexChanged);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Dock = System.Windows.Forms.DockStyle.Left;
            this.label1.Location = new System.Drawing.Point(0, 0);
            this.label1.Name = "label1";
            this.label1.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label1.Size = new System.Drawing.Size(89, 17);
            this.label1.TabIndex = 0;
            this.label1.Text = "Custom Function:";
            // 
            // ShowEnableHideDisableActionControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Controls.Add(this.pnlCustomFilterFunctions);
            this.Controls.Add(this.pnlStandardFilterFunctions);
            this.Controls.Add(this.panel2);
            this.Name = "ShowEnableHideDisableActionControl";
            this.Size = new System.Drawing.Size(610, 137);
            this.gbVisibilityOptions.ResumeLayout(false);
            this.gbVisibilityOptions.PerformLayout();
            this.gbStateOptions.ResumeLayout(false);
            this.gbStateOptions.PerformLayout();
            this.pnlStandardFilterFunctions.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.pnlCustomFilterFunctions.ResumeLayout(false);
            this.pnlCustomFilterFunctions.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.GroupBox gbVisibilityOptions;
        private System.Windows.Forms.GroupBox gbStateOptions;
        private System.Windows.Forms.Panel pnlStandardFilterFunctions;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.RadioButton radCustomFilterFunctions;
        private System.Windows.Forms.RadioButton radStandardFilterFunctions;
        private System.Windows.Forms.Panel pnlCustomFilterFunctions;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ComboBox cbxCustomFunction;
        private System.Windows.Forms.CheckBox chkHide;
        private System.Windows.Forms.CheckBox chkShow;
        private System.Windows.Forms.CheckBox chkDisable;
        private System.Windows.Forms.CheckBox chkEnable;
    }
}
