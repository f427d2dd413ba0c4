namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.TargetControls
{
    partial class BOMTargetControl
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
            this.pnlBaseUnit = new System.Windows.Forms.Panel();
            this.cbxBaseUnits = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.pnlAssembly = new System.Windows.Forms.Panel();
            this.cbxAssembly = new System.Windows.Forms.ComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.pnlPart = new System.Windows.Forms.Panel();
            this.cbxPart = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.pnlAssemblyInstruction = new System.Windows.Forms.Panel();
            this.cbxAssemblyInstruction = new System.Windows.Forms.ComboBox();
            this.label4 = new System.Windows.Forms.Label();
            this.pnlPartInstruction = new System.Windows.Forms.Panel();
            this.cbxPartInstruction = new System.Windows.Forms.ComboBox();
            this.label5 = new System.Windows.Forms.Label();
            this.pnlRoutingCodes = new System.Windows.Forms.Panel();
            this.cbxRoutingCodes = new System.Windows.Forms.ComboBox();
            this.label6 = new System.Windows.Forms.Label();
            this.pnlBaseUnit.SuspendLayout();
            this.pnlAssembly.SuspendLayout();
            this.pnlPart.SuspendLayout();
            this.pnlAssemblyInstruction.SuspendLayout();
            this.pnlPartInstruction.SuspendLayout();
            this.pnlRoutingCodes.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlBaseUnit
            // 
            this.pnlBaseUnit.AutoSize = true;
            this.pnlBaseUnit.Controls.Add(this.cbxBaseUnits);
            this.pnlBaseUnit.Controls.Add(this.label1);
            this.pnlBaseUnit.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlBaseUnit.Location = new System.Drawing.Point(0, 125);
            this.pnlBaseUnit.Name = "pnlBaseUnit";
            this.pnlBaseUnit.Padding = new System.Windows.Forms.Padding(0, 2, 0, 2);
            this.pnlBaseUnit.Size = new System.Drawing.Size(523, 25);
            this.pnlBaseUnit.TabIndex = 4;
            this.pnlBaseUnit.Visible = false;
            // 
            // cbxBaseUnits
            // 
            this.cbxBaseUnits.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.cbxBaseUnits.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.cbxBaseUnits.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxBaseUnits.FormattingEnabled = true;
            this.cbxBaseUnits.Location = new System.Drawing.Point(122, 2);
            this.cbxBaseUnits.Name = "cbxBaseUnits";
            this.cbxBaseUnits.Size = new System.Drawing.Size(401, 21);
            this.cbxBaseUnits.TabIndex = 0;
            this.cbxBaseUnits.SelectedIndexChanged += new System.EventHandler(this.cbxBaseUnits_SelectedIndexChanged);
            // 
            // label1
            // 
            this.label1.Dock = System.Windows.Forms.DockStyle.Left;
            this.label1.Location = new System.Drawing.Point(0, 2);
            this.label1.Name = "label1";
            this.label1.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label1.Size = new System.Drawing.Size(122, 21);
            this.label1.TabIndex = 0;
            this.label1.Text = "Base Unit:";
            // 
            // pnlAssembly
            // 
            this.pnlAssembly.AutoSize = true;
            this.pnlAssembly.Controls.Add(this.cbxAssembly);
            this.pnlAssembly.Controls.Add(this.label2);
            this.pnlAssembly.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlAssembly.Location = new System.Drawing.Point(0, 100);
            this.pnlAssembly.Name = "pnlAssembly";
            this.pnlAssembly.Padding = new System.Windows.Forms.Padding(0, 2, 0, 2);
            this.pnlAssembly.Size = new System.Drawing.Size(523, 25);
            this.pnlAssembly.TabIndex = 3;
            this.pnlAssembly.Visible = false;
            // 
            // cbxAssembly
            // 
            this.cbxAssembly.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.cbxAssembly.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.cbxAssembly.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxAssembly.FormattingEnabled = true;
            this.cbxAssembly.Location = new System.Drawing.Point(122, 2);
            this.cbxAssembly.Name = "cbxAssembly";
            this.cbxAssembly.Size = new System.Drawing.Size(401, 21);
            this.cbxAssembly.TabIndex = 0;
            this.cbxAssembly.SelectedIndexChanged += new System.EventHandler(this.cbxAssembly_SelectedIndexChanged);
            // 
            // label2
            // 
            this.label2.Dock = System.Windows.Forms.DockStyle.Left;
            this.label2.Location = new System.Drawing.Point(0, 2);
            this.label2.Name = "label2";
            this.label2.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label2.Size = new System.Drawing.Size(122, 21);
            this.label2.TabIndex = 0;
            this.label2.Text = "Assembly:";
            // 
            // pnlPart
            // 
            this.pnlPart.AutoSize = true;
            this.pnlPart.Controls.Add(this.cbxPart);
            this.pnlPart.Controls.Add(this.label3);
            this.pnlPart.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlPart.Location = new System.Drawing.Point(0, 25);
            this.pnlPart.Name = "pnlPart";
            this.pnlPart.Padding = new System.Windows.Forms.Padding(0, 2, 0, 2);
            this.pnlPart.Size = new System.Drawing.Size(523, 25);
            this.pnlPart.TabIndex = 1;
            this.pnlPart.Visible = false;
            // 
            // cbxPart
            // 
            this.cbxPart.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.cbxPart.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.cbxPart.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxPart.FormattingEnabled = true;
            this.cbxPart.Location = new System.Drawing.Point(122, 2);
            this.cbxPart.Name = "cbxPart";
            this.cbxPart.Size = new System.Drawing.Size(401, 21);
            this.cbxPart.TabIndex = 0;
            this.cbxPart.SelectedIndexChanged += new System.EventHandler(this.cbxPart_SelectedIndexChanged);
            // 
            // label3
            // 
            this.label3.Dock = System.Windows.Forms.DockStyle.Left;
            this.label3.Location = new System.Drawing.Point(0, 2);
            this.label3.Name = "label3";
            this.label3.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label3.Size = new System.Drawing.Size(122, 21);
            this.label3.TabIndex = 0;
            this.label3.Text = "Part:";
            // 
            // pnlAssemblyInstruction
            // 
            this.pnlAssemblyInstruction.AutoSize = true;
            this.pnlAssemblyInstruction.Controls.Add(this.cbxAssemblyInstruction);
            this.pnlAssemblyInstruction.Controls.Add(this.label4);
            this.pnlAssemblyInstruction.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlAssemblyInstruction.Location = new System.Drawing.Point(0, 75);
            this.pnlAssemblyInstruction.Name = "pnlAssemblyInstruction";
            this.pnlAssemblyInstruction.Padding = new System.Windows.Forms.Padding(0, 2, 0, 2);
            this.pnlAssemblyInstruction.Size = new System.Drawing.Size(523, 25);
            this.pnlAssemblyInstruction.TabIndex = 2;
            this.pnlAssemblyInstruction.Visible = false;
            // 
            // cbxAssemblyInstruction
            // 
            this.cbxAssemblyInstruction.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.cbxAssemblyInstruction.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.cbxAssemblyInstruction.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxAssemblyInstruction.FormattingEnabled = true;
            this.cbxAssemblyInstruction.Location = new System.Drawing.Point(122, 2);
            this.cbxAssemblyInstruction.Name = "cbxAssemblyInstruction";
            this.cbxAssemblyInstruction.Size = new System.Drawing.Size(401, 21);
            this.cbxAssemblyInstruction.TabIndex = 0;
            this.cbxAssemblyInstruction.SelectedIndexChanged += new System.EventHandler(this.cbxAssemblyInstruction_SelectedIndexChanged);
            // 
            // label4
            // 
            this.label4.Dock = System.Windows.Forms.DockStyle.Left;
            this.label4.Location = new System.Drawing.Point(0, 2);
            this.label4.Name = "label4";
            this.label4.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label4.Size = new System.Drawing.Size(122, 21);
            this.label4.TabIndex = 0;
            this.label4.Text = "Assembly Instruction:";
            // 
            // pnlPartInstruction
            // 
            this.pnlPartInstruction.AutoSize = true;
            this.pnlPartInstruction.Controls.Add(this.cbxPartInstruction);
            this.pnlPartInstruction.Controls.Add(this.label5);
            this.pnlPartInstruction.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlPartInstruction.Location = new System.Drawing.Point(0, 0);
            this.pnlPartInstruction.Name = "pnlPartInstruction";
            this.pnlPartInstruction.Padding = new System.Windows.Forms.Padding(0, 2, 0, 2);
            this.pnlPartInstruction.Size = new System.Drawing.Size(523, 25);
            this.pnlPartInstruction.TabIndex = 0;
            this.pnlPartInstruction.Visible = false;
            // 
            // cbxPartInstruction
            // 
            this.cbxPartInstruction.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.cbxPartInstruction.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.cbxPartInstruction.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxPartInstruction.FormattingEnabled = true;
            this.cbxPartInstruction.Location = new System.Drawing.Point(122, 2);
            this.cbxPartInstruction.Name = "cbxPartInstruction";
            this.cbxPartInstruction.Size = new System.Drawing.Size(401, 21);
            this.cbxPartInstruction.TabIndex = 0;
            this.cbxPartInstruction.SelectedIndexChanged += new System.EventHandler(this.cbxPartInstruction_SelectedIndexChanged);
            // 
            // label5
            // 
            this.label5.Dock = System.Windows.Forms.DockStyle.Left;
            this.label5.Location = new System.Drawing.Point(0, 2);
            this.label5.Name = "label5";
            this.label5.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label5.Size = new System.Drawing.Size(122, 21);
            this.label5.TabIndex = 1;
            this.label5.Text = "Part Instruction:";
            // 
            // pnlRoutingCodes
            // 
            this.pnlRoutingCodes.AutoSize = true;
            this.pnlRoutingCodes.Controls.Add(this.cbxRoutingCodes);
            this.pnlRoutingCodes.Controls.Add(this.label6);
            this.pnlRoutingCodes.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlRoutingCodes.Location = new System.Drawing.Point(0, 50);
            this.pnlRoutingCodes.Name = "pnlRoutingCodes";
            this.pnlRoutingCodes.Padding = new System.Windows.Forms.Padding(0, 2, 0, 2);
            this.pnlRoutingCodes.Size = new System.Drawing.Size(523, 25);
            this.pnlRoutingCodes.TabIndex = 5;
            this.pnlRoutingCodes.Visible = false;
            // 
            // cbxRoutingCodes
            // 
            this.cbxRoutingCodes.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.cbxRoutingCodes.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.cbxRoutingCodes.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxRoutingCodes.FormattingEnabled = true;
            this.cbxRoutingCodes.Location = new System.Drawing.Point(122, 2);
            this.cbxRoutingCodes.Name = "cbxRoutingCodes";
            this.cbxRoutingCodes.Size = new System.Drawing.Size(401, 21);
            this.cbxRoutingCodes.TabIndex = 0;
            this.cbxRoutingCodes.SelectedIndexChanged += new System.EventHandler(this.cbxRoutingCodes_SelectedIndexChanged);
            // 
            // label6
            // 
            this.label6.Dock = System.Windows.Forms.DockStyle.Left;
            this.label6.Location = new System.Drawing.Point(0, 2);
            this.label6.Name = "label6";
            this.label6.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label6.Size = new System.Drawing.Size(122, 21);
            this.label6.TabIndex = 0;
            this.label6.Text = "Routing Code:";
            // 
            // BOMTargetControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Controls.Add(this.pnlBaseUnit);
            this.Controls.Add(this.pnlAssembly);
            this.Controls.Add(this.pnlAssemblyInstruction);
            this.Controls.Add(this.pnlRoutingCodes);
            this.Controls.Add(this.pnlPart);
            this.Controls.Add(this.pnlPartInstruction);
            this.Name = "BOMTargetControl";
            this.Size = new System.Drawing.Size(523, 158);
            this.Load += new System.EventHandler(this.BOMTargetControl_Load);
            this.pnlBaseUnit.ResumeLayout(false);
            this.pnlAssembly.ResumeLayout(false);
            this.pnlPart.ResumeLayout(false);
            this.pnlAssemblyInstruction.ResumeLayout(false);
            this.pnlPartInstruction.ResumeLayout(false);
            this.pnlRoutingCodes.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Panel pnlBaseUnit;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Panel pnlAssembly;
        private System.Windows.Forms.ComboBox cbxAssembly;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Panel pnlPart;
        private System.Windows.Forms.ComboBox cbxPart;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Panel pnlAssemblyInstruction;
        private System.Windows.Forms.ComboBox cbxAssemblyInstruction;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Panel pnlPartInstruction;
        private System.Windows.Forms.ComboBox cbxPartInstruction;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.ComboBox cbxBaseUnits;
        private System.Windows.Forms.Panel pnlRoutingCodes;
        private System.Windows.Forms.ComboBox cbxRoutingCodes;
        private System.Windows.Forms.Label label6;
    }
}
