namespace ZALDETIA.GlobalChanges
{
    partial class PricingGlobalChanges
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
            this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PricingGlobalChanges));
			this.scLines = new System.Windows.Forms.SplitContainer();
			this.cbFilterList = new System.Windows.Forms.ComboBox();
			this.lstLines = new System.Windows.Forms.ListBox();
			this.gbxLinesSection = new System.Windows.Forms.GroupBox();
			this.chkAll = new System.Windows.Forms.CheckBox();
			this.pnlBottom = new System.Windows.Forms.Panel();
			this.lblRetentionOnlyWarning = new System.Windows.Forms.Label();
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnApply = new System.Windows.Forms.Button();
			this.gbxCustomerPricing = new System.Windows.Forms.GroupBox();
			this.pnlCustPricing = new System.Windows.Forms.Panel();
			this.pnlCustInstall = new System.Windows.Forms.Panel();
			this.chkApplyToCustInstallCharges = new System.Windows.Forms.CheckBox();
			this.pnlRetentionPct = new System.Windows.Forms.Panel();
			this.txtRetentionPct = new System.Windows.Forms.TextBox();
			this.lblRetentionPct = new System.Windows.Forms.Label();
			this.pnlCustPricingType = new System.Windows.Forms.Panel();
			this.comboPricingType = new System.Windows.Forms.ComboBox();
			this.lblPricingType = new System.Windows.Forms.Label();
			this.pnlTwoStep = new System.Windows.Forms.Panel();
			this.txtTwoStepPct = new System.Windows.Forms.TextBox();
			this.lblTwoStepAmt = new System.Windows.Forms.Label();
			this.txtTwoStepAmt = new System.Windows.Forms.TextBox();
			this.lblTwoStepPct = new System.Windows.Forms.Label();
			this.pnlGeneral = new System.Windows.Forms.Panel();
			this.txtTax1 = new System.Windows.Forms.TextBox();
			this.lblTax1 = new System.Windows.Forms.Label();
			this.txtTax2 = new System.Windows.Forms.TextBox();
			this.lblTax2 = new System.Windows.Forms.Label();
			this.lblFreightPct = new System.Windows.Forms.Label();
			this.lblFreightAmt = new System.Windows.Forms.Label();
			this.lblLaborAmt = new System.Windows.Forms.Label();
			this.lblLaborPct = new System.Windows.Forms.Label();
			this.lblLaborTaxable = new System.Windows.Forms.Label();
			this.lblFreightTaxable = new System.Windows.Forms.Label();
			this.txtFreightAmt = new System.Windows.Forms.TextBox();
			this.comboBoxTaxExempt = new System.Windows.Forms.ComboBox();
			this.txtFreightPct = new System.Windows.Forms.TextBox();
			this.txtLaborPct = new System.Windows.Forms.TextBox();
			this.labelTaxexempt = new System.Windows.Forms.Label();
			this.txtLaborAmt = new System.Windows.Forms.TextBox();
			this.comboFreightTaxable = new System.Windows.Forms.ComboBox();
			this.comboLaborTaxable = new System.Windows.Forms.ComboBox();
			this.pnlGMPct = new System.Windows.Forms.Panel();
			this.txtGMPct = new System.Windows.Forms.TextBox();
			this.lblGMPct = new System.Windows.Forms.Label();
			this.pnlMarkupAmt = new System.Windows.Forms.Panel();
			this.txtMarkupAmt = new System.Windows.Forms.TextBox();
			this.lblMarkupAmt = new System.Windows.Forms.Label();
			this.pnlMarkupPct = new System.Windows.Forms.Panel();
			this.txtMarkupPct = new System.Windows.Forms.TextBox();
			this.lblMarkupPct = new System.Windows.Forms.Label();
			this.pnlMultiplier = new System.Windows.Forms.Panel();
			this.txtMultiplier = new System.Windows.Forms.TextBox();
			this.lblMultiplier = new System.Windows.Forms.Label();
			this.pnlPricingOption = new System.Windows.Forms.Panel();
			this.cboPricingOption = new System.Windows.Forms.ComboBox();
			this.lblPricingOption = new System.Windows.Forms.Label();
			this.pnlMain = new System.Windows.Forms.Panel();
			this.pnlPricingSection = new System.Windows.Forms.Panel();
			this.tabCtlPricing = new System.Windows.Forms.TabControl();
			this.tabPageCustPricing = new System.Windows.Forms.TabPage();
			this.tabPageDealerPricing = new System.Windows.Forms.TabPage();
			this.gbxDealerPricing = new System.Windows.Forms.GroupBox();
			this.pnlDealer = new System.Windows.Forms.Panel();
			this.comboBoxTaxExemptDealer = new System.Windows.Forms.ComboBox();
			this.labelTaxExemptDealer = new System.Windows.Forms.Label();
			this.comboBoxLockPricing = new System.Windows.Forms.ComboBox();
			this.labelLockPricing = new System.Windows.Forms.Label();
			this.cboDlrMiscTaxable = new System.Windows.Forms.ComboBox();
			this.lblDlrMiscTaxable = new System.Windows.Forms.Label();
			this.cboDlrHandlingTaxable = new System.Windows.Forms.ComboBox();
			this.lblDlrHandlingTaxable = new System.Windows.Forms.Label();
			this.cboDlrShippingTaxable = new System.Windows.Forms.ComboBox();
			this.lblDlrShippingTaxable = new System.Windows.Forms.Label();
			this.txtDlrMiscCharge = new System.Windows.Forms.TextBox();
			this.lblDlrMiscCharge = new System.Windows.Forms.Label();
			this.txtDlrHandlingCharge = new System.Windows.Forms.TextBox();
			this.lblDlrHandlingCharge = new System.Windows.Forms.Label();
			this.txtDlrShippingCharge = new System.Windows.Forms.TextBox();
			this.lblDlrShippingCharge = new System.Windows.Forms.Label();
			this.txtDealerTax2 = new System.Windows.Forms.TextBox();
			this.lblDealerTax2 = new System.Windows.Forms.Label();
			this.txtDealerTax1 = new System.Windows.Forms.TextBox();
			this.lblDealerTax1 = new System.Windows.Forms.Label();
			this.pnlDealerGlobal = new System.Windows.Forms.Panel();
			this.txtDealerMarkupPct = new System.Windows.Forms.TextBox();
			this.lblDealerPricingType = new System.Windows.Forms.Label();
			this.lblDealerPriceOverrideAmount = new System.Windows.Forms.Label();
			this.lblDealerListPricePercent = new System.Windows.Forms.Label();
			this.lblDealerPriceOverride = new System.Windows.Forms.Label();
			this.lblDealerPriceAmount = new System.Windows.Forms.Label();
			this.lblDealerMarkupPct = new System.Windows.Forms.Label();
			this.lblDealerPriceMarkup = new System.Windows.Forms.Label();
			this.comboDealerPricingType = new System.Windows.Forms.ComboBox();
			this.txtDealerMarkupAmt = new System.Windows.Forms.TextBox();
			this.txtDealerDiscount = new System.Windows.Forms.TextBox();
			this.txtDealerPrice = new System.Windows.Forms.TextBox();
			this.pnlCheckBoxs = new System.Windows.Forms.Panel();
			this.chkApplyDiscounts = new System.Windows.Forms.CheckBox();
			this.chkApplyToDlrInstallCharges = new System.Windows.Forms.CheckBox();
			this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
			this.toolTip2 = new System.Windows.Forms.ToolTip(this.components);
			((System.ComponentModel.ISupportInitialize)(this.scLines)).BeginInit();
			this.scLines.Panel1.SuspendLayout();
			this.scLines.Panel2.SuspendLayout();
			this.scLines.SuspendLayout();
			this.gbxLinesSection.SuspendLayout();
			this.pnlBottom.SuspendLayout();
			this.gbxCustomerPricing.SuspendLayout();
			this.pnlCustPricing.SuspendLayout();
			this.pnlCustInstall.SuspendLayout();
			this.pnlRetentionPct.SuspendLayout();
			this.pnlCustPricingType.SuspendLayout();
			this.pnlTwoStep.SuspendLayout();
			this.pnlGeneral.SuspendLayout();
			this.pnlGMPct.SuspendLayout();
			this.pnlMarkupAmt.SuspendLayout();
			this.pnlMarkupPct.SuspendLayout();
			this.pnlMultiplier.SuspendLayout();
			this.pnlPricingOption.SuspendLayout();
			this.pnlMain.SuspendLayout();
			this.pnlPricingSection.SuspendLayout();
			this.tabCtlPricing.SuspendLayout();
			this.tabPageCustPricing.SuspendLayout();
			this.tabPageDealerPricing.SuspendLayout();
			this.gbxDealerPricing.SuspendLayout();
			this.pnlDealer.SuspendLayout();
			this.pnlDealerGlobal.SuspendLayout();
			this.pnlCheckBoxs.SuspendLayout();
			this.SuspendLayout();
			// 
			// scLines
			// 
			resources.ApplyResources(this.scLines, "scLines");
			this.scLines.Name = "scLines";
			// 
			// scLines.Panel1
			// 
			this.scLines.Panel1.Controls.Add(this.cbFilterList);
			// 
			// scLines.Panel2
			// 
			this.scLines.Panel2.Controls.Add(this.lstLines);
			resources.ApplyResources(this.scLines.Panel2, "scLines.Panel2");
			// 
			// cbFilterList
			// 
			this.cbFilterList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbFilterList.FormattingEnabled = true;
			resources.ApplyResources(this.cbFilterList, "cbFilterList");
			this.cbFilterList.Name = "cbFilterList";
			this.cbFilterList.SelectedIndexChanged += new System.EventHandler(this.cbFilterList_SelectedIndexChanged);
			// 
			// lstLines
			// 
			resources.ApplyResources(this.lstLines, "lstLines");
			this.lstLines.Name = "lstLines";
			this.lstLines.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended;
			// 
			// gbxLinesSection
			// 
			this.gbxLinesSection.Controls.Add(this.scLines);
			this.gbxLinesSection.Controls.Add(this.chkAll);
			resources.ApplyResources(this.gbxLinesSection, "gbxLinesSection");
			this.gbxLinesSection.Name = "gbxLinesSection";
			this.gbxLinesSection.TabStop = false;
			// 
			// chkAll
			// 
			resources.ApplyResources(this.chkAll, "chkAll");
			this.chkAll.Name = "chkAll";
			this.chkAll.CheckedChanged += new System.EventHandler(this.chkAll_CheckedChanged);
			// 
			// pnlBottom
			// 
			this.pnlBottom.Controls.Add(this.lblRetentionOnlyWarning);
			this.pnlBottom.Controls.Add(this.btnCancel);
			this.pnlBottom.Controls.Add(this.btnApply);
			resources.ApplyResources(this.pnlBottom, "pnlBottom");
			this.pnlBottom.Name = "pnlBottom";
			// 
			// lblRetentionOnlyWarning
			// 
			resources.ApplyResources(this.lblRetentionOnlyWarning, "lblRetentionOnlyWarning");
			this.lblRetentionOnlyWarning.Name = "lblRetentionOnlyWarning";
			// 
			// btnCancel
			// 
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Name = "btnCancel";
			// 
			// btnApply
			// 
			resources.ApplyResources(this.btnApply, "btnApply");
			this.btnApply.Name = "btnApply";
			this.btnApply.Click += new System.EventHandler(this.btnApply_Click);
			// 
			// gbxCustomerPricing
			// 
			this.gbxCustomerPricing.Controls.Add(this.pnlCustPricing);
			resources.ApplyResources(this.gbxCustomerPricing, "gbxCustomerPricing");
			this.gbxCustomerPricing.Name = "gbxCustomerPricing";
			this.gbxCustomerPricing.TabStop = false;
			// 
			// pnlCustPricing
			// 
			this.pnlCustPricing.Controls.Add(this.pnlCustInstall);
			this.pnlCustPricing.Controls.Add(this.pnlRetentionPct);
			this.pnlCustPricing.Controls.Add(this.pnlCustPricingType);
			this.pnlCustPricing.Controls.Add(this.pnlTwoStep);
			this.pnlCustPricing.Controls.Add(this.pnlGeneral);
			this.pnlCustPricing.Controls.Add(this.pnlGMPct);
			this.pnlCustPricing.Controls.Add(this.pnlMarkupAmt);
			this.pnlCustPricing.Controls.Add(this.pnlMarkupPct);
			this.pnlCustPricing.Controls.Add(this.pnlMultiplier);
			this.pnlCustPricing.Controls.Add(this.pnlPricingOption);
			resources.ApplyResources(this.pnlCustPricing, "pnlCustPricing");
			this.pnlCustPricing.Name = "pnlCustPricing";
			// 
			// pnlCustInstall
			// 
			this.pnlCustInstall.Controls.Add(this.chkApplyToCustInstallCharges);
			resources.ApplyResources(this.pnlCustInstall, "pnlCustInstall");
			this.pnlCustInstall.Name = "pnlCustInstall";
			// 
			// chkApplyToCustInstallCharges
			// 
			resources.ApplyResources(this.chkApplyToCustInstallCharges, "chkApplyToCustInstallCharges");
			this.chkApplyToCustInstallCharges.Name = "chkApplyToCustInstallCharges";
			this.chkApplyToCustInstallCharges.CheckedChanged += new System.EventHandler(this.chkApplyToCustInstallCharges_CheckedChanged);
			// 
			// pnlRetentionPct
			// 
			this.pnlRetentionPct.Controls.Add(this.txtRetentionPct);
			this.pnlRetentionPct.Controls.Add(this.lblRetentionPct);
			resources.ApplyResources(this.pnlRetentionPct, "pnlRetentionPct");
			this.pnlRetentionPct.Name = "pnlRetentionPct";
			// 
			// txtRetentionPct
			// 
			resources.ApplyResources(this.txtRetentionPct, "txtRetentionPct");
			this.txtRetentionPct.Name = "txtRetentionPct";
			// 
			// lblRetentionPct
			// 
			resources.ApplyResources(this.lblRetentionPct, "lblRetentionPct");
			this.lblRetentionPct.Name = "lblRetentionPct";
			// 
			// pnlCustPricingType
			// 
			this.pnlCustPricingType.Controls.Add(this.comboPricingType);
			this.pnlCustPricingType.Controls.Add(this.lblPricingType);
			resources.ApplyResources(this.pnlCustPricingType, "pnlCustPricingType");
			this.pnlCustPricingType.Name = "pnlCustPricingType";
			// 
			// comboPricingType
			// 
			resources.ApplyResources(this.comboPricingType, "comboPricingType");
			this.comboPricingType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboPricingType.Name = "comboPricingType";
			this.comboPricingType.SelectedIndexChanged += new System.EventHandler(this.comboPricingType_SelectedIndexChanged);
			// 
			// lblPricingType
			// 
			resources.ApplyResources(this.lblPricingType, "lblPricingType");
			this.lblPricingType.Name = "lblPricingType";
			// 
			// pnlTwoStep
			// 
			this.pnlTwoStep.Controls.Add(this.txtTwoStepPct);
			this.pnlTwoStep.Controls.Add(this.lblTwoStepAmt);
			this.pnlTwoStep.Controls.Add(this.txtTwoStepAmt);
			this.pnlTwoStep.Controls.Add(this.lblTwoStepPct);
			resources.ApplyResources(this.pnlTwoStep, "pnlTwoStep");
			this.pnlTwoStep.Name = "pnlTwoStep";
			// 
			// txtTwoStepPct
			// 
			resources.ApplyResources(this.txtTwoStepPct, "txtTwoStepPct");
			this.txtTwoStepPct.Name = "txtTwoStepPct";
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
			// 
			// lblTwoStepPct
			// 
			resources.ApplyResources(this.lblTwoStepPct, "lblTwoStepPct");
			this.lblTwoStepPct.Name = "lblTwoStepPct";
			// 
			// pnlGeneral
			// 
			this.pnlGeneral.Controls.Add(this.txtTax1);
			this.pnlGeneral.Controls.Add(this.lblTax1);
			this.pnlGeneral.Controls.Add(this.txtTax2);
			this.pnlGeneral.Controls.Add(this.lblTax2);
			this.pnlGeneral.Controls.Add(this.lblFreightPct);
			this.pnlGeneral.Controls.Add(this.lblFreightAmt);
			this.pnlGeneral.Controls.Add(this.lblLaborAmt);
			this.pnlGeneral.Controls.Add(this.lblLaborPct);
			this.pnlGeneral.Controls.Add(this.lblLaborTaxable);
			this.pnlGeneral.Controls.Add(this.lblFreightTaxable);
			this.pnlGeneral.Controls.Add(this.txtFreightAmt);
			this.pnlGeneral.Controls.Add(this.comboBoxTaxExempt);
			this.pnlGeneral.Controls.Add(this.txtFreightPct);
			this.pnlGeneral.Controls.Add(this.txtLaborPct);
			this.pnlGeneral.Controls.Add(this.labelTaxexempt);
			this.pnlGeneral.Controls.Add(this.txtLaborAmt);
			this.pnlGeneral.Controls.Add(this.comboFreightTaxable);
			this.pnlGeneral.Controls.Add(this.comboLaborTaxable);
			resources.ApplyResources(this.pnlGeneral, "pnlGeneral");
			this.pnlGeneral.Name = "pnlGeneral";
			// 
			// txtTax1
			// 
			resources.ApplyResources(this.txtTax1, "txtTax1");
			this.txtTax1.Name = "txtTax1";
			// 
			// lblTax1
			// 
			resources.ApplyResources(this.lblTax1, "lblTax1");
			this.lblTax1.Name = "lblTax1";
			// 
			// txtTax2
			// 
			resources.ApplyResources(this.txtTax2, "txtTax2");
			this.txtTax2.Name = "txtTax2";
			// 
			// lblTax2
			// 
			resources.ApplyResources(this.lblTax2, "lblTax2");
			this.lblTax2.Name = "lblTax2";
			// 
			// lblFreightPct
			// 
			resources.ApplyResources(this.lblFreightPct, "lblFreightPct");
			this.lblFreightPct.Name = "lblFreightPct";
			// 
			// lblFreightAmt
			// 
			resources.ApplyResources(this.lblFreightAmt, "lblFreightAmt");
			this.lblFreightAmt.Name = "lblFreightAmt";
			// 
			// lblLaborAmt
			// 
			resources.ApplyResources(this.lblLaborAmt, "lblLaborAmt");
			this.lblLaborAmt.Name = "lblLaborAmt";
			// 
			// lblLaborPct
			// 
			resources.ApplyResources(this.lblLaborPct, "lblLaborPct");
			this.lblLaborPct.Name = "lblLaborPct";
			// 
			// lblLaborTaxable
			// 
			resources.ApplyResources(this.lblLaborTaxable, "lblLaborTaxable");
			this.lblLaborTaxable.Name = "lblLaborTaxable";
			// 
			// lblFreightTaxable
			// 
			resources.ApplyResources(this.lblFreightTaxable, "lblFreightTaxable");
			this.lblFreightTaxable.Name = "lblFreightTaxable";
			// 
			// txtFreightAmt
			// 
			resources.ApplyResources(this.txtFreightAmt, "txtFreightAmt");
			this.txtFreightAmt.Name = "txtFreightAmt";
			// 
			// comboBoxTaxExempt
			// 
			resources.ApplyResources(this.comboBoxTaxExempt, "comboBoxTaxExempt");
			this.comboBoxTaxExempt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxTaxExempt.Name = "comboBoxTaxExempt";
			// 
			// txtFreightPct
			// 
			resources.ApplyResources(this.txtFreightPct, "txtFreightPct");
			this.txtFreightPct.Name = "txtFreightPct";
			// 
			// txtLaborPct
			// 
			resources.ApplyResources(this.txtLaborPct, "txtLaborPct");
			this.txtLaborPct.Name = "txtLaborPct";
			// 
			// labelTaxexempt
			// 
			resources.ApplyResources(this.labelTaxexempt, "labelTaxexempt");
			this.labelTaxexempt.Name = "labelTaxexempt";
			// 
			// txtLaborAmt
			// 
			resources.ApplyResources(this.txtLaborAmt, "txtLaborAmt");
			this.txtLaborAmt.Name = "txtLaborAmt";
			// 
			// comboFreightTaxable
			// 
			resources.ApplyResources(this.comboFreightTaxable, "comboFreightTaxable");
			this.comboFreightTaxable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboFreightTaxable.Name = "comboFreightTaxable";
			// 
			// comboLaborTaxable
			// 
			resources.ApplyResources(this.comboLaborTaxable, "comboLaborTaxable");
			this.comboLaborTaxable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboLaborTaxable.Name = "comboLaborTaxable";
			// 
			// pnlGMPct
			// 
			this.pnlGMPct.Controls.Add(this.txtGMPct);
			this.pnlGMPct.Controls.Add(this.lblGMPct);
			resources.ApplyResources(this.pnlGMPct, "pnlGMPct");
			this.pnlGMPct.Name = "pnlGMPct";
			// 
			// txtGMPct
			// 
			resources.ApplyResources(this.txtGMPct, "txtGMPct");
			this.txtGMPct.Name = "txtGMPct";
			this.txtGMPct.TextChanged += new System.EventHandler(this.txtGMPct_TextChanged);
			// 
			// lblGMPct
			// 
			resources.ApplyResources(this.lblGMPct, "lblGMPct");
			this.lblGMPct.Name = "lblGMPct";
			// 
			// pnlMarkupAmt
			// 
			this.pnlMarkupAmt.Controls.Add(this.txtMarkupAmt);
			this.pnlMarkupAmt.Controls.Add(this.lblMarkupAmt);
			resources.ApplyResources(this.pnlMarkupAmt, "pnlMarkupAmt");
			this.pnlMarkupAmt.Name = "pnlMarkupAmt";
			// 
			// txtMarkupAmt
			// 
			resources.ApplyResources(this.txtMarkupAmt, "txtMarkupAmt");
			this.txtMarkupAmt.Name = "txtMarkupAmt";
			// 
			// lblMarkupAmt
			// 
			resources.ApplyResources(this.lblMarkupAmt, "lblMarkupAmt");
			this.lblMarkupAmt.Name = "lblMarkupAmt";
			// 
			// pnlMarkupPct
			// 
			this.pnlMarkupPct.Controls.Add(this.txtMarkupPct);
			this.pnlMarkupPct.Controls.Add(this.lblMarkupPct);
			resources.ApplyResources(this.pnlMarkupPct, "pnlMarkupPct");
			this.pnlMarkupPct.Name = "pnlMarkupPct";
			// 
			// txtMarkupPct
			// 
			resources.ApplyResources(this.txtMarkupPct, "txtMarkupPct");
			this.txtMarkupPct.Name = "txtMarkupPct";
			this.txtMarkupPct.TextChanged += new System.EventHandler(this.txtMarkupPct_TextChanged);
			// 
			// lblMarkupPct
			// 
			resources.ApplyResources(this.lblMarkupPct, "lblMarkupPct");
			this.lblMarkupPct.Name = "lblMarkupPct";
			// 
			// pnlMultiplier
			// 
			this.pnlMultiplier.Controls.Add(this.txtMultiplier);
			this.pnlMultiplier.Controls.Add(this.lblMultiplier);
			resources.ApplyResources(this.pnlMultiplier, "pnlMultiplier");
			this.pnlMultiplier.Name = "pnlMultiplier";
			// 
			// txtMultiplier
			// 
			resources.ApplyResources(this.txtMultiplier, "txtMultiplier");
			this.txtMultiplier.Name = "txtMultiplier";
			this.txtMultiplier.Leave += new System.EventHandler(this.txtMultiplier_Leave);
			// 
			// lblMultiplier
			// 
			resources.ApplyResources(this.lblMultiplier, "lblMultiplier");
			this.lblMultiplier.Name = "lblMultiplier";
			// 
			// pnlPricingOption
			// 
			this.pnlPricingOption.Controls.Add(this.cboPricingOption);
			this.pnlPricingOption.Controls.Add(this.lblPricingOption);
			resources.ApplyResources(this.pnlPricingOption, "pnlPricingOption");
			this.pnlPricingOption.Name = "pnlPricingOption";
			// 
			// cboPricingOption
			// 
			resources.ApplyResources(this.cboPricingOption, "cboPricingOption");
			this.cboPricingOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboPricingOption.Name = "cboPricingOption";
			this.toolTip2.SetToolTip(this.cboPricingOption, resources.GetString("cboPricingOption.ToolTip"));
			// 
			// lblPricingOption
			// 
			resources.ApplyResources(this.lblPricingOption, "lblPricingOption");
			this.lblPricingOption.Name = "lblPricingOption";
			// 
			// pnlMain
			// 
			this.pnlMain.Controls.Add(this.pnlPricingSection);
			this.pnlMain.Controls.Add(this.gbxLinesSection);
			resources.ApplyResources(this.pnlMain, "pnlMain");
			this.pnlMain.Name = "pnlMain";
			// 
			// pnlPricingSection
			// 
			this.pnlPricingSection.Controls.Add(this.tabCtlPricing);
			resources.ApplyResources(this.pnlPricingSection, "pnlPricingSection");
			this.pnlPricingSection.Name = "pnlPricingSection";
			// 
			// tabCtlPricing
			// 
			this.tabCtlPricing.Controls.Add(this.tabPageCustPricing);
			this.tabCtlPricing.Controls.Add(this.tabPageDealerPricing);
			resources.ApplyResources(this.tabCtlPricing, "tabCtlPricing");
			this.tabCtlPricing.Name = "tabCtlPricing";
			this.tabCtlPricing.SelectedIndex = 0;
			// 
			// tabPageCustPricing
			// 
			this.tabPageCustPricing.Controls.Add(this.gbxCustomerPricing);
			resources.ApplyResources(this.tabPageCustPricing, "tabPageCustPricing");
			this.tabPageCustPricing.Name = "tabPageCustPricing";
			this.tabPageCustPricing.UseVisualStyleBackColor = true;
			// 
			// tabPageDealerPricing
			// 
			this.tabPageDealerPricing.Controls.Add(this.gbxDealerPricing);
			resources.ApplyResources(this.tabPageDealerPricing, "tabPageDealerPricing");
			this.tabPageDealerPricing.Name = "tabPageDealerPricing";
			this.tabPageDealerPricing.UseVisualStyleBackColor = true;
			// 
			// gbxDealerPricing
			// 
			this.gbxDealerPricing.Controls.Add(this.pnlDealer);
			this.gbxDealerPricing.Controls.Add(this.pnlDealerGlobal);
			this.gbxDealerPricing.Controls.Add(this.pnlCheckBoxs);
			resources.ApplyResources(this.gbxDealerPricing, "gbxDealerPricing");
			this.gbxDealerPricing.Name = "gbxDealerPricing";
			this.gbxDealerPricing.TabStop = false;
			// 
			// pnlDealer
			// 
			this.pnlDealer.BackColor = System.Drawing.Color.Transparent;
			this.pnlDealer.Controls.Add(this.comboBoxTaxExemptDealer);
			this.pnlDealer.Controls.Add(this.labelTaxExemptDealer);
			this.pnlDealer.Controls.Add(this.comboBoxLockPricing);
			this.pnlDealer.Controls.Add(this.labelLockPricing);
			this.pnlDealer.Controls.Add(this.cboDlrMiscTaxable);
			this.pnlDealer.Controls.Add(this.lblDlrMiscTaxable);
			this.pnlDealer.Controls.Add(this.cboDlrHandlingTaxable);
			this.pnlDealer.Controls.Add(this.lblDlrHandlingTaxable);
			this.pnlDealer.Controls.Add(this.cboDlrShippingTaxable);
			this.pnlDealer.Controls.Add(this.lblDlrShippingTaxable);
			this.pnlDealer.Controls.Add(this.txtDlrMiscCharge);
			this.pnlDealer.Controls.Add(this.lblDlrMiscCharge);
			this.pnlDealer.Controls.Add(this.txtDlrHandlingCharge);
			this.pnlDealer.Controls.Add(this.lblDlrHandlingCharge);
			this.pnlDealer.Controls.Add(this.txtDlrShippingCharge);
			this.pnlDealer.Controls.Add(this.lblDlrShippingCharge);
			this.pnlDealer.Controls.Add(this.txtDealerTax2);
			this.pnlDealer.Controls.Add(this.lblDealerTax2);
			this.pnlDealer.Controls.Add(this.txtDealerTax1);
			this.pnlDealer.Controls.Add(this.lblDealerTax1);
			resources.ApplyResources(this.pnlDealer, "pnlDealer");
			this.pnlDealer.Name = "pnlDealer";
			// 
			// comboBoxTaxExemptDealer
			// 
			resources.ApplyResources(this.comboBoxTaxExemptDealer, "comboBoxTaxExemptDealer");
			this.comboBoxTaxExemptDealer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxTaxExemptDealer.Name = "comboBoxTaxExemptDealer";
			// 
			// labelTaxExemptDealer
			// 
			resources.ApplyResources(this.labelTaxExemptDealer, "labelTaxExemptDealer");
			this.labelTaxExemptDealer.Name = "labelTaxExemptDealer";
			// 
			// comboBoxLockPricing
			// 
			resources.ApplyResources(this.comboBoxLockPricing, "comboBoxLockPricing");
			this.comboBoxLockPricing.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxLockPricing.Name = "comboBoxLockPricing";
			this.comboBoxLockPricing.SelectedIndexChanged += new System.EventHandler(this.comboBoxLockPricing_SelectedIndexChanged);
			// 
			// labelLockPricing
			// 
			resources.ApplyResources(this.labelLockPricing, "labelLockPricing");
			this.labelLockPricing.Name = "labelLockPricing";
			// 
			// cboDlrMiscTaxable
			// 
			resources.ApplyResources(this.cboDlrMiscTaxable, "cboDlrMiscTaxable");
			this.cboDlrMiscTaxable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboDlrMiscTaxable.Name = "cboDlrMiscTaxable";
			// 
			// lblDlrMiscTaxable
			// 
			resources.ApplyResources(this.lblDlrMiscTaxable, "lblDlrMiscTaxable");
			this.lblDlrMiscTaxable.Name = "lblDlrMiscTaxable";
			// 
			// cboDlrHandlingTaxable
			// 
			resources.ApplyResources(this.cboDlrHandlingTaxable, "cboDlrHandlingTaxable");
			this.cboDlrHandlingTaxable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboDlrHandlingTaxable.Name = "cboDlrHandlingTaxable";
			// 
			// lblDlrHandlingTaxable
			// 
			resources.ApplyResources(this.lblDlrHandlingTaxable, "lblDlrHandlingTaxable");
			this.lblDlrHandlingTaxable.Name = "lblDlrHandlingTaxable";
			// 
			// cboDlrShippingTaxable
			// 
			resources.ApplyResources(this.cboDlrShippingTaxable, "cboDlrShippingTaxable");
			this.cboDlrShippingTaxable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboDlrShippingTaxable.Name = "cboDlrShippingTaxable";
			// 
			// lblDlrShippingTaxable
			// 
			resources.ApplyResources(this.lblDlrShippingTaxable, "lblDlrShippingTaxable");
			this.lblDlrShippingTaxable.Name = "lblDlrShippingTaxable";
			// 
			// txtDlrMiscCharge
			// 
			resources.ApplyResources(this.txtDlrMiscCharge, "txtDlrMiscCharge");
			this.txtDlrMiscCharge.Name = "txtDlrMiscCharge";
			// 
			// lblDlrMiscCharge
			// 
			resources.ApplyResources(this.lblDlrMiscCharge, "lblDlrMiscCharge");
			this.lblDlrMiscCharge.Name = "lblDlrMiscCharge";
			// 
			// txtDlrHandlingCharge
			// 
			resources.ApplyResources(this.txtDlrHandlingCharge, "txtDlrHandlingCharge");
			this.txtDlrHandlingCharge.Name = "txtDlrHandlingCharge";
			// 
			// lblDlrHandlingCharge
			// 
			resources.ApplyResources(this.lblDlrHandlingCharge, "lblDlrHandlingCharge");
			this.lblDlrHandlingCharge.Name = "lblDlrHandlingCharge";
			// 
			// txtDlrShippingCharge
			// 
			resources.ApplyResources(this.txtDlrShippingCharge, "txtDlrShippingCharge");
			this.txtDlrShippingCharge.Name = "txtDlrShippingCharge";
			// 
			// lblDlrShippingCharge
			// 
			resources.ApplyResources(this.lblDlrShippingCharge, "lblDlrShippingCharge");
			this.lblDlrShippingCharge.Name = "lblDlrShippingCharge";
			// 
			// txtDealerTax2
			// 
			resources.ApplyResources(this.txtDealerTax2, "txtDealerTax2");
			this.txtDealerTax2.Name = "txtDealerTax2";
			// 
			// lblDealerTax2
			// 
			resources.ApplyResources(this.lblDealerTax2, "lblDealerTax2");
			this.lblDealerTax2.Name = "lblDealerTax2";
			// 
			// txtDealerTax1
			// 
			resources.ApplyResources(this.txtDealerTax1, "txtDealerTax1");
			this.txtDealerTax1.Name = "txtDealerTax1";
			// 
			// lblDealerTax1
			// 
			resources.ApplyResources(this.lblDealerTax1, "lblDealerTax1");
			this.lblDealerTax1.Name = "lblDealerTax1";
			// 
			// pnlDealerGlobal
			// 
			this.pnlDealerGlobal.Controls.Add(this.txtDealerMarkupPct);
			this.pnlDealerGlobal.Controls.Add(this.lblDealerPricingType);
			this.pnlDealerGlobal.Controls.Add(this.lblDealerPriceOverrideAmount);
			this.pnlDealerGlobal.Controls.Add(this.lblDealerListPricePercent);
			this.pnlDealerGlobal.Controls.Add(this.lblDealerPriceOverride);
			this.pnlDealerGlobal.Controls.Add(this.lblDealerPriceAmount);
			this.pnlDealerGlobal.Controls.Add(this.lblDealerMarkupPct);
			this.pnlDealerGlobal.Controls.Add(this.lblDealerPriceMarkup);
			this.pnlDealerGlobal.Controls.Add(this.comboDealerPricingType);
			this.pnlDealerGlobal.Controls.Add(this.txtDealerMarkupAmt);
			this.pnlDealerGlobal.Controls.Add(this.txtDealerDiscount);
			this.pnlDealerGlobal.Controls.Add(this.txtDealerPrice);
			resources.ApplyResources(this.pnlDealerGlobal, "pnlDealerGlobal");
			this.pnlDealerGlobal.Name = "pnlDealerGlobal";
			// 
			// txtDealerMarkupPct
			// 
			resources.ApplyResources(this.txtDealerMarkupPct, "txtDealerMarkupPct");
			this.txtDealerMarkupPct.Name = "txtDealerMarkupPct";
			this.txtDealerMarkupPct.Tag = "Dealer price markup (%):";
			this.toolTip1.SetToolTip(this.txtDealerMarkupPct, resources.GetString("txtDealerMarkupPct.ToolTip"));
			this.txtDealerMarkupPct.TextChanged += new System.EventHandler(this.txtDealerData_TextChanged);
			// 
			// lblDealerPricingType
			// 
			resources.ApplyResources(this.lblDealerPricingType, "lblDealerPricingType");
			this.lblDealerPricingType.Name = "lblDealerPricingType";
			// 
			// lblDealerPriceOverrideAmount
			// 
			resources.ApplyResources(this.lblDealerPriceOverrideAmount, "lblDealerPriceOverrideAmount");
			this.lblDealerPriceOverrideAmount.Name = "lblDealerPriceOverrideAmount";
			// 
			// lblDealerListPricePercent
			// 
			resources.ApplyResources(this.lblDealerListPricePercent, "lblDealerListPricePercent");
			this.lblDealerListPricePercent.Name = "lblDealerListPricePercent";
			// 
			// lblDealerPriceOverride
			// 
			resources.ApplyResources(this.lblDealerPriceOverride, "lblDealerPriceOverride");
			this.lblDealerPriceOverride.Name = "lblDealerPriceOverride";
			// 
			// lblDealerPriceAmount
			// 
			resources.ApplyResources(this.lblDealerPriceAmount, "lblDealerPriceAmount");
			this.lblDealerPriceAmount.Name = "lblDealerPriceAmount";
			// 
			// lblDealerMarkupPct
			// 
			resources.ApplyResources(this.lblDealerMarkupPct, "lblDealerMarkupPct");
			this.lblDealerMarkupPct.Name = "lblDealerMarkupPct";
			// 
			// lblDealerPriceMarkup
			// 
			resources.ApplyResources(this.lblDealerPriceMarkup, "lblDealerPriceMarkup");
			this.lblDealerPriceMarkup.Name = "lblDealerPriceMarkup";
			// 
			// comboDealerPricingType
			// 
			this.comboDealerPricingType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			resources.ApplyResources(this.comboDealerPricingType, "comboDealerPricingType");
			this.comboDealerPricingType.Name = "comboDealerPricingType";
			this.comboDealerPricingType.SelectedIndexChanged += new System.EventHandler(this.comboDealerPricingType_SelectedIndexChanged);
			// 
			// txtDealerMarkupAmt
			// 
			resources.ApplyResources(this.txtDealerMarkupAmt, "txtDealerMarkupAmt");
			this.txtDealerMarkupAmt.Name = "txtDealerMarkupAmt";
			this.txtDealerMarkupAmt.Tag = "Dealer price markup ($):";
			this.toolTip1.SetToolTip(this.txtDealerMarkupAmt, resources.GetString("txtDealerMarkupAmt.ToolTip"));
			this.txtDealerMarkupAmt.TextChanged += new System.EventHandler(this.txtDealerData_TextChanged);
			// 
			// txtDealerDiscount
			// 
			resources.ApplyResources(this.txtDealerDiscount, "txtDealerDiscount");
			this.txtDealerDiscount.Name = "txtDealerDiscount";
			this.txtDealerDiscount.Tag = "List price discount (%):";
			this.toolTip1.SetToolTip(this.txtDealerDiscount, resources.GetString("txtDealerDiscount.ToolTip"));
			this.txtDealerDiscount.TextChanged += new System.EventHandler(this.txtDealerData_TextChanged);
			// 
			// txtDealerPrice
			// 
			resources.ApplyResources(this.txtDealerPrice, "txtDealerPrice");
			this.txtDealerPrice.Name = "txtDealerPrice";
			this.txtDealerPrice.Tag = "Dealer price override ($):";
			this.toolTip1.SetToolTip(this.txtDealerPrice, resources.GetString("txtDealerPrice.ToolTip"));
			this.txtDealerPrice.TextChanged += new System.EventHandler(this.txtDealerData_TextChanged);
			// 
			// pnlCheckBoxs
			// 
			this.pnlCheckBoxs.BackColor = System.Drawing.Color.Transparent;
			this.pnlCheckBoxs.Controls.Add(this.chkApplyDiscounts);
			this.pnlCheckBoxs.Controls.Add(this.chkApplyToDlrInstallCharges);
			resources.ApplyResources(this.pnlCheckBoxs, "pnlCheckBoxs");
			this.pnlCheckBoxs.Name = "pnlCheckBoxs";
			// 
			// chkApplyDiscounts
			// 
			resources.ApplyResources(this.chkApplyDiscounts, "chkApplyDiscounts");
			this.chkApplyDiscounts.Name = "chkApplyDiscounts";
			this.chkApplyDiscounts.UseVisualStyleBackColor = true;
			// 
			// chkApplyToDlrInstallCharges
			// 
			resources.ApplyResources(this.chkApplyToDlrInstallCharges, "chkApplyToDlrInstallCharges");
			this.chkApplyToDlrInstallCharges.Name = "chkApplyToDlrInstallCharges";
			this.chkApplyToDlrInstallCharges.CheckedChanged += new System.EventHandler(this.chkApplyToDlrInstallCharges_CheckedChanged);
			// 
			// toolTip1
			// 
			this.toolTip1.IsBalloon = true;
			// 
			// PricingGlobalChanges
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.btnCancel;
			this.ControlBox = false;
			this.Controls.Add(this.pnlMain);
			this.Controls.Add(this.pnlBottom);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.Name = "PricingGlobalChanges";
			this.ShowIcon = false;
			this.Load += new System.EventHandler(this.PricingGlobalChanges_Load);
			this.scLines.Panel1.ResumeLayout(false);
			this.scLines.Panel2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.scLines)).EndInit();
			this.scLines.ResumeLayout(false);
			this.gbxLinesSection.ResumeLayout(false);
			this.pnlBottom.ResumeLayout(false);
			this.gbxCustomerPricing.ResumeLayout(false);
			this.pnlCustPricing.ResumeLayout(false);
			this.pnlCustInstall.ResumeLayout(false);
			this.pnlRetentionPct.ResumeLayout(false);
			this.pnlRetentionPct.PerformLayout();
			this.pnlCustPricingType.ResumeLayout(false);
			this.pnlTwoStep.ResumeLayout(false);
			this.pnlTwoStep.PerformLayout();
			this.pnlGeneral.ResumeLayout(false);
			this.pnlGeneral.PerformLayout();
			this.pnlGMPct.ResumeLayout(false);
			this.pnlGMPct.PerformLayout();
			this.pnlMarkupAmt.ResumeLayout(false);
			this.pnlMarkupAmt.PerformLayout();
			this.pnlMarkupPct.ResumeLayout(false);
			this.pnlMarkupPct.PerformLayout();
			this.pnlMultiplier.ResumeLayout(false);
			this.pnlMultiplier.PerformLayout();
			this.pnlPricingOption.ResumeLayout(false);
			this.pnlPricingOption.PerformLayout();
			this.pnlMain.ResumeLayout(false);
			this.pnlPricingSection.ResumeLayout(false);
			this.tabCtlPricing.ResumeLayout(false);
			this.tabPageCustPricing.ResumeLayout(false);
			this.tabPageDealerPricing.ResumeLayout(false);
			this.gbxDealerPricing.ResumeLayout(false);
			this.pnlDealer.ResumeLayout(false);
			this.pnlDealer.PerformLayout();
			this.pnlDealerGlobal.ResumeLayout(false);
			this.pnlDealerGlobal.PerformLayout();
			this.pnlCheckBoxs.ResumeLayout(false);
			this.pnlCheckBoxs.PerformLayout();
			this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.GroupBox gbxLinesSection;
        private System.Windows.Forms.CheckBox chkAll;
        private System.Windows.Forms.Panel pnlBottom;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnApply;
        private System.Windows.Forms.ListBox lstLines;
        private System.Windows.Forms.ComboBox comboLaborTaxable;
        private System.Windows.Forms.ComboBox comboFreightTaxable;
        private System.Windows.Forms.TextBox txtLaborAmt;
        private System.Windows.Forms.TextBox txtLaborPct;
        private System.Windows.Forms.TextBox txtFreightPct;
        private System.Windows.Forms.TextBox txtFreightAmt;
        private System.Windows.Forms.TextBox txtTax2;
        private System.Windows.Forms.TextBox txtTax1;
        private System.Windows.Forms.Label lblFreightTaxable;
        private System.Windows.Forms.Label lblLaborTaxable;
        private System.Windows.Forms.Label lblLaborPct;
        private System.Windows.Forms.Label lblLaborAmt;
        private System.Windows.Forms.Label lblFreightAmt;
        private System.Windows.Forms.Label lblFreightPct;
        private System.Windows.Forms.Label lblTax2;
        private System.Windows.Forms.Label lblTax1;
        private System.Windows.Forms.TextBox txtTwoStepPct;
        private System.Windows.Forms.Label lblTwoStepPct;
        private System.Windows.Forms.TextBox txtTwoStepAmt;
        private System.Windows.Forms.Label lblTwoStepAmt;
        private System.Windows.Forms.Panel pnlMain;
        private System.Windows.Forms.Panel pnlPricingSection;
        private System.Windows.Forms.GroupBox gbxCustomerPricing;
        private System.Windows.Forms.GroupBox gbxDealerPricing;
        private System.Windows.Forms.TextBox txtDealerPrice;
        private System.Windows.Forms.TextBox txtDealerDiscount;
        private System.Windows.Forms.TextBox txtDealerMarkupPct;
        private System.Windows.Forms.TextBox txtDealerMarkupAmt;
        private System.Windows.Forms.ComboBox comboPricingType;
        private System.Windows.Forms.Label lblPricingType;
        private System.Windows.Forms.ComboBox comboDealerPricingType;
        private System.Windows.Forms.ToolTip toolTip1;
        private System.Windows.Forms.Label lblDealerPriceMarkup;
        private System.Windows.Forms.Label lblDealerPriceOverrideAmount;
        private System.Windows.Forms.Label lblDealerListPricePercent;
        private System.Windows.Forms.Label lblDealerPriceOverride;
        private System.Windows.Forms.Label lblDealerPriceAmount;
        private System.Windows.Forms.Label lblDealerMarkupPct;
        private System.Windows.Forms.Label lblDealerPricingType;
        private System.Windows.Forms.TabControl tabCtlPricing;
        private System.Windows.Forms.TabPage tabPageCustPricing;
        private System.Windows.Forms.TabPage tabPageDealerPricing;
        private System.Windows.Forms.ComboBox cboDlrMiscTaxable;
        private System.Windows.Forms.Label lblDlrMiscTaxable;
        private System.Windows.Forms.ComboBox cboDlrHandlingTaxable;
        private System.Windows.Forms.Label lblDlrHandlingTaxable;
        private System.Windows.Forms.ComboBox cboDlrShippingTaxable;
        private System.Windows.Forms.Label lblDlrShippingTaxable;
        private System.Windows.Forms.TextBox txtDlrMiscCharge;
        private System.Windows.Forms.Label lblDlrMiscCharge;
        private System.Windows.Forms.TextBox txtDlrHandlingCharge;
        private System.Windows.Forms.Label lblDlrHandlingCharge;
        private System.Windows.Forms.TextBox txtDlrShippingCharge;
        private System.Windows.Forms.Label lblDlrShippingCharge;
        private System.Windows.Forms.TextBox txtDealerTax2;
        private System.Windows.Forms.Label lblDealerTax2;
        private System.Windows.Forms.TextBox txtDealerTax1;
        private System.Windows.Forms.Label lblDealerTax1;
        private System.Windows.Forms.CheckBox chkApplyDiscounts;
        private System.Windows.Forms.ComboBox comboBoxLockPricing;
        private System.Windows.Forms.Label labelLockPricing;
        private System.Windows.Forms.ComboBox comboBoxTaxExempt;
        private System.Windows.Forms.Label labelTaxexempt;
        private System.Windows.Forms.Label labelTaxExemptDealer;
        private System.Windows.Forms.SplitContainer scLines;
        private System.Windows.Forms.ComboBox cbFilterList;
        private System.Windows.Forms.CheckBox chkApplyToCustInstallCharges;
        private System.Windows.Forms.CheckBox chkApplyToDlrInstallCharges;
        private System.Windows.Forms.TextBox txtRetentionPct;
        private System.Windows.Forms.Label lblRetentionPct;
        private System.Windows.Forms.Panel pnlCustPricing;
        private System.Windows.Forms.Panel pnlRetentionPct;
        private System.Windows.Forms.Panel pnlCustPricingType;
        private System.Windows.Forms.Panel pnlTwoStep;
        private System.Windows.Forms.Panel pnlGeneral;
        private System.Windows.Forms.Panel pnlCustInstall;
        private System.Windows.Forms.Label lblRetentionOnlyWarning;
        private System.Windows.Forms.Panel pnlMultiplier;
        private System.Windows.Forms.TextBox txtMultiplier;
        private System.Windows.Forms.Label lblMultiplier;
        private System.Windows.Forms.Panel pnlGMPct;
        private System.Windows.Forms.TextBox txtGMPct;
        private System.Windows.Forms.Label lblGMPct;
        private System.Windows.Forms.Panel pnlMarkupAmt;
        private System.Windows.Forms.TextBox txtMarkupAmt;
        private System.Windows.Forms.Label lblMarkupAmt;
        private System.Windows.Forms.Panel pnlMarkupPct;
        private System.Windows.Forms.TextBox txtMarkupPct;
        private System.Windows.Forms.Label lblMarkupPct;
        private System.Windows.Forms.Panel pnlDealerGlobal;
        private System.Windows.Forms.Panel pnlDealer;
        private System.Windows.Forms.Panel pnlCheckBoxs;
        private System.Windows.Forms.ComboBox comboBoxTaxExemptDealer;
        private System.Windows.Forms.Panel pnlPricingOption;
        private System.Windows.Forms.Label lblPricingOption;
        private System.Windows.Forms.ComboBox cboPricingOption;
        private System.Windows.Forms.ToolTip toolTip2;
    }
}
