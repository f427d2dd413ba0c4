namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls
{
    partial class PricingValueActionControl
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
            this.panel4 = new System.Windows.Forms.Panel();
            this.pnlCustomAction = new System.Windows.Forms.Panel();
            this.lblAction = new System.Windows.Forms.Label();
            this.cboCustActions = new System.Windows.Forms.ComboBox();
            this.pnlPricingValueLookup = new System.Windows.Forms.Panel();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.panel11 = new System.Windows.Forms.Panel();
            this.tbxAdderValue = new System.Windows.Forms.TextBox();
            this.chkIncreaseDecreaseValue = new System.Windows.Forms.CheckBox();
            this.panel10 = new System.Windows.Forms.Panel();
            this.tbxMultiplyValue = new System.Windows.Forms.TextBox();
            this.chkMultiplyValue = new System.Windows.Forms.CheckBox();
            this.panel7 = new System.Windows.Forms.Panel();
            this.panel9 = new System.Windows.Forms.Panel();
            this.lblProperty = new System.Windows.Forms.Label();
            this.pnlCustomFunctions = new System.Windows.Forms.Panel();
            this.cbxCustomFunction = new System.Windows.Forms.ComboBox();
            this.pnlTableLookup = new System.Windows.Forms.Panel();
            this.cbxTableLookup = new System.Windows.Forms.ComboBox();
            this.pnlCustomPricingVariable = new System.Windows.Forms.Panel();
            this.cbxCustomPricingVariable = new System.Windows.Forms.ComboBox();
            this.pnlPricingVariable = new System.Windows.Forms.Panel();
            this.cbxPricingVariable = new System.Windows.Forms.ComboBox();
            this.pnlExistingPriceMod = new System.Windows.Forms.Panel();
            this.cboProperty = new System.Windows.Forms.ComboBox();
            this.cbxExistingPriceMods = new System.Windows.Forms.ComboBox();
            this.label5 = new System.Windows.Forms.Label();
            this.panel8 = new System.Windows.Forms.Panel();
            this.panel13 = new System.Windows.Forms.Panel();
            this.cbxValueType = new System.Windows.Forms.ComboBox();
            this.label4 = new System.Windows.Forms.Label();
            this.pnlStandardValue = new System.Windows.Forms.Panel();
            this.tbxStandardValue = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.panel5 = new System.Windows.Forms.Panel();
            this.radPricingValueLookup = new System.Windows.Forms.RadioButton();
            this.radStandardValue = new System.Windows.Forms.RadioButton();
            this.panel1 = new System.Windows.Forms.Panel();
            this.panel6 = new System.Windows.Forms.Panel();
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
            this.cbModificationType = new System.Windows.Forms.ComboBox();
            this.panel4.SuspendLayout();
            this.pnlCustomAction.SuspendLayout();
            this.pnlPricingValueLookup.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.panel11.SuspendLayout();
            this.panel10.SuspendLayout();
            this.panel7.SuspendLayout();
            this.panel9.SuspendLayout();
            this.pnlCustomFunctions.SuspendLayout();
            this.pnlTableLookup.SuspendLayout();
            this.pnlCustomPricingVariable.SuspendLayout();
            this.pnlPricingVariable.SuspendLayout();
            this.pnlExistingPriceMod.SuspendLayout();
            this.panel8.SuspendLayout();
            this.panel13.SuspendLayout();
            this.pnlStandardValue.SuspendLayout();
            this.panel5.SuspendLayout();
            this.panel1.SuspendLayout();
            this.panel6.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.panel3.SuspendLayout();
            this.panel2.SuspendLayout();
            this.panel12.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel4
            // 
            this.panel4.AutoSize = true;
            this.panel4.Controls.Add(this.pnlCustomAction);
            this.panel4.Controls.Add(this.pnlPricingValueLookup);
            this.panel4.Controls.Add(this.pnlStandardValue);
            this.panel4.Controls.Add(this.panel5);
            this.panel4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel4.Location = new System.Drawing.Point(161, 0);
            this.panel4.Name = "panel4";
            this.panel4.Padding = new System.Windows.Forms.Padding(5);
            this.panel4.Size = new System.Drawing.Size(604, 308);
            this.panel4.TabIndex = 1;
            // 
            // pnlCustomAction
            // 
            this.pnlCustomAction.Controls.Add(this.lblAction);
            this.pnlCustomAction.Controls.Add(this.cboCustActions);
            this.pnlCustomAction.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlCustomAction.Location = new System.Drawing.Point(5, 253);
            this.pnlCustomAction.Name = "pnlCustomAction";
            this.pnlCustomAction.Padding = new System.Windows.Forms.Padding(0, 2, 0, 2);
            this.pnlCustomAction.Size = new System.Drawing.Size(594, 45);
            this.pnlCustomAction.TabIndex = 13;
            // 
            // lblAction
            // 
            this.lblAction.AutoSize = true;
            this.lblAction.Location = new System.Drawing.Point(3, 20);
            this.lblAction.Name = "lblAction";
            this.lblAction.Size = new System.Drawing.Size(40, 13);
            this.lblAction.TabIndex = 5;
            this.lblAction.Text = "Action:";
            // 
            // cboCustActions
            // 
            this.cboCustActions.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.cboCustActions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboCustActions.FormattingEnabled = true;
            this.cboCustActions.Location = new System.Drawing.Point(49, 17);
            this.cboCustActions.Name = "cboCustActions";
            this.cboCustActions.Size = new System.Drawing.Size(545, 21);
            this.cboCustActions.TabIndex = 4;
            // 
            // pnlPricingValueLookup
            // 
            this.pnlPricingValueLookup.AutoSize = true;
            this.pnlPricingValueLookup.Controls.Add(this.groupBox3);
            this.pnlPricingValueLookup.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlPricingValueLookup.Location = new System.Drawing.Point(5, 45);
            this.pnlPricingValueLookup.Name = "pnlPricingValueLookup";
            this.pnlPricingValueLookup.Size = new System.Drawing.Size(594, 208);
            this.pnlPricingValueLookup.TabIndex = 2;
            this.pnlPricingValueLookup.Visible = false;
            // 
            // groupBox3
            // 
            this.groupBox3.AutoSize = true;
            this.groupBox3.Controls.Add(this.panel11);
            this.groupBox3.Controls.Add(this.panel10);
            this.groupBox3.Controls.Add(this.panel7);
            this.groupBox3.Dock = System.Windows.Forms.DockStyle.Top;
            this.groupBox3.Location = new System.Drawing.Point(0, 0);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.Size = new System.Drawing.Size(594, 208);
            this.groupBox3.TabIndex = 0;
            this.groupBox3.TabStop = false;
            this.groupBox3.Text = "Pricing Value Options";
            // 
            // panel11
            // 
            this.panel11.AutoSize = true;
            this.panel11.Controls.Add(this.tbxAdderValue);
            this.panel11.Controls.Add(this.chkIncreaseDecreaseValue);
            this.panel11.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel11.Location = new System.Drawing.Point(3, 181);
            this.panel11.Name = "panel11";
            this.panel11.Padding = new System.Windows.Forms.Padding(0, 2, 0, 2);
            this.panel11.Size = new System.Drawing.Size(588, 24);
            this.panel11.TabIndex = 2;
            // 
            // tbxAdderValue
            // 
            this.tbxAdderValue.Dock = System.Windows.Forms.DockStyle.Top;
            this.tbxAdderValue.Enabled = false;
            this.tbxAdderValue.Location = new System.Drawing.Point(148, 2);
            this.tbxAdderValue.Name = "tbxAdderValue";
            this.tbxAdderValue.Size = new System.Drawing.Size(440, 20);
            this.tbxAdderValue.TabIndex = 1;
            this.tbxAdderValue.Validated += new System.EventHandler(this.tbxAdderValue_Validated);
            this.tbxAdderValue.Validating += new System.ComponentModel.CancelEventHandler(this.tbxAdderValue_Validating);
            // 
            // chkIncreaseDecreaseValue
            // 
            this.chkIncreaseDecreaseValue.AutoSize = true;
            this.chkIncreaseDecreaseValue.Dock = System.Windows.Forms.DockStyle.Left;
            this.chkIncreaseDecreaseValue.Location = new System.Drawing.Point(0, 2);
            this.chkIncreaseDecreaseValue.Name = "chkIncreaseDecreaseValue";
            this.chkIncreaseDecreaseValue.Size = new System.Drawing.Size(148, 20);
            this.chkIncreaseDecreaseValue.TabIndex = 0;
            this.chkIncreaseDecreaseValue.Text = "Increase/Decrease Value";
            this.chkIncreaseDecreaseValue.UseVisualStyleBackColor = true;
            this.chkIncreaseDecreaseValue.CheckedChanged += new System.EventHandler(this.chkIncreaseDecreaseValue_CheckedChanged);
            // 
            // panel10
            // 
            this.panel10.AutoSize = true;
            this.panel10.Controls.Add(this.tbxMultiplyValue);
            this.panel10.Controls.Add(this.chkMultiplyValue);
            this.panel10.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel10.Location = new System.Drawing.Point(3, 157);
            this.panel10.Name = "panel10";
            this.panel10.Padding = new System.Windows.Forms.Padding(0, 2, 0, 2);
            this.panel10.Size = new System.Drawing.Size(588, 24);
            this.panel10.TabIndex = 1;
            // 
            // tbxMultiplyValue
            // 
            this.tbxMultiplyValue.Dock = System.Windows.Forms.DockStyle.Top;
            this.tbxMultiplyValue.Enabled = false;
            this.tbxMultiplyValue.Location = new System.Drawing.Point(91, 2);
            this.tbxMultiplyValue.Name = "tbxMultiplyValue";
            this.tbxMultiplyValue.Size = new System.Drawing.Size(497, 20);
            this.tbxMultiplyValue.TabIndex = 1;
            this.tbxMultiplyValue.Validated += new System.EventHandler(this.tbxMultiplyValue_Validated);
            this.tbxMultiplyValue.Validating += new System.ComponentModel.CancelEventHandler(this.tbxMultiplyValue_Validating);
            // 
            // chkMultiplyValue
            // 
            this.chkMultiplyValue.AutoSize = true;
            this.chkMultiplyValue.Dock = System.Windows.Forms.DockStyle.Left;
            this.chkMultiplyValue.Location = new System.Drawing.Point(0, 2);
            this.chkMultiplyValue.Name = "chkMultiplyValue";
            this.chkMultiplyValue.Size = new System.Drawing.Size(91, 20);
            this.chkMultiplyValue.TabIndex = 0;
            this.chkMultiplyValue.Text = "Multiply Value";
            this.chkMultiplyValue.UseVisualStyleBackColor = true;
            this.chkMultiplyValue.CheckedChanged += new System.EventHandler(this.chkMultiplyValue_CheckedChanged);
            // 
            // panel7
            // 
            this.panel7.AutoSize = true;
            this.panel7.Controls.Add(this.panel9);
            this.panel7.Controls.Add(this.panel8);
            this.panel7.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel7.Location = new System.Drawing.Point(3, 16);
            this.panel7.Name = "panel7";
            this.panel7.Size = new System.Drawing.Size(588, 141);
            this.panel7.TabIndex = 0;
            // 
            // panel9
            // 
            this.panel9.AutoSize = true;
            this.panel9.Controls.Add(this.lblProperty);
            this.panel9.Controls.Add(this.pnlCustomFunctions);
            this.panel9.Controls.Add(this.pnlTableLookup);
            this.panel9.Controls.Add(this.pnlCustomPricingVariable);
            this.panel9.Controls.Add(this.pnlPricingVariable);
            this.panel9.Controls.Add(this.pnlExistingPriceMod);
            this.panel9.Controls.Add(this.label5);
            this.panel9.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel9.Location = new System.Drawing.Point(177, 0);
            this.panel9.Name = "panel9";
            this.panel9.Padding = new System.Windows.Forms.Padding(5, 0, 0, 0);
            this.panel9.Size = new System.Drawing.Size(411, 141);
            this.panel9.TabIndex = 1;
            // 
            // lblProperty
            // 
            this.lblProperty.AutoSize = true;
            this.lblProperty.Location = new System.Drawing.Point(212, 0);
            this.lblProperty.Name = "lblProperty";
            this.lblProperty.Size = new System.Drawing.Size(46, 13);
            this.lblProperty.TabIndex = 10;
            this.lblProperty.Text = "Property";
            // 
            // pnlCustomFunctions
            // 
            this.pnlCustomFunctions.AutoSize = true;
            this.pnlCustomFunctions.Controls.Add(this.cbxCustomFunction);
            this.pnlCustomFunctions.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlCustomFunctions.Location = new System.Drawing.Point(5, 116);
            this.pnlCustomFunctions.Name = "pnlCustomFunctions";
            this.pnlCustomFunctions.Padding = new System.Windows.Forms.Padding(0, 2, 0, 2);
            this.pnlCustomFunctions.Size = new System.Drawing.Size(406, 25);
            this.pnlCustomFunctions.TabIndex = 9;
            // 
            // cbxCustomFunction
            // 
            this.cbxCustomFunction.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxCustomFunction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxCustomFunction.FormattingEnabled = true;
            this.cbxCustomFunction.Location = new System.Drawing.Point(0, 2);
            this.cbxCustomFunction.Name = "cbxCustomFunction";
            this.cbxCustomFunction.Size = new System.Drawing.Size(406, 21);
            this.cbxCustomFunction.TabIndex = 4;
            this.cbxCustomFunction.SelectedIndexChanged += new System.EventHandler(this.cbxCustomFunction_SelectedIndexChanged);
            // 
            // pnlTableLookup
            // 
            this.pnlTableLookup.AutoSize = true;
            this.pnlTableLookup.Controls.Add(this.cbxTableLookup);
            this.pnlTableLookup.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlTableLookup.Location = new System.Drawing.Point(5, 91);
            this.pnlTableLookup.Name = "pnlTableLookup";
            this.pnlTableLookup.Padding = new System.Windows.Forms.Padding(0, 2, 0, 2);
            this.pnlTableLookup.Size = new System.Drawing.Size(406, 25);
            this.pnlTableLookup.TabIndex = 8;
            // 
            // cbxTableLookup
            // 
            this.cbxTableLookup.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxTableLookup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxTableLookup.FormattingEnabled = true;
            this.cbxTableLookup.Location = new System.Drawing.Point(0, 2);
            this.cbxTableLookup.Name = "cbxTableLookup";
            this.cbxTableLookup.Size = new System.Drawing.Size(406, 21);
            this.cbxTableLookup.TabIndex = 3;
            this.cbxTableLookup.SelectedIndexChanged += new System.EventHandler(this.cbxTableLookup_SelectedIndexChanged);
            // 
            // pnlCustomPricingVariable
            // 
            this.pnlCustomPricingVariable.AutoSize = true;
            this.pnlCustomPricingVariable.Controls.Add(this.cbxCustomPricingVariable);
            this.pnlCustomPricingVariable.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlCustomPricingVariable.Location = new System.Drawing.Point(5, 66);
            this.pnlCustomPricingVariable.Name = "pnlCustomPricingVariable";
            this.pnlCustomPricingVariable.Padding = new System.Windows.Forms.Padding(0, 2, 0, 2);
            this.pnlCustomPricingVariable.Size = new System.Drawing.Size(406, 25);
            this.pnlCustomPricingVariable.TabIndex = 7;
            // 
            // cbxCustomPricingVariable
            // 
            this.cbxCustomPricingVariable.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxCustomPricingVariable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxCustomPricingVariable.FormattingEnabled = true;
            this.cbxCustomPricingVariable.Location = new System.Drawing.Point(0, 2);
            this.cbxCustomPricingVariable.Name = "cbxCustomPricingVariable";
            this.cbxCustomPricingVariable.Size = new System.Drawing.Size(406, 21);
            this.cbxCustomPricingVariable.TabIndex = 2;
            this.cbxCustomPricingVariable.SelectedIndexChanged += new System.EventHandler(this.cbxCustomPricingVariable_SelectedIndexChanged);
            // 
            // pnlPricingVariable
            // 
            this.pnlPricingVariable.AutoSize = true;
            this.pnlPricingVariable.Controls.Add(this.cbxPricingVariable);
            this.pnlPricingVariable.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlPricingVariable.Location = new System.Drawing.Point(5, 41);
            this.pnlPricingVariable.Name = "pnlPricingVariable";
            this.pnlPricingVariable.Padding = new System.Windows.Forms.Padding(0, 2, 0, 2);
            this.pnlPricingVariable.Size = new System.Drawing.Size(406, 25);
            this.pnlPricingVariable.TabIndex = 6;
            // 
            // cbxPricingVariable
            // 
            this.cbxPricingVariable.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxPricingVariable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxPricingVariable.FormattingEnabled = true;
            this.cbxPricingVariable.Location = new System.Drawing.Point(0, 2);
            this.cbxPricingVariable.Name = "cbxPricingVariable";
            this.cbxPricingVariable.Size = new System.Drawing.Size(406, 21);
            this.cbxPricingVariable.TabIndex = 1;
            this.cbxPricingVariable.SelectedIndexChanged += new System.EventHandler(this.cbxPricingVariable_SelectedIndexChanged);
            // 
            // pnlExistingPriceMod
            // 
            this.pnlExistingPriceMod.AutoSize = true;
            this.pnlExistingPriceMod.Controls.Add(this.cboProperty);
            this.pnlExistingPriceMod.Controls.Add(this.cbxExistingPriceMods);
            this.pnlExistingPriceMod.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlExistingPriceMod.Location = new System.Drawing.Point(5, 13);
            this.pnlExistingPriceMod.Name = "pnlExistingPriceMod";
            this.pnlExistingPriceMod.Padding = new System.Windows.Forms.Padding(0, 2, 0, 2);
            this.pnlExistingPriceMod.Size = new System.Drawing.Size(406, 28);
            this.pnlExistingPriceMod.TabIndex = 5;
            // 
            // cboProperty
            // 
            this.cboProperty.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.cboProperty.FormattingEnabled = true;
            this.cboProperty.Location = new System.Drawing.Point(207, 2);
            this.cboProperty.Name = "cboProperty";
            this.cboProperty.Size = new System.Drawing.Size(196, 21);
            this.cboProperty.TabIndex = 1;
            // 
            // cbxExistingPriceMods
            // 
            this.cbxExistingPriceMods.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxExistingPriceMods.FormattingEnabled = true;
            this.cbxExistingPriceMods.Location = new System.Drawing.Point(0, 2);
            this.cbxExistingPriceMods.Name = "cbxExistingPriceMods";
            this.cbxExistingPriceMods.Size = new System.Drawing.Size(201, 21);
            this.cbxExistingPriceMods.TabIndex = 0;
            this.cbxExistingPriceMods.SelectedIndexChanged += new System.EventHandler(this.cbxExistingPriceMods_SelectedIndexChanged);
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Dock = System.Windows.Forms.DockStyle.Top;
            this.label5.Location = new System.Drawing.Point(5, 0);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(34, 13);
            this.label5.TabIndex = 0;
            this.label5.Text = "Value";
            // 
            // panel8
            // 
            this.panel8.Controls.Add(this.panel13);
            this.panel8.Controls.Add(this.label4);
            this.panel8.Dock = System.Windows.Forms.DockStyle.Left;
            this.panel8.Location = new System.Drawing.Point(0, 0);
            this.panel8.Name = "panel8";
            this.panel8.Size = new System.Drawing.Size(177, 141);
            this.panel8.TabIndex = 0;
            // 
            // panel13
            // 
            this.panel13.AutoSize = true;
            this.panel13.Controls.Add(this.cbxValueType);
            this.panel13.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel13.Location = new System.Drawing.Point(0, 13);
            this.panel13.Name = "panel13";
            this.panel13.Padding = new System.Windows.Forms.Padding(0, 2, 0, 2);
            this.panel13.Size = new System.Drawing.Size(177, 25);
            this.panel13.TabIndex = 1;
            // 
            // cbxValueType
            // 
            this.cbxValueType.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxValueType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxValueType.FormattingEnabled = true;
            this.cbxValueType.Location = new System.Drawing.Point(0, 2);
            this.cbxValueType.Name = "cbxValueType";
            this.cbxValueType.Size = new System.Drawing.Size(177, 21);
            this.cbxValueType.TabIndex = 0;
            this.cbxValueType.SelectedIndexChanged += new System.EventHandler(this.cbxValueType_SelectedIndexChanged);
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Dock = System.Windows.Forms.DockStyle.Top;
            this.label4.Location = new System.Drawing.Point(0, 0);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(61, 13);
            this.label4.TabIndex = 0;
            this.label4.Text = "Value Type";
            // 
            // pnlStandardValue
            // 
            this.pnlStandardValue.AutoSize = true;
            this.pnlStandardValue.Controls.Add(this.tbxStandardValue);
            this.pnlStandardValue.Controls.Add(this.label3);
            this.pnlStandardValue.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlStandardValue.Location = new System.Drawing.Point(5, 25);
            this.pnlStandardValue.Name = "pnlStandardValue";
            this.pnlStandardValue.Size = new System.Drawing.Size(594, 20);
            this.pnlStandardValue.TabIndex = 1;
            this.pnlStandardValue.Visible = false;
            // 
            // tbxStandardValue
            // 
            this.tbxStandardValue.Dock = System.Windows.Forms.DockStyle.Top;
            this.tbxStandardValue.Location = new System.Drawing.Point(37, 0);
            this.tbxStandardValue.Name = "tbxStandardValue";
            this.tbxStandardValue.Size = new System.Drawing.Size(557, 20);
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
            this.panel5.Controls.Add(this.radPricingValueLookup);
            this.panel5.Controls.Add(this.radStandardValue);
            this.panel5.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel5.Location = new System.Drawing.Point(5, 5);
            this.panel5.Name = "panel5";
            this.panel5.Size = new System.Drawing.Size(594, 20);
            this.panel5.TabIndex = 0;
            // 
            // radPricingValueLookup
            // 
            this.radPricingValueLookup.AutoSize = true;
            this.radPricingValueLookup.Dock = System.Windows.Forms.DockStyle.Left;
            this.radPricingValueLookup.Location = new System.Drawing.Point(98, 0);
            this.radPricingValueLookup.Name = "radPricingValueLookup";
            this.radPricingValueLookup.Size = new System.Drawing.Size(131, 20);
            this.radPricingValueLookup.TabIndex = 1;
            this.radPricingValueLookup.Text = "Pricing Value Look-Up";
            this.radPricingValueLookup.UseVisualStyleBackColor = true;
            this.radPricingValueLookup.CheckedChanged += new System.EventHandler(this.radPricingValueLookup_CheckedChanged);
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
            // panel1
            // 
            this.panel1.Controls.Add(this.panel6);
            this.panel1.Controls.Add(this.panel12);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Left;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Padding = new System.Windows.Forms.Padding(5);
            this.panel1.Size = new System.Drawing.Size(161, 308);
            this.panel1.TabIndex = 0;
            // 
            // panel6
            // 
            this.panel6.AutoSize = true;
            this.panel6.Controls.Add(this.groupBox2);
            this.panel6.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel6.Location = new System.Drawing.Point(5, 52);
            this.panel6.Name = "panel6";
            this.panel6.Padding = new System.Windows.Forms.Padding(0, 5, 0, 0);
            this.panel6.Size = new System.Drawing.Size(151, 90);
            this.panel6.TabIndex = 2;
            // 
            // groupBox2
            // 
            this.groupBox2.AutoSize = true;
            this.groupBox2.Controls.Add(this.panel3);
            this.groupBox2.Controls.Add(this.panel2);
            this.groupBox2.Controls.Add(this.chkRoundResult);
            this.groupBox2.Dock = System.Windows.Forms.DockStyle.Top;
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
            this.chkRoundResult.Size = new System.Drawing.Size(145, 17);
            this.chkRoundResult.TabIndex = 0;
            this.chkRoundResult.Text = "Round Result";
            this.chkRoundResult.UseVisualStyleBackColor = true;
            this.chkRoundResult.CheckedChanged += new System.EventHandler(this.chkRoundResult_CheckedChanged);
            // 
            // panel12
            // 
            this.panel12.AutoSize = true;
            this.panel12.Controls.Add(this.groupBox1);
            this.panel12.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel12.Location = new System.Drawing.Point(5, 5);
            this.panel12.Name = "panel12";
            this.panel12.Padding = new System.Windows.Forms.Padding(0, 0, 0, 5);
            this.panel12.Size = new System.Drawing.Size(151, 47);
            this.panel12.TabIndex = 1;
            // 
            // groupBox1
            // 
            this.groupBox1.AutoSize = true;
            this.groupBox1.Controls.Add(this.cbModificationType);
            this.groupBox1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBox1.Location = new System.Drawing.Point(0, 0);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Padding = new System.Windows.Forms.Padding(3, 3, 3, 5);
            this.groupBox1.Size = new System.Drawing.Size(151, 42);
            this.groupBox1.TabIndex = 0;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Value Modification Type";
            // 
            // cbModificationType
            // 
            this.cbModificationType.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbModificationType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbModificationType.FormattingEnabled = true;
            this.cbModificationType.Location = new System.Drawing.Point(3, 16);
            this.cbModificationType.Name = "cbModificationType";
            this.cbModificationType.Size = new System.Drawing.Size(145, 21);
            this.cbModificationType.TabIndex = 3;
            this.cbModificationType.SelectedIndexChanged += new System.EventHandler(this.cbModificationType_SelectedIndexChanged);
            // 
            // PricingValueActionControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Controls.Add(this.panel4);
            this.Controls.Add(this.panel1);
            this.Name = "PricingValueActionControl";
            this.Size = new System.Drawing.Size(765, 308);
            this.panel4.ResumeLayout(false);
            this.panel4.PerformLayout();
            this.pnlCustomAction.ResumeLayout(false);
            this.pnlCustomAction.PerformLayout();
            this.pnlPricingValueLookup.ResumeLayout(false);
            this.pnlPricingValueLookup.PerformLayout();
            this.groupBox3.ResumeLayout(false);
            this.groupBox3.PerformLayout();
            this.panel11.ResumeLayout(false);
            this.panel11.PerformLayout();
            this.panel10.ResumeLayout(false);
            this.panel10.PerformLayout();
            this.panel7.ResumeLayout(false);
            this.panel7.PerformLayout();
            this.panel9.ResumeLayout(false);
            this.panel9.PerformLayout();
            this.pnlCustomFunctions.ResumeLayout(false);
            this.pnlTableLookup.ResumeLayout(false);
            this.pnlCustomPricingVariable.ResumeLayout(false);
            this.pnlPricingVariable.ResumeLayout(false);
            this.pnlExistingPriceMod.ResumeLayout(false);
            this.panel8.ResumeLayout(false);
            this.panel8.PerformLayout();
            this.panel13.ResumeLayout(false);
            this.pnlStandardValue.ResumeLayout(false);
            this.pnlStandardValue.PerformLayout();
            this.panel5.ResumeLayout(false);
            this.panel5.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.panel6.ResumeLayout(false);
            this.panel6.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.panel3.ResumeLayout(false);
            this.panel3.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.panel12.ResumeLayout(false);
            this.panel12.PerformLayout();
            this.groupBox1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.Panel pnlStandardValue;
        private System.Windows.Forms.TextBox tbxStandardValue;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Panel panel5;
        private System.Windows.Forms.RadioButton radPricingValueLookup;
        private System.Windows.Forms.RadioButton radStandardValue;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.TextBox tbxRoundingPrecision;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.ComboBox cbxRoundingDirection;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.CheckBox chkRoundResult;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Panel pnlPricingValueLookup;
        private System.Windows.Forms.GroupBox groupBox3;
        private System.Windows.Forms.Panel panel7;
        private System.Windows.Forms.Panel panel9;
        private System.Windows.Forms.ComboBox cbxExistingPriceMods;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Panel panel8;
        private System.Windows.Forms.ComboBox cbxValueType;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Panel panel10;
        private System.Windows.Forms.Panel panel11;
        private System.Windows.Forms.TextBox tbxAdderValue;
        private System.Windows.Forms.CheckBox chkIncreaseDecreaseValue;
        private System.Windows.Forms.TextBox tbxMultiplyValue;
        private System.Windows.Forms.CheckBox chkMultiplyValue;
        private System.Windows.Forms.ComboBox cbxPricingVariable;
        private System.Windows.Forms.ComboBox cbxCustomPricingVariable;
        private System.Windows.Forms.ComboBox cbxTableLookup;
        private System.Windows.Forms.ComboBox cbxCustomFunction;
        private System.Windows.Forms.Panel panel6;
        private System.Windows.Forms.Panel panel12;
        private System.Windows.Forms.Panel pnlExistingPriceMod;
        private System.Windows.Forms.Panel pnlCustomFunctions;
        private System.Windows.Forms.Panel pnlTableLookup;
        private System.Windows.Forms.Panel pnlCustomPricingVariable;
        private System.Windows.Forms.Panel pnlPricingVariable;
        private System.Windows.Forms.Panel panel13;
        private System.Windows.Forms.ComboBox cbModificationType;
        private System.Windows.Forms.ComboBox cboProperty;
        private System.Windows.Forms.Label lblProperty;
        private System.Windows.Forms.Panel pnlCustomAction;
        private System.Windows.Forms.Label lblAction;
        private System.Windows.Forms.ComboBox cboCustActions;
    }
}
