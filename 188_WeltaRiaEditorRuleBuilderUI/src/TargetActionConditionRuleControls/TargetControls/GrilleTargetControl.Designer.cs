namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.TargetControls
{
    partial class GrilleTargetControl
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

        private void InitializeComponent()
        {
            this.pnlGrilleApps = new System.Windows.Forms.Panel();
            this.cbxGrilleApp = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.pnlGrillePatterns = new System.Windows.Forms.Panel();
            this.cbxGrillePattern = new System.Windows.Forms.ComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.chkGrillePattern = new System.Windows.Forms.CheckBox();
            this.chkGrilleApp = new System.Windows.Forms.CheckBox();
            this.pnlGrilleApps.SuspendLayout();
            this.pnlGrillePatterns.SuspendLayout();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlGrilleApps
            // 
            this.pnlGrilleApps.AutoSize = true;
            this.pnlGrilleApps.Controls.Add(this.cbxGrilleApp);
            this.pnlGrilleApps.Controls.Add(this.label1);
            this.pnlGrilleApps.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlGrilleApps.Location = new System.Drawing.Point(0, 22);
            this.pnlGrilleApps.Name = "pnlGrilleApps";
            this.pnlGrilleApps.Padding = new System.Windows.Forms.Padding(0, 2, 0, 2);
            this.pnlGrilleApps.Size = new System.Drawing.Size(503, 25);
            this.pnlGrilleApps.TabIndex = 1;
            this.pnlGrilleApps.Visible = false;
            // 
            // cbxGrilleApp
            // 
            this.cbxGrilleApp.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxGrilleApp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxGrilleApp.FormattingEnabled = true;
            this.cbxGrilleApp.Location = new System.Drawing.Point(84, 2);
            this.cbxGrilleApp.Name = "cbxGrilleApp";
            this.cbxGrilleApp.Size = new System.Drawing.Size(419, 21);
            this.cbxGrilleApp.TabIndex = 0;
            this.cbxGrilleApp.SelectedIndexChanged += new System.EventHandler(this.cbxGrilleApp_SelectedIndexChanged);
            // 
            // label1
            // 
            this.label1.Dock = System.Windows.Forms.DockStyle.Left;
            this.label1.Location = new System.Drawing.Point(0, 2);
            this.label1.Name = "label1";
            this.label1.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label1.Size = new System.Drawing.Size(84, 21);
            this.label1.TabIndex = 0;
            this.label1.Text = "Grille App:";
            // 
            // pnlGrillePatterns
            // 
            this.pnlGrillePatterns.AutoSize = true;
            this.pnlGrillePatterns.Controls.Add(this.cbxGrillePattern);
            this.pnlGrillePatterns.Controls.Add(this.label2);
            this.pnlGrillePatterns.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlGrillePatterns.Location = new System.Drawing.Point(0, 47);
            this.pnlGrillePatterns.Name = "pnlGrillePatterns";
            this.pnlGrillePatterns.Padding = new System.Windows.Forms.Padding(0, 2, 0, 2);
            this.pnlGrillePatterns.Size = new System.Drawing.Size(503, 25);
            this.pnlGrillePatterns.TabIndex = 2;
            this.pnlGrillePatterns.Visible = false;
            // 
            // cbxGrillePattern
            // 
            this.cbxGrillePattern.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxGrillePattern.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxGrillePattern.FormattingEnabled = true;
            this.cbxGrillePattern.Location = new System.Drawing.Point(84, 2);
            this.cbxGrillePattern.Name = "cbxGrillePattern";
            this.cbxGrillePattern.Size = new System.Drawing.Size(419, 21);
            this.cbxGrillePattern.TabIndex = 0;
            this.cbxGrillePattern.SelectedIndexChanged += new System.EventHandler(this.cbxGrillePattern_SelectedIndexChanged);
            // 
            // label2
            // 
            this.label2.Dock = System.Windows.Forms.DockStyle.Left;
            this.label2.Location = new System.Drawing.Point(0, 2);
            this.label2.Name = "label2";
            this.label2.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label2.Size = new System.Drawing.Size(84, 21);
            this.label2.TabIndex = 0;
            this.label2.Text = "Grille Pattern:";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.chkGrillePattern);
            this.panel1.Controls.Add(this.chkGrilleApp);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(503, 22);
            this.panel1.TabIndex = 0;
            // 
            // chkGrillePattern
            // 
            this.chkGrillePattern.AutoSize = true;
            this.chkGrillePattern.Dock = System.Windows.Forms.DockStyle.Left;
            this.chkGrillePattern.Location = new System.Drawing.Point(71, 0);
            this.chkGrillePattern.Name = "chkGrillePattern";
            this.chkGrillePattern.Size = new System.Drawing.Size(86, 22);
            this.chkGrillePattern.TabIndex = 1;
            this.chkGrillePattern.Text = "Grille Pattern";
            this.chkGrillePattern.UseVisualStyleBackColor = true;
            this.chkGrillePattern.CheckedChanged += new System.EventHandler(this.chkGrillePattern_CheckedChanged);
            // 
            // chkGrilleApp
            // 
            this.chkGrilleApp.AutoSize = true;
            this.chkGrilleApp.Dock = System.Windows.Forms.DockStyle.Left;
            this.chkGrilleApp.Location = new System.Drawing.Point(0, 0);
            this.chkGrilleApp.Name = "chkGrilleApp";
            this.chkGrilleApp.Size = new System.Drawing.Size(71, 22);
            this.chkGrilleApp.TabIndex = 0;
            this.chkGrilleApp.Text = "Grille App";
            this.chkGrilleApp.UseVisualStyleBackColor = true;
            this.chkGrilleApp.CheckedChanged += new System.EventHandler(this.chkGrilleApp_CheckedChanged);
            // 
            // GrilleTargetControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Controls.Add(this.pnlGrillePatterns);
            this.Controls.Add(this.pnlGrilleApps);
            this.Controls.Add(this.panel1);
            this.Name = "GrilleTargetControl";
            this.Size = new System.Drawing.Size(503, 82);
            this.Load += new System.EventHandler(this.GrilleTargetControl_Load);
            this.pnlGrilleApps.ResumeLayout(false);
            this.pnlGrillePatterns.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.Panel pnlGrilleApps;
        private System.Windows.Forms.ComboBox cbxGrilleApp;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Panel pnlGrillePatterns;
        private System.Windows.Forms.ComboBox cbxGrillePattern;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.CheckBox chkGrilleApp;
        private System.Windows.Forms.CheckBox chkGrillePattern;
    }
}
