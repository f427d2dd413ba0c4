namespace DorroTo.LineItemControl
{
    partial class PricingWorksheetControl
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PricingWorksheetControl));
            this.pnlGeneralPricingAdvanced = new System.Windows.Forms.Panel();
            this.chkIncludeSetupCharges = new System.Windows.Forms.CheckBox();
            this.pnlRetentionWarning = new System.Windows.Forms.Panel();
            this.lblRetentionWarning = new System.Windows.Forms.Label();
            this.pnlRetention = new System.Windows.Forms.Panel();
            this.lblRetentionPct = new System.Windows.Forms.Label();
            this.txtRetentionPct = new System.Windows.Forms.TextBox();
            this.pnlTwoStep = new System.Windows.Forms.Panel();
            this.lblTwoStepPct = new System.Windows.Forms.Label();
            this.txtTwoStepPercent = new System.Windows.Forms.TextBox();
            this.lblTwoStepAmt = new System.Windows.Forms.Label();
            this.txtTwoStepAmt = new System.Windows.Forms.TextBox();
            this.comboBoxTaxExempt = new System.Windows.Forms.ComboBox();
            this.labelTaxExempt = new System.Windows.Forms.Label();
            this.lblLaborAmt = new System.Windows.Forms.Label();
            this.txtTax2 = new System.Windows.Forms.TextBox();
            this.txtLaborAmt = new System.Windows.Forms.TextBox();
            this.lblTax2 = new System.Windows.Forms.Label();
            this.lblLaborTaxable = new System.Windows.Forms.Label();
            this.txtTax1 = new System.Windows.Forms.TextBox();
            this.comboLaborTaxable = new System.Windows.Forms.ComboBox();
            this.lblTax1 = new System.Windows.Forms.Label();
            this.lblFreight = new System.Windows.Forms.Label();
            this.txtFreightPct = new System.Windows.Forms.TextBox();
            this.lblFreightAmt = new System.Windows.Forms.Label();
            this.txtFreightAmt = new System.Windows.Forms.TextBox();
            this.lblFreightTaxable = new System.Windows.Forms.Label();
            this.comboFreightTaxable = new System.Windows.Forms.ComboBox();
            this.lblLaborPct = new System.Windows.Forms.Label();
            this.txtLaborPct = new System.Windows.Forms.TextBox();
            this.imageListHidePricing = new System.Windows.Forms.ImageList(this.components);
            this.pnlGeneralPricing = new System.Windows.Forms.Panel();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.pnlSaveAsQuotePreference = new System.Windows.Forms.Panel();
            this.chkSaveAsQuotePreference = new System.Windows.Forms.CheckBox();
            this.pnlAdvancedOptionsButton = new System.Windows.Forms.Panel();
            this.btnShowAdvancedPricing = new System.Windows.Forms.Button();
            this.pnlApplyToAll = new System.Windows.Forms.Panel();
            this.chkApplyAll = new System.Windows.Forms.CheckBox();
            this.pnlUpdateLines = new System.Windows.Forms.Panel();
            this.btnApplyPricing = new System.Windows.Forms.Button();
            this.pnlHidePricingButton = new System.Windows.Forms.Panel();
            this.btnHideGeneralPricing = new System.Windows.Forms.Button();
            this.pnlGeneralPricingFields = new System.Windows.Forms.Panel();
            this.pnlPricingAmount = new System.Windows.Forms.Panel();
            this.txtMarkupAmt = new System.Windows.Forms.TextBox();
            this.lblMarkupAmt = new System.Windows.Forms.Label();
            this.pnlGMPct = new System.Windows.Forms.Panel();
            this.txtGMPctOrMultiplier = new System.Windows.Forms.TextBox();
            this.lblGMPct = new System.Windows.Forms.Label();
            this.pnlPricingPercent = new System.Windows.Forms.Panel();
            this.lblMarkupPct = new System.Windows.Forms.Label();
            this.txtMarkupPct = new System.Windows.Forms.TextBox();
            this.pnlGeneralPricingAdvanced.SuspendLayout();
            this.pnlRetentionWarning.SuspendLayout();
            this.pnlRetention.SuspendLayout();
            this.pnlTwoStep.SuspendLayout();
            this.pnlGeneralPricing.SuspendLayout();
            this.pnlButtons.SuspendLayout();
            this.pnlSaveAsQuotePreference.SuspendLayout();
            this.pnlAdvancedOptionsButton.SuspendLayout();
            this.pnlApplyToAll.SuspendLayout();
            this.pnlUpdateLines.SuspendLayout();
            this.pnlHidePricingButton.SuspendLayout();
            this.pnlGeneralPricingFields.SuspendLayout();
            this.pnlPricingAmount.SuspendLayout();
            this.pnlGMPct.SuspendLayout();
            this.pnlPricingPercent.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlGeneralPricingAdvanced
            // 
            this.pnlGeneralPricingAdvanced.Controls.Add(this.chkIncludeSetupCharges);
            this.pnlGeneralPricingAdvanced.Controls.Add(this.pnlRetentionWarning);
            this.pnlGeneralPricingAdvanced.Controls.Add(this.pnlRetention);
            this.pnlGeneralPricingAdvanced.Controls.Add(this.pnlTwoStep);
            this.pnlGeneralPricingAdvanced.Controls.Add(this.comboBoxTaxExempt);
            this.pnlGeneralPricingAdvanced.Controls.Add(this.labelTaxExempt);
            this.pnlGeneralPricingAdvanced.Controls.Add(this.lblLaborAmt);
            this.pnlGeneralPricingAdvanced.Controls.Add(this.txtTax2);
            this.pnlGeneralPricingAdvanced.Controls.Add(this.txtLaborAmt);
            this.pnlGeneralPricingAdvanced.Controls.Add(this.lblTax2);
            this.pnlGeneralPricingAdvanced.Controls.Add(this.lblLaborTaxable);
            this.pnlGeneralPricingAdvanced.Controls.Add(this.txtTax1);
            this.pnlGeneralPricingAdvanced.Controls.Add(this.comboLaborTaxable);
            this.pnlGeneralPricingAdvanced.Controls.Add(this.lblTax1);
            this.pnlGeneralPricingAdvanced.Controls.Add(this.lblFreight);
            this.pnlGeneralPricingAdvanced.Controls.Add(this.txtFreightPct);
            this.pnlGeneralPricingAdvanced.Controls.Add(this.lblFreightAmt);
            this.pnlGeneralPricingAdvanced.Controls.Add(this.txtFreightAmt);
            this.pnlGeneralPricingAdvanced.Controls.Add(this.lblFreightTaxable);
            this.pnlGeneralPricingAdvanced.Controls.Add(this.comboFreightTaxable);
            this.pnlGeneralPricingAdvanced.Controls.Add(this.lblLaborPct);
            this.pnlGeneralPricingAdvanced.Controls.Add(this.txtLaborPct);
            resources.ApplyResources(this.pnlGeneralPricingAdvanced, "pnlGeneralPricingAdvanced");
            this.pnlGeneralPricingAdvanced.Name = "pnlGeneralPricingAdvanced";
            // 
            // chkIncludeSetupCharges
            // 
            resources.ApplyResources(this.chkIncludeSetupCharges, "chkIncludeSetupCharges");
            this.chkIncludeSetupCharges.Name = "chkIncludeSetupCharges";
            this.chkIncludeSetupCharges.UseVisualStyleBackColor = true;
            this.chkIncludeSetupCharges.CheckedChanged += new System.EventHandler(this.chkIncludeSetupCharges_CheckedChanged);
            // 
            // pnlRetentionWarning
            // 
            this.pnlRetentionWarning.Controls.Add(this.lblRetentionWarning);
            resources.ApplyResources(this.pnlRetentionWarning, "pnlRetentionWarning");
            this.pnlRetentionWarning.Name = "pnlRetentionWarning";
            // 
            // lblRetentionWarning
            // 
            resources.ApplyResources(this.lblRetentionWarning, "lblRetentionWarning");
            this.lblRetentionWarning.Name = "lblRetentionWarning";
            // 
            // pnlRetention
            // 
            this.pnlRetention.Controls.Add(this.lblRetentionPct);
            this.pnlRetention.Controls.Add(this.txtRetentionPct);
            resources.ApplyResources(this.pnlRetention, "pnlRetention");
            this.pnlRetention.Name = "pnlRetention";
            // 
            // lblRetentionPct
            // 
            resources.ApplyResources(this.lblRetentionPct, "lblRetentionPct");
            this.lblRetentionPct.Name = "lblRetentionPct";
            // 
            // txtRetentionPct
            // 
            resources.ApplyResources(this.txtRetentionPct, "txtRetentionPct");
            this.txtRetentionPct.Name = "txtRetentionPct";
            this.txtRetentionPct.Enter += new System.EventHandler(this.OnEnterPricingWorksheetTextBox);
            this.txtRetentionPct.Leave += new System.EventHandler(this.OnLeavePricingWorksheetTextBox);
            // 
            // pnlTwoStep
            // 
            this.pnlTwoStep.Controls.Add(this.lblTwoStepPct);
            this.pnlTwoStep.Controls.Add(this.txtTwoStepPercent);
            this.pnlTwoStep.Controls.Add(this.lblTwoStepAmt);
            this.pnlTwoStep.Controls.Add(this.txtTwoStepAmt);
            resources.ApplyResources(this.pnlTwoStep, "pnlTwoStep");
            this.pnlTwoStep.Name = "pnlTwoStep";
            // 
            // lblTwoStepPct
            // 
            resources.ApplyResources(this.lblTwoStepPct, "lblTwoStepPct");
            this.lblTwoStepPct.Name = "lblTwoStepPct";
            // 
            // txtTwoStepPercent
            // 
            resources.ApplyResources(this.txtTwoStepPercent, "txtTwoStepPercent");
            this.txtTwoStepPercent.Name = "txtTwoStepPercent";
            this.txtTwoStepPercent.Enter += new System.EventHandler(this.OnEnterPricingWorksheetTextBox);
            this.txtTwoStepPercent.Leave += new System.EventHandler(this.OnLeavePricingWorksheetTextBox);
            // 
            // lblTwoStepAmt
            // 
            resources.ApplyResources(this.lblTwoStepAmt, "lblTwoStepAmt");
            this.lblTwoStepAmt.Name = "lblTwoStepAmt";
            // 
            // txtTwoStepAmt
            // 
            resources.ApplyResources(this.txtTwoStepAmt, "txtTwoStepAmt");
            this.txtTwoStepAmt.Name = "txtTwoStepAmt";
            this.txtTwoStepAmt.Enter += new System.EventHandler(this.OnEnterPricingWorksheetTextBox);
            this.txtTwoStepAmt.Leave += new System.EventHandler(this.OnLeavePricingWorksheetTextBox);
            // 
            // comboBoxTaxExempt
            // 
            this.comboBoxTaxExempt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxTaxExempt.Items.AddRange(new object[] {
            resources.GetString("comboBoxTaxExempt.Items"),
            resources.GetString("comboBoxTaxExempt.Items1"),
            resources.GetString("comboBoxTaxExempt.Items2")});
            resources.ApplyResources(this.comboBoxTaxExempt, "comboBoxTaxExempt");
            this.comboBoxTaxExempt.Name = "comboBoxTaxExempt";
            // 
            // labelTaxExempt
            // 
            resources.ApplyResources(this.labelTaxExempt, "labelTaxExempt");
            this.labelTaxExempt.Name = "labelTaxExempt";
            // 
            // lblLaborAmt
            // 
            resources.ApplyResources(this.lblLaborAmt, "lblLaborAmt");
            this.lblLaborAmt.Name = "lblLaborAmt";
            // 
            // txtTax2
            // 
            resources.ApplyResources(this.txtTax2, "txtTax2");
            this.txtTax2.Name = "txtTax2";
            this.txtTax2.Enter += new System.EventHandler(this.OnEnterPricingWorksheetTextBox);
            this.txtTax2.Leave += new System.EventHandler(this.OnLeavePricingWorksheetTextBox);
            // 
            // txtLaborAmt
            // 
            resources.ApplyResources(this.txtLaborAmt, "txtLaborAmt");
            this.txtLaborAmt.Name = "txtLaborAmt";
            this.txtLaborAmt.Enter += new System.EventHandler(this.OnEnterPricingWorksheetTextBox);
            this.txtLaborAmt.Leave += new System.EventHandler(this.OnLeavePricingWorksheetTextBox);
            // 
            // lblTax2
            // 
            resources.ApplyResources(this.lblTax2, "lblTax2");
            this.lblTax2.Name = "lblTax2";
            // 
            // lblLaborTaxable
            // 
            resources.ApplyResources(this.lblLaborTaxable, "lblLaborTaxable");
            this.lblLaborTaxable.Name = "lblLaborTaxable";
            // 
            // txtTax1
            // 
            resources.ApplyResources(this.txtTax1, "txtTax1");
            this.txtTax1.Name = "txtTax1";
            this.txtTax1.Enter += new System.EventHandler(this.OnEnterPricingWorksheetTextBox);
            this.txtTax1.Leave += new System.EventHandler(this.OnLeavePricingWorksheetTextBox);
            // 
            // comboLaborTaxable
            // 
            this.comboLaborTaxable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboLaborTaxable.Items.AddRange(new object[] {
            resources.GetString("comboLaborTaxable.Items"),
            DorroTo.LineItemControl.LineItemControlResources.Strings.No,
            DorroTo.LineItemControl.LineItemControlResources.Strings.Yes});
            resources.ApplyResources(this.comboLaborTaxable, "comboLaborTaxable");
            this.comboLaborTaxable.Name = "comboLaborTaxable";
            // 
            // lblTax1
            // 
            resources.ApplyResources(this.lblTax1, "lblTax1");
            this.lblTax1.Name = "lblTax1";
            // 
            // lblFreight
            // 
            resources.ApplyResources(this.lblFreight, "lblFreight");
            this.lblFreight.Name = "lblFreight";
            // 
            // txtFreightPct
            // 
            resources.ApplyResources(this.txtFreightPct, "txtFreightPct");
            this.txtFreightPct.Name = "txtFreightPct";
            this.txtFreightPct.Enter += new System.EventHandler(this.OnEnterPricingWorksheetTextBox);
            this.txtFreightPct.Leave += new System.EventHandler(this.OnLeavePricingWorksheetTextBox);
            // 
            // lblFreightAmt
            // 
            resources.ApplyResources(this.lblFreightAmt, "lblFreightAmt");
            this.lblFreightAmt.Name = "lblFreightAmt";
            // 
            // txtFreightAmt
            // 
            resources.ApplyResources(this.txtFreightAmt, "txtFreightAmt");
            this.txtFreightAmt.Name = "txtFreightAmt";
            this.txtFreightAmt.Enter += new System.EventHandler(this.OnEnterPricingWorksheetTextBox);
            this.txtFreightAmt.Leave += new System.EventHandler(this.OnLeavePricingWorksheetTextBox);
            // 
            // lblFreightTaxable
            // 
            resources.ApplyResources(this.lblFreightTaxable, "lblFreightTaxable");
            this.lblFreightTaxable.Name = "lblFreightTaxable";
            // 
            // comboFreightTaxable
            // 
            this.comboFreightTaxable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboFreightTaxable.Items.AddRange(new object[] {
            resources.GetString("comboFreightTaxable.Items"),
            DorroTo.LineItemControl.LineItemControlResources.Strings.No,
            DorroTo.LineItemControl.LineItemControlResources.Strings.Yes});
            resources.ApplyResources(this.comboFreightTaxable, "comboFreightTaxable");
            this.comboFreightTaxable.Name = "comboFreightTaxable";
            // 
            // lblLaborPct
            // 
            resources.ApplyResources(this.lblLaborPct, "lblLaborPct");
            this.lblLaborPct.Name = "lblLaborPct";
            // 
            // txtLaborPct
            // 
            resources.ApplyResources(this.txtLaborPct, "txtLaborPct");
            this.txtLaborPct.Name = "txtLaborPct";
            this.txtLaborPct.Enter += new System.EventHandler(this.OnEnterPricingWorksheetTextBox);
            this.txtLaborPct.Leave += new System.EventHandler(this.OnLeavePricingWorksheetTextBox);
            // 
            // imageListHidePricing
            // 
            this.imageListHidePricing.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageListHidePricing.ImageStream")));
            this.imageListHidePricing.TransparentColor = System.Drawing.Color.Transparent;
            this.imageListHidePricing.Images.SetKeyName(0, "XPCollapse.ico");
            this.imageListHidePricing.Images.SetKeyName(1, "XPExpand.ico");
            this.imageListHidePricing.Images.SetKeyName(2, "XPExpandLeft.ico");
            // 
            // pnlGeneralPricing
            // 
            resources.ApplyResources(this.pnlGeneralPricing, "pnlGeneralPricing");
            this.pnlGeneralPricing.Controls.Add(this.pnlButtons);
            this.pnlGeneralPricing.Controls.Add(this.pnlGeneralPricingFields);
            this.pnlGeneralPricing.Name = "pnlGeneralPricing";
            this.pnlGeneralPricing.Resize += new System.EventHandler(this.pnlGeneralPricing_Resize);
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.pnlSaveAsQuotePreference);
            this.pnlButtons.Controls.Add(this.pnlAdvancedOptionsButton);
            this.pnlButtons.Controls.Add(this.pnlApplyToAll);
            this.pnlButtons.Controls.Add(this.pnlUpdateLines);
            this.pnlButtons.Controls.Add(this.pnlHidePricingButton);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // pnlSaveAsQuotePreference
            // 
            this.pnlSaveAsQuotePreference.Controls.Add(this.chkSaveAsQuotePreference);
            resources.ApplyResources(this.pnlSaveAsQuotePreference, "pnlSaveAsQuotePreference");
            this.pnlSaveAsQuotePreference.Name = "pnlSaveAsQuotePreference";
            // 
            // chkSaveAsQuotePreference
            // 
            resources.ApplyResources(this.chkSaveAsQuotePreference, "chkSaveAsQuotePreference");
            this.chkSaveAsQuotePreference.Name = "chkSaveAsQuotePreference";
            this.chkSaveAsQuotePreference.UseVisualStyleBackColor = true;
            // 
            // pnlAdvancedOptionsButton
            // 
            this.pnlAdvancedOptionsButton.Controls.Add(this.btnShowAdvancedPricing);
            resources.ApplyResources(this.pnlAdvancedOptionsButton, "pnlAdvancedOptionsButton");
            this.pnlAdvancedOptionsButton.Name = "pnlAdvancedOptionsButton";
            // 
            // btnShowAdvancedPricing
            // 
            resources.ApplyResources(this.btnShowAdvancedPricing, "btnShowAdvancedPricing");
            this.btnShowAdvancedPricing.ImageList = this.imageListHidePricing;
            this.btnShowAdvancedPricing.Name = "btnShowAdvancedPricing";
            this.btnShowAdvancedPricing.UseVisualStyleBackColor = true;
            this.btnShowAdvancedPricing.Click += new System.EventHandler(this.btnShowAdvancedPricing_Click);
            // 
            // pnlApplyToAll
            // 
            this.pnlApplyToAll.Controls.Add(this.chkApplyAll);
            resources.ApplyResources(this.pnlApplyToAll, "pnlApplyToAll");
            this.pnlApplyToAll.Name = "pnlApplyToAll";
            // 
            // chkApplyAll
            // 
            resources.ApplyResources(this.chkApplyAll, "chkApplyAll");
            this.chkApplyAll.Name = "chkApplyAll";
            this.chkApplyAll.UseVisualStyleBackColor = true;
            this.chkApplyAll.CheckedChanged += new System.EventHandler(this.chkApplyAll_CheckedChanged);
            // 
            // pnlUpdateLines
            // 
            this.pnlUpdateLines.Controls.Add(this.btnApplyPricing);
            resources.ApplyResources(this.pnlUpdateLines, "pnlUpdateLines");
            this.pnlUpdateLines.Name = "pnlUpdateLines";
            // 
            // btnApplyPricing
            // 
            resources.ApplyResources(this.btnApplyPricing, "btnApplyPricing");
            this.btnApplyPricing.Name = "btnApplyPricing";
            this.btnApplyPricing.UseVisualStyleBackColor = true;
            this.btnApplyPricing.Click += new System.EventHandler(this.btnApplyPricing_Click);
            // 
            // pnlHidePricingButton
            // 
            this.pnlHidePricingButton.Controls.Add(this.btnHideGeneralPricing);
            resources.ApplyResources(this.pnlHidePricingButton, "pnlHidePricingButton");
            this.pnlHidePricingButton.Name = "pnlHidePricingButton";
            // 
            // btnHideGeneralPricing
            // 
            resources.ApplyResources(this.btnHideGeneralPricing, "btnHideGeneralPricing");
            this.btnHideGeneralPricing.ImageList = this.imageListHidePricing;
            this.btnHideGeneralPricing.Name = "btnHideGeneralPricing";
            this.btnHideGeneralPricing.UseVisualStyleBackColor = true;
            this.btnHideGeneralPricing.Click += new System.EventHandler(this.btnToggleGeneralPricingVisibility_Click);
            // 
            // pnlGeneralPricingFields
            // 
            resources.ApplyResources(this.pnlGeneralPricingFields, "pnlGeneralPricingFields");
            this.pnlGeneralPricingFields.Controls.Add(this.pnlPricingAmount);
            this.pnlGeneralPricingFields.Controls.Add(this.pnlGMPct);
            this.pnlGeneralPricingFields.Controls.Add(this.pnlPricingPercent);
            this.pnlGeneralPricingFields.Name = "pnlGeneralPricingFields";
            // 
            // pnlPricingAmount
            // 
            this.pnlPricingAmount.Controls.Add(this.txtMarkupAmt);
            this.pnlPricingAmount.Controls.Add(this.lblMarkupAmt);
            resources.ApplyResources(this.pnlPricingAmount, "pnlPricingAmount");
            this.pnlPricingAmount.Name = "pnlPricingAmount";
            // 
            // txtMarkupAmt
            // 
            resources.ApplyResources(this.txtMarkupAmt, "txtMarkupAmt");
            this.txtMarkupAmt.Name = "txtMarkupAmt";
            this.txtMarkupAmt.Enter += new System.EventHandler(this.OnEnterPricingWorksheetTextBox);
            this.txtMarkupAmt.Leave += new System.EventHandler(this.OnLeavePricingWorksheetTextBox);
            // 
            // lblMarkupAmt
            // 
            resources.ApplyResources(this.lblMarkupAmt, "lblMarkupAmt");
            this.lblMarkupAmt.Name = "lblMarkupAmt";
            // 
            // pnlGMPct
            // 
            this.pnlGMPct.Controls.Add(this.txtGMPctOrMultiplier);
            this.pnlGMPct.Controls.Add(this.lblGMPct);
            resources.ApplyResources(this.pnlGMPct, "pnlGMPct");
            this.pnlGMPct.Name = "pnlGMPct";
            // 
            // txtGMPctOrMultiplier
            // 
            resources.ApplyResources(this.txtGMPctOrMultiplier, "txtGMPctOrMultiplier");
            this.txtGMPctOrMultiplier.Name = "txtGMPctOrMultiplier";
            this.txtGMPctOrMultiplier.Enter += new System.EventHandler(this.OnEnterPricingWorksheetTextBox);
            this.txtGMPctOrMultiplier.Leave += new System.EventHandler(this.txtGMPct_Leave);
            // 
            // lblGMPct
            // 
            resources.ApplyResources(this.lblGMPct, "lblGMPct");
            this.lblGMPct.Name = "lblGMPct";
            // 
            // pnlPricingPercent
            // 
            this.pnlPricingPercent.Controls.Add(this.lblMarkupPct);
            this.pnlPricingPercent.Controls.Add(this.txtMarkupPct);
            resources.ApplyResources(this.pnlPricingPercent, "pnlPricingPercent");
            this.pnlPricingPercent.Name = "pnlPricingPercent";
            // 
            // lblMarkupPct
            // 
            resources.ApplyResources(this.lblMarkupPct, "lblMarkupPct");
            this.lblMarkupPct.Name = "lblMarkupPct";
            // 
            // txtMarkupPct
            // 
            resources.ApplyResources(this.txtMarkupPct, "txtMarkupPct");
            this.txtMarkupPct.Name = "txtMarkupPct";
            this.txtMarkupPct.Enter += new System.EventHandler(this.OnEnterPricingWorksheetTextBox);
            this.txtMarkupPct.Leave += new System.EventHandler(this.txtMarkupPct_Leave);
            // 
            // PricingWorksheetControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlGeneralPricingAdvanced);
            this.Controls.Add(this.pnlGeneralPricing);
            this.Name = "PricingWorksheetControl";
            this.pnlGeneralPricingAdvanced.ResumeLayout(false);
            this.pnlGeneralPricingAdvanced.PerformLayout();
            this.pnlRetentionWarning.ResumeLayout(false);
            this.pnlRetention.ResumeLayout(false);
            this.pnlRetention.PerformLayout();
            this.pnlTwoStep.ResumeLayout(false);
            this.pnlTwoStep.PerformLayout();
            this.pnlGeneralPricing.ResumeLayout(false);
            this.pnlGeneralPricing.PerformLayout();
            this.pnlButtons.ResumeLayout(false);
            this.pnlSaveAsQuotePreference.ResumeLayout(false);
            this.pnlSaveAsQuotePreference.PerformLayout();
            this.pnlAdvancedOptionsButton.ResumeLayout(false);
            this.pnlApplyToAll.ResumeLayout(false);
            this.pnlApplyToAll.PerformLayout();
            this.pnlUpdateLines.ResumeLayout(false);
            this.pnlHidePricingButton.ResumeLayout(false);
            this.pnlHidePricingButton.PerformLayout();
            this.pnlGeneralPricingFields.ResumeLayout(false);
            this.pnlPricingAmount.ResumeLayout(false);
            this.pnlPricingAmount.PerformLayout();
            this.pnlGMPct.ResumeLayout(false);
            this.pnlGMPct.PerformLayout();
            this.pnlPricingPercent.ResumeLayout(false);
            this.pnlPricingPercent.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel pnlGeneralPricingAdvanced;
        private System.Windows.Forms.CheckBox chkIncludeSetupCharges;
        private System.Windows.Forms.Panel pnlRetentionWarning;
        private System.Windows.Forms.Label lblRetentionWarning;
        private System.Windows.Forms.Panel pnlRetention;
        private System.Windows.Forms.Label lblRetentionPct;
        private System.Windows.Forms.TextBox txtRetentionPct;
        private System.Windows.Forms.Panel pnlTwoStep;
        private System.Windows.Forms.Label lblTwoStepPct;
        private System.Windows.Forms.TextBox txtTwoStepPercent;
        private System.Windows.Forms.Label lblTwoStepAmt;
        private System.Windows.Forms.TextBox txtTwoStepAmt;
        private System.Windows.Forms.ComboBox comboBoxTaxExempt;
        private System.Windows.Forms.Label labelTaxExempt;
        private System.Windows.Forms.Label lblLaborAmt;
        private System.Windows.Forms.TextBox txtTax2;
        private System.Windows.Forms.TextBox txtLaborAmt;
        private System.Windows.Forms.Label lblTax2;
        private System.Windows.Forms.Label lblLaborTaxable;
        private System.Windows.Forms.TextBox txtTax1;
        private System.Windows.Forms.ComboBox comboLaborTaxable;
        private System.Windows.Forms.Label lblTax1;
        private System.Windows.Forms.Label lblFreight;
        private System.Windows.Forms.TextBox txtFreightPct;
        private System.Windows.Forms.Label lblFreightAmt;
        private System.Windows.Forms.TextBox txtFreightAmt;
        private System.Windows.Forms.Label lblFreightTaxable;
        private System.Windows.Forms.ComboBox comboFreightTaxable;
        private System.Windows.Forms.Label lblLaborPct;
        private System.Windows.Forms.TextBox txtLaborPct;
        private System.Windows.Forms.Panel pnlGeneralPricing;
        private System.Windows.Forms.ImageList imageListHidePricing;
        private System.Windows.Forms.Panel pnlGeneralPricingFields;
        private System.Windows.Forms.Panel pnlPricingAmount;
        private System.Windows.Forms.TextBox txtMarkupAmt;
        private System.Windows.Forms.Label lblMarkupAmt;
        private System.Windows.Forms.Panel pnlGMPct;
        private System.Windows.Forms.TextBox txtGMPctOrMultiplier;
        private System.Windows.Forms.Label lblGMPct;
        private System.Windows.Forms.Panel pnlPricingPercent;
        private System.Windows.Forms.Label lblMarkupPct;
        private System.Windows.Forms.TextBox txtMarkupPct;
        private System.Windows.Forms.Panel pnlButtons;
        private System.Windows.Forms.Panel pnlAdvancedOptionsButton;
        private System.Windows.Forms.Button btnShowAdvancedPricing;
        private System.Windows.Forms.Panel pnlApplyToAll;
        private System.Windows.Forms.CheckBox chkApplyAll;
        private System.Windows.Forms.Panel pnlUpdateLines;
        private System.Windows.Forms.Button btnApplyPricing;
        private System.Windows.Forms.Panel pnlHidePricingButton;
        private System.Windows.Forms.Button btnHideGeneralPricing;
        /// <summary>
        /// Occurs when the user clicks the Apply Pricing to Quote button.
        /// </summary>
        public event System.EventHandler ApplyPricing;
        private System.Windows.Forms.Panel pnlSaveAsQuotePreference;
        private System.Windows.Forms.CheckBox chkSaveAsQuotePreference;
    }
}
