namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls
{
    partial class BOMValueActionControl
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
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.cbValueModificationType = new System.Windows.Forms.ComboBox();
            this.panel1 = new System.Windows.Forms.Panel();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.panel3 = new System.Windows.Forms.Panel();
            this.tbxRoundingPrecision = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.panel2 = new System.Windows.Forms.Panel();
            this.cbxRoundingDirection = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.chkRoundResult = new System.Windows.Forms.CheckBox();
            this.panel4 = new System.Windows.Forms.Panel();
            this.pnlCustomFunctions = new System.Windows.Forms.Panel();
            this.cbxCustomFunctions = new System.Windows.Forms.ComboBox();
            this.label6 = new System.Windows.Forms.Label();
            this.pnlFunctionLookup = new System.Windows.Forms.Panel();
            this.panel6 = new System.Windows.Forms.Panel();
            this.dgvLookupFunctionArguments = new System.Windows.Forms.DataGridView();
            this.clmArgumentName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmArgumentValue = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.cbxFunctionLookups = new System.Windows.Forms.ComboBox();
            this.label5 = new System.Windows.Forms.Label();
            this.pnlTableLookup = new System.Windows.Forms.Panel();
            this.btnAddEditTableLookups = new System.Windows.Forms.Button();
            this.cbxTableLookups = new System.Windows.Forms.ComboBox();
            this.label4 = new System.Windows.Forms.Label();
            this.pnlStandardValue = new System.Windows.Forms.Panel();
            this.tbxStandardValue = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.panel5 = new System.Windows.Forms.Panel();
            this.radCustomFunction = new System.Windows.Forms.RadioButton();
            this.radFunctionLookup = new System.Windows.Forms.RadioButton();
            this.radTableLookup = new System.Windows.Forms.RadioButton();
            this.radStandardValue = new System.Windows.Forms.RadioButton();
            this.groupBox1.SuspendLayout();
            this.panel1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.panel3.SuspendLayout();
            this.panel2.SuspendLayout();
            this.panel4.SuspendLayout();
            this.pnlCustomFunctions.SuspendLayout();
            this.pnlFunctionLookup.SuspendLayout();
            this.panel6.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvLookupFunctionArguments)).BeginInit();
            this.pnlTableLookup.SuspendLayout();
            this.pnlStandardValue.SuspendLayout();
            this.panel5.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            this.groupBox1.AutoSize = true;
            this.groupBox1.Controls.Add(this.cbValueModificationType);
            this.groupBox1.Dock = System.Windows.Forms.DockStyle.Top;
            this.groupBox1.Location = new System.Drawing.Point(0, 0);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(161, 40);
            this.groupBox1.TabIndex = 0;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Value Modification Type";
            // 
            // cbValueModificationType
            // 
            this.cbValueModificationType.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbValueModificationType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbValueModificationType.FormattingEnabled = true;
            this.cbValueModificationType.Location = new System.Drawing.Point(3, 16);
            this.cbValueModificationType.Name = "cbValueModificationType";
            this.cbValueModificationType.Size = new System.Drawing.Size(155, 21);
            this.cbValueModificationType.TabIndex = 0;
            this.cbValueModificationType.SelectedIndexChanged += new System.EventHandler(this.cbValueModificationType_SelectedIndexChanged);
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.groupBox2);
            this.panel1.Controls.Add(this.groupBox1);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Left;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(161, 285);
            this.panel1.TabIndex = 1;
            // 
            // groupBox2
            // 
            this.groupBox2.AutoSize = true;
            this.groupBox2.Controls.Add(this.panel3);
            this.groupBox2.Controls.Add(this.panel2);
            this.groupBox2.Controls.Add(this.chkRoundResult);
            this.groupBox2.Dock = System.Windows.Forms.DockStyle.Top;
            this.groupBox2.Location = new System.Drawing.Point(0, 40);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(161, 85);
            this.groupBox2.TabIndex = 1;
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
            this.panel3.Size = new System.Drawing.Size(155, 24);
            this.panel3.TabIndex = 2;
            // 
            // tbxRoundingPrecision
            // 
            this.tbxRoundingPrecision.Dock = System.Windows.Forms.DockStyle.Top;
            this.tbxRoundingPrecision.Enabled = false;
            this.tbxRoundingPrecision.Location = new System.Drawing.Point(53, 2);
            this.tbxRoundingPrecision.Name = "tbxRoundingPrecision";
            this.tbxRoundingPrecision.Size = new System.Drawing.Size(102, 20);
            this.tbxRoundingPrecision.TabIndex = 0;
            this.tbxRoundingPrecision.Validated += new System.EventHandler(this.tbxRoundingPrecision_Validated);
            this.tbxRoundingPrecision.Validating += new System.ComponentModel.CancelEventHandler(this.tbxRoundingPrecision_Validating);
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
            this.panel2.Size = new System.Drawing.Size(155, 25);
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
            this.cbxRoundingDirection.Size = new System.Drawing.Size(103, 21);
            this.cbxRoundingDirection.TabIndex = 0;
            this.cbxRoundingDirection.SelectedIndexChanged += new System.EventHandler(this.cbxRoundingDirection_SelectedIndexChanged);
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
            this.chkRoundResult.Size = new System.Drawing.Size(155, 17);
            this.chkRoundResult.TabIndex = 0;
            this.chkRoundResult.Text = "Round Result";
            this.chkRoundResult.UseVisualStyleBackColor = true;
            this.chkRoundResult.CheckedChanged += new System.EventHandler(this.chkRoundResult_CheckedChanged);
            // 
            // panel4
            // 
            this.panel4.AutoSize = true;
            this.panel4.Controls.Add(this.pnlCustomFunctions);
            this.panel4.Controls.Add(this.pnlFunctionLookup);
            this.panel4.Controls.Add(this.pnlTableLookup);
            this.panel4.Controls.Add(this.pnlStandardValue);
            this.panel4.Controls.Add(this.panel5);
            this.panel4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel4.Location = new System.Drawing.Point(161, 0);
            this.panel4.Name = "panel4";
            this.panel4.Size = new System.Drawing.Size(561, 285);
            this.panel4.TabIndex = 2;
            // 
            // pnlCustomFunctions
            // 
            this.pnlCustomFunctions.AutoSize = true;
            this.pnlCustomFunctions.Controls.Add(this.cbxCustomFunctions);
            this.pnlCustomFunctions.Controls.Add(this.label6);
            this.pnlCustomFunctions.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlCustomFunctions.Location = new System.Drawing.Point(0, 188);
            this.pnlCustomFunctions.Name = "pnlCustomFunctions";
            this.pnlCustomFunctions.Size = new System.Drawing.Size(561, 21);
            this.pnlCustomFunctions.TabIndex = 4;
            this.pnlCustomFunctions.Visible = false;
            // 
            // cbxCustomFunctions
            // 
            this.cbxCustomFunctions.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.cbxCustomFunctions.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.cbxCustomFunctions.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxCustomFunctions.FormattingEnabled = true;
            this.cbxCustomFunctions.Location = new System.Drawing.Point(94, 0);
            this.cbxCustomFunctions.Name = "cbxCustomFunctions";
            this.cbxCustomFunctions.Size = new System.Drawing.Size(467, 21);
            this.cbxCustomFunctions.TabIndex = 0;
            this.cbxCustomFunctions.SelectedIndexChanged += new System.EventHandler(this.cbxCustomFunctions_SelectedIndexChanged);
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Dock = System.Windows.Forms.DockStyle.Left;
            this.label6.Location = new System.Drawing.Point(0, 0);
            this.label6.Name = "label6";
            this.label6.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label6.Size = new System.Drawing.Size(94, 17);
            this.label6.TabIndex = 2;
            this.label6.Text = "Custom Functions:";
            // 
            // pnlFunctionLookup
            // 
            this.pnlFunctionLookup.AutoSize = true;
            this.pnlFunctionLookup.Controls.Add(this.panel6);
            this.pnlFunctionLookup.Controls.Add(this.cbxFunctionLookups);
            this.pnlFunctionLookup.Controls.Add(this.label5);
            this.pnlFunctionLookup.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlFunctionLookup.Location = new System.Drawing.Point(0, 64);
            this.pnlFunctionLookup.Name = "pnlFunctionLookup";
            this.pnlFunctionLookup.Size = new System.Drawing.Size(561, 124);
            this.pnlFunctionLookup.TabIndex = 3;
            this.pnlFunctionLookup.Visible = false;
            // 
            // panel6
            // 
            this.panel6.AutoSize = true;
            this.panel6.Controls.Add(this.dgvLookupFunctionArguments);
            this.panel6.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel6.Location = new System.Drawing.Point(90, 21);
            this.panel6.Name = "panel6";
            this.panel6.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.panel6.Size = new System.Drawing.Size(471, 103);
            this.panel6.TabIndex = 3;
            // 
            // dgvLookupFunctionArguments
            // 
            this.dgvLookupFunctionArguments.AllowUserToAddRows = false;
            this.dgvLookupFunctionArguments.AllowUserToDeleteRows = false;
            this.dgvLookupFunctionArguments.AllowUserToOrderColumns = true;
            this.dgvLookupFunctionArguments.AllowUserToResizeRows = false;
            this.dgvLookupFunctionArguments.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvLookupFunctionArguments.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvLookupFunctionArguments.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.clmArgumentName,
            this.clmArgumentValue});
            this.dgvLookupFunctionArguments.Dock = System.Windows.Forms.DockStyle.Top;
            this.dgvLookupFunctionArguments.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.dgvLookupFunctionArguments.Location = new System.Drawing.Point(0, 4);
            this.dgvLookupFunctionArguments.Name = "dgvLookupFunctionArguments";
            this.dgvLookupFunctionArguments.RowHeadersVisible = false;
            this.dgvLookupFunctionArguments.Size = new System.Drawing.Size(471, 99);
            this.dgvLookupFunctionArguments.TabIndex = 1;
            this.dgvLookupFunctionArguments.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvLookupFunctionArguments_CellValueChanged);
            this.dgvLookupFunctionArguments.EditingControlShowing += new System.Windows.Forms.DataGridViewEditingControlShowingEventHandler(this.dgvLookupFunctionArguments_EditingControlShowing);
            // 
            // clmArgumentName
            // 
            this.clmArgumentName.HeaderText = "Argument Name";
            this.clmArgumentName.Name = "clmArgumentName";
            this.clmArgumentName.ReadOnly = true;
            // 
            // clmArgumentValue
            // 
            this.clmArgumentValue.HeaderText = "Value";
            this.clmArgumentValue.Name = "clmArgumentValue";
            // 
            // cbxFunctionLookups
            // 
            this.cbxFunctionLookups.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxFunctionLookups.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxFunctionLookups.FormattingEnabled = true;
            this.cbxFunctionLookups.Location = new System.Drawing.Point(90, 0);
            this.cbxFunctionLookups.Name = "cbxFunctionLookups";
            this.cbxFunctionLookups.Size = new System.Drawing.Size(471, 21);
            this.cbxFunctionLookups.TabIndex = 0;
            this.cbxFunctionLookups.SelectedIndexChanged += new System.EventHandler(this.cbxFunctionLookups_SelectedIndexChanged);
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Dock = System.Windows.Forms.DockStyle.Left;
            this.label5.Location = new System.Drawing.Point(0, 0);
            this.label5.Name = "label5";
            this.label5.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label5.Size = new System.Drawing.Size(90, 17);
            this.label5.TabIndex = 2;
            this.label5.Text = "Lookup Function:";
            // 
            // pnlTableLookup
            // 
            this.pnlTableLookup.AutoSize = true;
            this.pnlTableLookup.Controls.Add(this.btnAddEditTableLookups);
            this.pnlTableLookup.Controls.Add(this.cbxTableLookups);
            this.pnlTableLookup.Controls.Add(this.label4);
            this.pnlTableLookup.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlTableLookup.Location = new System.Drawing.Point(0, 40);
            this.pnlTableLookup.Name = "pnlTableLookup";
            this.pnlTableLookup.Size = new System.Drawing.Size(561, 24);
            this.pnlTableLookup.TabIndex = 2;
            this.pnlTableLookup.Visible = false;
            // 
            // btnAddEditTableLookups
            // 
            this.btnAddEditTableLookups.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnAddEditTableLookups.Location = new System.Drawing.Point(533, 0);
            this.btnAddEditTableLookups.Name = "btnAddEditTableLookups";
            this.btnAddEditTableLookups.Size = new System.Drawing.Size(25, 21);
            this.btnAddEditTableLookups.TabIndex = 3;
            this.btnAddEditTableLookups.Text = "...";
            this.btnAddEditTableLookups.UseVisualStyleBackColor = true;
            this.btnAddEditTableLookups.Click += new System.EventHandler(this.btnAddEditTableLookups_Click);
            // 
            // cbxTableLookups
            // 
            this.cbxTableLookups.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.cbxTableLookups.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.cbxTableLookups.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.cbxTableLookups.FormattingEnabled = true;
            this.cbxTableLookups.Location = new System.Drawing.Point(76, 0);
            this.cbxTableLookups.Name = "cbxTableLookups";
            this.cbxTableLookups.Size = new System.Drawing.Size(451, 21);
            this.cbxTableLookups.TabIndex = 0;
            this.cbxTableLookups.SelectedIndexChanged += new System.EventHandler(this.cbxTableLookups_SelectedIndexChanged);
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Dock = System.Windows.Forms.DockStyle.Left;
            this.label4.Location = new System.Drawing.Point(0, 0);
            this.label4.Name = "label4";
            this.label4.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label4.Size = new System.Drawing.Size(76, 17);
            this.label4.TabIndex = 2;
            this.label4.Text = "Lookup Table:";
            // 
            // pnlStandardValue
            // 
            this.pnlStandardValue.AutoSize = true;
            this.pnlStandardValue.Controls.Add(this.tbxStandardValue);
            this.pnlStandardValue.Controls.Add(this.label3);
            this.pnlStandardValue.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlStandardValue.Location = new System.Drawing.Point(0, 20);
            this.pnlStandardValue.Name = "pnlStandardValue";
            this.pnlStandardValue.Size = new System.Drawing.Size(561, 20);
            this.pnlStandardValue.TabIndex = 1;
            // 
            // tbxStandardValue
            // 
            this.tbxStandardValue.Dock = System.Windows.Forms.DockStyle.Top;
            this.tbxStandardValue.Location = new System.Drawing.Point(37, 0);
            this.tbxStandardValue.Name = "tbxStandardValue";
            this.tbxStandardValue.Size = new System.Drawing.Size(524, 20);
            this.tbxStandardValue.TabIndex = 0;
            this.tbxStandardValue.TextChanged += new System.EventHandler(this.tbxStandardValue_TextChanged);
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
            this.panel5.Controls.Add(this.radCustomFunction);
            this.panel5.Controls.Add(this.radFunctionLookup);
            this.panel5.Controls.Add(this.radTableLookup);
            this.panel5.Controls.Add(this.radStandardValue);
            this.panel5.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel5.Location = new System.Drawing.Point(0, 0);
            this.panel5.Name = "panel5";
            this.panel5.Size = new System.Drawing.Size(561, 20);
            this.panel5.TabIndex = 0;
            // 
            // radCustomFunction
            // 
            this.radCustomFunction.AutoSize = true;
            this.radCustomFunction.Dock = System.Windows.Forms.DockStyle.Left;
            this.radCustomFunction.Location = new System.Drawing.Point(304, 0);
            this.radCustomFunction.Name = "radCustomFunction";
            this.radCustomFunction.Size = new System.Drawing.Size(104, 20);
            this.radCustomFunction.TabIndex = 3;
            this.radCustomFunction.Text = "Custom Function";
            this.radCustomFunction.UseVisualStyleBackColor = true;
            this.radCustomFunction.CheckedChanged += new System.EventHandler(this.radCustomFunction_CheckedChanged);
            // 
            // radFunctionLookup
            // 
            this.radFunctionLookup.AutoSize = true;
            this.radFunctionLookup.Dock = System.Windows.Forms.DockStyle.Left;
            this.radFunctionLookup.Location = new System.Drawing.Point(194, 0);
            this.radFunctionLookup.Name = "radFunctionLookup";
            this.radFunctionLookup.Size = new System.Drawing.Size(110, 20);
            this.radFunctionLookup.TabIndex = 2;
            this.radFunctionLookup.Text = "Function Look-Up";
            this.radFunctionLookup.UseVisualStyleBackColor = true;
            this.radFunctionLookup.CheckedChanged += new System.EventHandler(this.radFunctionLookup_CheckedChanged);
            // 
            // radTableLookup
            // 
            this.radTableLookup.AutoSize = true;
            this.radTableLookup.Dock = System.Windows.Forms.DockStyle.Left;
            this.radTableLookup.Location = new System.Drawing.Point(98, 0);
            this.radTableLookup.Name = "radTableLookup";
            this.radTableLookup.Size = new System.Drawing.Size(96, 20);
            this.radTableLookup.TabIndex = 1;
            this.radTableLookup.Text = "Table Look-Up";
            this.radTableLookup.UseVisualStyleBackColor = true;
            this.radTableLookup.CheckedChanged += new System.EventHandler(this.radTableLookup_CheckedChanged);
            // 
            // radStandardValue
            // 
            this.radStandardValue.AutoSize = true;
            this.radStandardValue.Checked = true;
            this.radStandardValue.Dock = System.Windows.Forms.DockStyle.Left;
            this.radStandardValue.Location = new System.Drawing.Point(0, 0);
            this.radStandardValue.Name = "radStandardValue";
            this.radStandardValue.Size = new System.Drawing.Size(98, 20);
            this.radStandardValue.TabIndex = 0;
            this.radStandardValue.TabStop = true;
            this.radStandardValue.Text = "Standard Value";
            this.radStandardValue.UseVisualStyleBackColor = true;
            this.radStandardValue.CheckedChanged += new System.EventHandler(this.radStandardValue_CheckedChanged);
            // 
            // BOMValueActionControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Controls.Add(this.panel4);
            this.Controls.Add(this.panel1);
            this.Name = "BOMValueActionControl";
            this.Size = new System.Drawing.Size(722, 285);
            this.Load += new System.EventHandler(this.BOMValueActionControl_Load);
            this.groupBox1.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.panel3.ResumeLayout(false);
            this.panel3.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.panel4.ResumeLayout(false);
            this.panel4.PerformLayout();
            this.pnlCustomFunctions.ResumeLayout(false);
            this.pnlCustomFunctions.PerformLayout();
            this.pnlFunctionLookup.ResumeLayout(false);
            this.pnlFunctionLookup.PerformLayout();
            this.panel6.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvLookupFunctionArguments)).EndInit();
            this.pnlTableLookup.ResumeLayout(false);
            this.pnlTableLookup.PerformLayout();
            this.pnlStandardValue.ResumeLayout(false);
            this.pnlStandardValue.PerformLayout();
            this.panel5.ResumeLayout(false);
            this.panel5.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.TextBox tbxRoundingPrecision;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.CheckBox chkRoundResult;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.Panel panel5;
        private System.Windows.Forms.RadioButton radCustomFunction;
        private System.Windows.Forms.RadioButton radFunctionLookup;
        private System.Windows.Forms.RadioButton radTableLookup;
        private System.Windows.Forms.RadioButton radStandardValue;
        private System.Windows.Forms.Panel pnlStandardValue;
        private System.Windows.Forms.TextBox tbxStandardValue;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.ComboBox cbxRoundingDirection;
        private System.Windows.Forms.Panel pnlTableLookup;
        private System.Windows.Forms.ComboBox cbxTableLookups;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Panel pnlFunctionLookup;
        private System.Windows.Forms.ComboBox cbxFunctionLookups;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.DataGridView dgvLookupFunctionArguments;
        private System.Windows.Forms.Panel pnlCustomFunctions;
        private System.Windows.Forms.ComboBox cbxCustomFunctions;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmArgumentName;
        private System.Windows.Forms.DataGridViewComboBoxColumn clmArgumentValue;
        private System.Windows.Forms.Panel panel6;
        private System.Windows.Forms.Button btnAddEditTableLookups;
        private System.Windows.Forms.ComboBox cbValueModificationType;
    }
}
