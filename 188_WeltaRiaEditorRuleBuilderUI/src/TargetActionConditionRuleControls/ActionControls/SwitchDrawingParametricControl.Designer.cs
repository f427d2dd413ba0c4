namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls
{
    partial class SwitchDrawingParametricControl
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
            this.panel1 = new System.Windows.Forms.Panel();
            this.cbxDrawingParametrics = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.AutoSize = true;
            this.panel1.Controls.Add(this.cbxDrawingParametrics);
            this.panel1.Controls.Add(this.label1);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(535, 21);
            this.panel1.TabIndex = 1;
            // 
            // cbxDrawingParametrics
            // 
            this.cbxDrawingParametrics.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxDrawingParametrics.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxDrawingParametrics.FormattingEnabled = true;
            this.cbxDrawingParametrics.Location = new System.Drawing.Point(102, 0);
            this.cbxDrawingParametrics.Name = "cbxDrawingParametrics";
            this.cbxDrawingParametrics.Size = new System.Drawing.Size(433, 21);
            this.cbxDrawingParametrics.TabIndex = 1;
            this.cbxDrawingParametrics.SelectedIndexChanged += new System.EventHandler(this.cbxDrawingParametrics_SelectedIndexChanged);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Dock = System.Windows.Forms.DockStyle.Left;
            this.label1.Location = new System.Drawing.Point(0, 0);
            this.label1.Name = "label1";
            this.label1.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label1.Size = new System.Drawing.Size(102, 17);
            this.label1.TabIndex = 0;
            this.label1.Text = "Drawing Parametric:";
            // 
            // SwitchDrawingParametricControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Controls.Add(this.panel1);
            this.Name = "SwitchDrawingParametricControl";
            this.Size = new System.Drawing.Size(535, 28);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.ComboBox cbxDrawingParametrics;
        private System.Windows.Forms.Label label1;



    }
}
