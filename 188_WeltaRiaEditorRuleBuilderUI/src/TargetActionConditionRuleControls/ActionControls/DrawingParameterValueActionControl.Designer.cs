namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls
{
    partial class DrawingParameterValueActionControl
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
            this.pnlRoundingOptions = new System.Windows.Forms.Panel();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.panel3 = new System.Windows.Forms.Panel();
            this.tbxRoundingPrecision = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.panel2 = new System.Windows.Forms.Panel();
            this.cbxRoundingDirection = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.chkRoundResult = new System.Windows.Forms.CheckBox();
            this.panel12 = new System.Windows.Forms.Panel();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.radMultiplyValue = new System.Windows.Forms.RadioButton();
            this.radIncreaseValue = new System.Windows.Forms.RadioButton();
            this.radSetValue = new System.Windows.Forms.RadioButton();
            this.panel4 = new System.Windows.Forms.Panel();
            this.pnlValueOptions = new System.Windows.Forms.Panel();
            this.pnlStandardValue = new System.Windows.Forms.Panel();
            this.tbxStandardValue = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.panel5 = new System.Windows.Forms.Panel();
            this.radStandardValue = new System.Windows.Forms.RadioButton();
            this.pnlPricingValueLookup = new System.Windows.Forms.Panel();
            this.panel1.SuspendLayout();
            this.pnlRoundingOptions.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.panel3.SuspendLayout();
            this.panel2.SuspendLayout();
            this.panel12.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.panel4.SuspendLayout();
            this.pnlValueOptions.SuspendLayout();
            this.pnlStandardValue.SuspendLayout();
            this.panel5.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.pnlRoundingOptions);
            this.panel1.Controls.Add(this.panel12);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Left;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Padding = new System.Windows.Forms.Padding(5);
            this.panel1.Size = new System.Drawing.Size(161, 170);
            this.panel1.TabIndex = 1;
            // 
            // pnlRoundingOptions
            // 
            this.pnlRoundingOptions.AutoSize = true;
            this.pnlRoundingOptions.Controls.Add(this.groupBox2);
            this.pnlRoundingOptions.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlRoundingOptions.Location = new System.Drawing.Point(5, 82);
            this.pnlRoundingOptions.Name = "pnlRoundingOptions";
            this.pnlRoundingOptions.Padding = new System.Windows.Forms.Padding(0, 5, 0, 0);
            this.pnlRoundingOptions.Size = new System.Drawing.Size(151, 90);
            this.pnlRoundingOptions.TabIndex = 2;
            // 
            // groupBox2
            // 
            this.groupBox2.AutoSize = true;
            this.groupBox2.Controls.Add(this.panel3);
            this.groupBox2.Controls.Add(this.panel2);
            this.groupBox2.Controls.Add(this.chkRoundResult);
            this.groupBox2.Dock = System.Windows.Forms.DockStyle.Top;
            this.groupBox2.Enabled = false;
            this.groupBox2.Location = new System.Drawing.Point(0, 5);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(151, 85);
            this.groupBox2.TabIndex = 0;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Rounding Options";
            // 
            // panel3
            // 
            this.panel3.AutoSize = true;
            this.panel3.Controls.Add(this.tbxRoundingPrecision);
            this.panel3.Controls.Add(this.label2);
            this.panel3.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel3.Location = new System.Drawing.Point(3, 58);
            this.panel3.Name = "panel3";
            this.panel3.Padding = new System.Windows.Forms.Padding(0, 2, 0, 2);
            this.panel3.Size = new System.Drawing.Size(145, 24);
            this.panel3.TabIndex = 2;
            // 
            // tbxRoundingPrecision
            // 
            this.tbxRoundingPrecision.Dock = System.Windows.Forms.DockStyle.Top;
            this.tbxRoundingPrecision.Enabled = false;
            this.tbxRoundingPrecision.Location = new System.Drawing.Point(53, 2);
            this.tbxRoundingPrecision.Name = "tbxRoundingPrecision";
            this.tbxRoundingPrecision.Size = new System.Drawing.Size(92, 20);
            this.tbxRoundingPrecision.TabIndex = 0;
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Dock = System.Windows.Forms.DockStyle.Left;
            this.label2.Location = new System.Drawing.Point(0, 2);
            this.label2.Name = "label2";
            this.label2.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label2.Size = new System.Drawing.Size(53, 17);
            this.label2.TabIndex = 0;
            this.label2.Text = "Precision:";
            // 
            // panel2
            // 
            this.panel2.AutoSize = true;
            this.panel2.Controls.Add(this.cbxRoundingDirection);
            this.panel2.Controls.Add(this.label1);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel2.Location = new System.Drawing.Point(3, 33);
            this.panel2.Name = "panel2";
            this.panel2.Padding = new System.Windows.Forms.Padding(0, 2, 0, 2);
            this.panel2.Size = new System.Drawing.Size(145, 25);
            this.panel2.TabIndex = 1;
            // 
            // cbxRoundingDirection
            // 
            this.cbxRoundingDirection.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxRoundingDirection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxRoundingDirection.Enabled = false;
            this.cbxRoundingDirection.FormattingEnabled = true;
            this.cbxRoundingDirection.Location = new System.Drawing.Point(52, 2);
            this.cbxRoundingDirection.Name = "cbxRoundingDirection";
            this.cbxRoundingDirection.Size = new System.Drawing.Size(93, 21);
            this.cbxRoundingDirection.TabIndex = 0;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Dock = System.Windows.Forms.DockStyle.Left;
            this.label1.Location = new System.Drawing.Point(0, 2);
            this.label1.Name = "label1";
            this.label1.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label1.Size = new System.Drawing.Size(52, 17);
            this.label1.TabIndex = 0;
            this.label1.Text = "Direction:";
            // 
            // chkRoundResult
            // 
            this.chkRoundResult.AutoSize = true;
            this.chkRoundResult.Dock = System.Windows.Forms.DockStyle.Top;
            this.chkRoundResult.Location = new System.Drawing.Point(3, 16);
            this.chkRoundResult.Name = "chkRoundResult";
            this.chkRoundResult.Size = new System.Drawing.Size(145, 17);
            this.chkRoundResult.TabIndex = 0;
            this.chkRoundResult.Text = "Round Result";
            this.chkRoundResult.UseVisualStyleBackColor = true;
            // 
            // panel12
            // 
            this.panel12.AutoSize = true;
            this.panel12.Controls.Add(this.groupBox1);
            this.panel12.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel12.Location = new System.Drawing.Point(5, 5);
            this.panel12.Name = "panel12";
            this.panel12.Padding = new System.Windows.Forms.Padding(0, 0, 0, 5);
            this.panel12.Size = new System.Drawing.Size(151, 77);
            this.panel12.TabIndex = 1;
            // 
            // groupBox1
            // 
            this.groupBox1.AutoSize = true;
            this.groupBox1.Controls.Add(this.radMultiplyValue);
            this.groupBox1.Controls.Add(this.radIncreaseValue);
            this.groupBox1.Controls.Add(this.radSetValue);
            this.groupBox1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBox1.Location = new System.Drawing.Point(0, 0);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Padding = new System.Windows.Forms.Padding(3, 3, 3, 5);
            this.groupBox1.Size = new System.Drawing.Size(151, 72);
            this.groupBox1.TabIndex = 0;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Value Modification Type";
            // 
            // radMultiplyValue
            // 
            this.radMultiplyValue.AutoSize = true;
            this.radMultiplyValue.Dock = System.Windows.Forms.DockStyle.Top;
            this.radMultiplyValue.Location = new System.Drawing.Point(3, 50);
            this.radMultiplyValue.Name = "radMultiplyValue";
            this.radMultiplyValue.Size = new System.Drawing.Size(145, 17);
            this.radMultiplyValue.TabIndex = 2;
            this.radMultiplyValue.Text = "Multiply Value By...";
            this.radMultiplyValue.UseVisualStyleBackColor = true;
            this.radMultiplyValue.CheckedChanged += new System.EventHandler(this.radMultiplyValue_CheckedChanged);
            // 
            // radIncreaseValue
            // 
            this.radIncreaseValue.AutoSize = true;
            this.radIncreaseValue.Dock = System.Windows.Forms.DockStyle.Top;
            this.radIncreaseValue.Location = new System.Drawing.Point(3, 33);
            this.radIncreaseValue.Name = "radIncreaseValue";
            this.radIncreaseValue.Size = new System.Drawing.Size(145, 17);
            this.radIncreaseValue.TabIndex = 1;
            this.radIncreaseValue.Text = "Increase Value By...";
            this.radIncreaseValue.UseVisualStyleBackColor = true;
            this.radIncreaseValue.CheckedChanged += new System.EventHandler(this.radIncreaseValue_CheckedChanged);
            // 
            // radSetValue
            // 
            this.radSetValue.AutoSize = true;
            this.radSetValue.Dock = System.Windows.Forms.DockStyle.Top;
            this.radSetValue.Location = new System.Drawing.Point(3, 16);
            this.radSetValue.Name = "radSetValue";
            this.radSetValue.Size = new System.Drawing.Size(145, 17);
            this.radSetValue.TabIndex = 0;
            this.radSetValue.Text = "Set Value To...";
            this.radSetValue.UseVisualStyleBackColor = true;
            this.radSetValue.CheckedChanged += new System.EventHandler(this.radSetValue_CheckedChanged);
            // 
            // panel4
            // 
            this.panel4.AutoSize = true;
            this.panel4.Controls.Add(this.pnlValueOptions);
            this.panel4.Controls.Add(this.pnlPricingValueLookup);
            this.panel4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel4.Location = new System.Drawing.Point(161, 0);
            this.panel4.Name = "panel4";
            this.panel4.Padding = new System.Windows.Forms.Padding(5);
            this.panel4.Size = new System.Drawing.Size(379, 170);
            this.panel4.TabIndex = 2;
            // 
            // pnlValueOptions
            // 
            this.pnlValueOptions.AutoSize = true;
            this.pnlValueOptions.Controls.Add(this.pnlStandardValue);
            this.pnlValueOptions.Controls.Add(this.panel5);
            this.pnlValueOptions.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlValueOptions.Location = new System.Drawing.Point(5, 5);
            this.pnlValueOptions.Name = "pnlValueOptions";
            this.pnlValueOptions.Size = new System.Drawing.Size(369, 40);
            this.pnlValueOptions.TabIndex = 3;
            // 
            // pnlStandardValue
            // 
            this.pnlStandardValue.AutoSize = true;
            this.pnlStandardValue.Controls.Add(this.tbxStandardValue);
            this.pnlStandardValue.Controls.Add(this.label3);
            this.pnlStandardValue.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlStandardValue.Location = new System.Drawing.Point(0, 20);
            this.pnlStandardValue.Name = "pnlStandardValue";
            this.pnlStandardValue.Size = new System.Drawing.Size(369, 20);
            this.pnlStandardValue.TabIndex = 3;
            this.pnlStandardValue.Visible = false;
            // 
            // tbxStandardValue
            // 
            this.tbxStandardValue.Dock = System.Windows.Forms.DockStyle.Top;
            this.tbxStandardValue.Location = new System.Drawing.Point(37, 0);
            this.tbxStandardValue.Name = "tbxStandardValue";
            this.tbxStandardValue.Size = new System.Drawing.Size(332, 20);
            this.tbxStandardValue.TabIndex = 0;
            this.tbxStandardValue.Validated += new System.EventHandler(this.tbxStandardValue_Validated);
            this.tbxStandardValue.Validating += new System.ComponentModel.CancelEventHandler(this.tbxStandardValue_Validating);
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Dock = System.Windows.Forms.DockStyle.Left;
            this.label3.Location = new System.Drawing.Point(0, 0);
            this.label3.Name = "label3";
            this.label3.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label3.Size = new System.Drawing.Size(37, 17);
            this.label3.TabIndex = 0;
            this.label3.Text = "Value:";
            // 
            // panel5
            // 
            this.panel5.Controls.Add(this.radStandardValue);
            this.panel5.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel5.Location = new System.Drawing.Point(0, 0);
            this.panel5.Name = "panel5";
            this.panel5.Size = new System.Drawing.Size(369, 20);
            this.panel5.TabIndex = 2;
            // 
            // radStandardValue
            // 
            this.radStandardValue.AutoSize = true;
            this.radStandardValue.Dock = System.Windows.Forms.DockStyle.Left;
            this.radStandardValue.Location = new System.Drawing.Point(0, 0);
            this.radStandardValue.Name = "radStandardValue";
            this.radStandardValue.Size = new System.Drawing.Size(98, 20);
            this.radStandardValue.TabIndex = 0;
            this.radStandardValue.Text = "Standard Value";
            this.radStandardValue.UseVisualStyleBackColor = true;
            this.radStandardValue.CheckedChanged += new System.EventHandler(this.radStandardValue_CheckedChanged);
            // 
            // pnlPricingValueLookup
            // 
            this.pnlPricingValueLookup.AutoSize = true;
            this.pnlPricingValueLookup.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlPricingValueLookup.Location = new System.Drawing.Point(5, 5);
            this.pnlPricingValueLookup.Name = "pnlPricingValueLookup";
            this.pnlPricingValueLookup.Size = new System.Drawing.Size(369, 0);
            this.pnlPricingValueLookup.TabIndex = 2;
            this.pnlPricingValueLookup.Visible = false;
            // 
            // DrawingParameterValueActionControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Controls.Add(this.panel4);
            this.Controls.Add(this.panel1);
            this.Name = "DrawingParameterValueActionControl";
            this.Size = new System.Drawing.Size(540, 170);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.pnlRoundingOptions.ResumeLayout(false);
            this.pnlRoundingOptions.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.panel3.ResumeLayout(false);
            this.panel3.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.panel12.ResumeLayout(false);
            this.panel12.PerformLayout();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.panel4.ResumeLayout(false);
            this.panel4.PerformLayout();
            this.pnlValueOptions.ResumeLayout(false);
            this.pnlValueOptions.PerformLayout();
            this.pnlStandardValue.ResumeLayout(false);
            this.pnlStandardValue.PerformLayout();
            this.panel5.ResumeLayout(false);
            this.panel5.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel pnlRoundingOptions;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.TextBox tbxRoundingPrecision;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.ComboBox cbxRoundingDirection;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.CheckBox chkRoundResult;
        private System.Windows.Forms.Panel panel12;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.RadioButton radMultiplyValue;
        private System.Windows.Forms.RadioButton radIncreaseValue;
        private System.Windows.Forms.RadioButton radSetValue;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.Panel pnlPricingValueLookup;
        private System.Windows.Forms.Panel pnlValueOptions;
        private System.Windows.Forms.Panel pnlStandardValue;
        private System.Windows.Forms.TextBox tbxStandardValue;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Panel panel5;
        private System.Windows.Forms.RadioButton radStandardValue;
    }
}
