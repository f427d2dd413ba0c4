namespace ZALDETIA.PKTesting
{
    partial class FormRunTest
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormRunTest));
            this.pnlCloseRun = new System.Windows.Forms.Panel();
            this.btnClose = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.pnlControls = new System.Windows.Forms.Panel();
            this.gbProductSearch = new System.Windows.Forms.GroupBox();
            this.cbExactMatches = new System.Windows.Forms.CheckBox();
            this.cbRunNomenclatureTest = new System.Windows.Forms.CheckBox();
            this.gbxTestCases = new System.Windows.Forms.GroupBox();
            this.gbxConformanceRules = new System.Windows.Forms.GroupBox();
            this.chklstConformanceRules = new ZALDETIA.CommonLibrary.CheckListWithCheckAll();
            this.gbxBOM = new System.Windows.Forms.GroupBox();
            this.chkRunBOM = new System.Windows.Forms.CheckBox();
            this.gbxDrawing = new System.Windows.Forms.GroupBox();
            this.chkRunDrawing = new System.Windows.Forms.CheckBox();
            this.gbxPricing = new System.Windows.Forms.GroupBox();
            this.chkTotalPriceOnly = new System.Windows.Forms.CheckBox();
            this.rbtnTgtPercentage = new System.Windows.Forms.RadioButton();
            this.gbxDollars = new System.Windows.Forms.GroupBox();
            this.nudModToleranceDollars = new System.Windows.Forms.NumericUpDown();
            this.lblModToleranceDollars = new System.Windows.Forms.Label();
            this.nudPriceToleranceDollars = new System.Windows.Forms.NumericUpDown();
            this.lblPriceToleranceDollars = new System.Windows.Forms.Label();
            this.rbtnDollar = new System.Windows.Forms.RadioButton();
            this.chkPricing = new System.Windows.Forms.CheckBox();
            this.rbtnPercentage = new System.Windows.Forms.RadioButton();
            this.gbxPercentage = new System.Windows.Forms.GroupBox();
            this.nudModTolerancePercent = new System.Windows.Forms.NumericUpDown();
            this.lblModTolerancePercent = new System.Windows.Forms.Label();
            this.nudPriceTolerancePercent = new System.Windows.Forms.NumericUpDown();
            this.lblPriceTolerancePercent = new System.Windows.Forms.Label();
            this.gbxTargetPercentage = new System.Windows.Forms.GroupBox();
            this.nudTgtPctModHi = new System.Windows.Forms.NumericUpDown();
            this.nudTgtPctModLow = new System.Windows.Forms.NumericUpDown();
            this.lblTgtPctMod = new System.Windows.Forms.Label();
            this.nudTgtPctPriceHi = new System.Windows.Forms.NumericUpDown();
            this.nudTgtPctPriceLow = new System.Windows.Forms.NumericUpDown();
            this.lblTgtPctModTo = new System.Windows.Forms.Label();
            this.lblTgtPctPriceTo = new System.Windows.Forms.Label();
            this.lblTgtPctPrice = new System.Windows.Forms.Label();
            this.gbxConfiguratorFields = new System.Windows.Forms.GroupBox();
            this.pnlCustomCboBoxes = new System.Windows.Forms.Panel();
            this.lblMarketSeg = new System.Windows.Forms.Label();
            this.cboMarketSegs = new System.Windows.Forms.ComboBox();
            this.cboBusinessSegment = new System.Windows.Forms.ComboBox();
            this.lblBusinessSegment = new System.Windows.Forms.Label();
            this.pnlConfiguratorContext = new System.Windows.Forms.Panel();
            this.cboContext = new System.Windows.Forms.ComboBox();
            this.lblConfiguratorContext = new System.Windows.Forms.Label();
            this.pnlClient = new System.Windows.Forms.Panel();
            this.cboGroup = new System.Windows.Forms.ComboBox();
            this.lblGroup = new System.Windows.Forms.Label();
            this.chkUseGroups = new System.Windows.Forms.CheckBox();
            this.cboClients = new System.Windows.Forms.ComboBox();
            this.buttonClientSearch = new System.Windows.Forms.Button();
            this.lblClient = new System.Windows.Forms.Label();
            this.pnlPKVersions = new System.Windows.Forms.Panel();
            this.lblTestSession = new System.Windows.Forms.Label();
            this.txtSessionLabel = new System.Windows.Forms.TextBox();
            this.lblPkVersion = new System.Windows.Forms.Label();
            this.dtpPriceDate2 = new System.Windows.Forms.DateTimePicker();
            this.chkTestCases = new System.Windows.Forms.CheckBox();
            this.dtpPriceDate = new System.Windows.Forms.DateTimePicker();
            this.chkPKVersions = new System.Windows.Forms.CheckBox();
            this.cboMarkupDate2 = new System.Windows.Forms.ComboBox();
            this.txtPKVersion = new System.Windows.Forms.TextBox();
            this.cboMarkupDate = new System.Windows.Forms.ComboBox();
            this.lblPKVersion2 = new System.Windows.Forms.Label();
            this.txtPKVersion2 = new System.Windows.Forms.TextBox();
            this.btnSelectPK1 = new System.Windows.Forms.Button();
            this.btnSelectPK2 = new System.Windows.Forms.Button();
            this.lblMarkupDate2 = new System.Windows.Forms.Label();
            this.lblPriceDate = new System.Windows.Forms.Label();
            this.lblPriceDate2 = new System.Windows.Forms.Label();
            this.lblMarkupDate = new System.Windows.Forms.Label();
            this.pnlCloseRun.SuspendLayout();
            this.pnlControls.SuspendLayout();
            this.gbProductSearch.SuspendLayout();
            this.gbxTestCases.SuspendLayout();
            this.gbxConformanceRules.SuspendLayout();
            this.gbxBOM.SuspendLayout();
            this.gbxDrawing.SuspendLayout();
            this.gbxPricing.SuspendLayout();
            this.gbxDollars.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudModToleranceDollars)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudPriceToleranceDollars)).BeginInit();
            this.gbxPercentage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudModTolerancePercent)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudPriceTolerancePercent)).BeginInit();
            this.gbxTargetPercentage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudTgtPctModHi)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudTgtPctModLow)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudTgtPctPriceHi)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudTgtPctPriceLow)).BeginInit();
            this.gbxConfiguratorFields.SuspendLayout();
            this.pnlCustomCboBoxes.SuspendLayout();
            this.pnlConfiguratorContext.SuspendLayout();
            this.pnlClient.SuspendLayout();
            this.pnlPKVersions.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlCloseRun
            // 
            this.pnlCloseRun.Controls.Add(this.btnClose);
            this.pnlCloseRun.Controls.Add(this.btnOK);
            resources.ApplyResources(this.pnlCloseRun, "pnlCloseRun");
            this.pnlCloseRun.Name = "pnlCloseRun";
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Name = "btnClose";
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // pnlControls
            // 
            this.pnlControls.Controls.Add(this.gbProductSearch);
            this.pnlControls.Controls.Add(this.gbxTestCases);
            this.pnlControls.Controls.Add(this.gbxConfiguratorFields);
            resources.ApplyResources(this.pnlControls, "pnlControls");
            this.pnlControls.Name = "pnlControls";
            // 
            // gbProductSearch
            // 
            this.gbProductSearch.Controls.Add(this.cbExactMatches);
            this.gbProductSearch.Controls.Add(this.cbRunNomenclatureTest);
            resources.ApplyResources(this.gbProductSearch, "gbProductSearch");
            this.gbProductSearch.Name = "gbProductSearch";
            this.gbProductSearch.TabStop = false;
            // 
            // cbExactMatches
            // 
            resources.ApplyResources(this.cbExactMatches, "cbExactMatches");
            this.cbExactMatches.Checked = true;
            this.cbExactMatches.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbExactMatches.Name = "cbExactMatches";
            // 
            // cbRunNomenclatureTest
            // 
            resources.ApplyResources(this.cbRunNomenclatureTest, "cbRunNomenclatureTest");
            this.cbRunNomenclatureTest.Checked = true;
            this.cbRunNomenclatureTest.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbRunNomenclatureTest.Name = "cbRunNomenclatureTest";
            this.cbRunNomenclatureTest.CheckedChanged += new System.EventHandler(this.cbRunNomenclatureTest_CheckedChanged);
            // 
            // gbxTestCases
            // 
            this.gbxTestCases.Controls.Add(this.gbxConformanceRules);
            this.gbxTestCases.Controls.Add(this.gbxBOM);
            this.gbxTestCases.Controls.Add(this.gbxDrawing);
            this.gbxTestCases.Controls.Add(this.gbxPricing);
            resources.ApplyResources(this.gbxTestCases, "gbxTestCases");
            this.gbxTestCases.Name = "gbxTestCases";
            this.gbxTestCases.TabStop = false;
            // 
            // gbxConformanceRules
            // 
            this.gbxConformanceRules.Controls.Add(this.chklstConformanceRules);
            resources.ApplyResources(this.gbxConformanceRules, "gbxConformanceRules");
            this.gbxConformanceRules.Name = "gbxConformanceRules";
            this.gbxConformanceRules.TabStop = false;
            // 
            // chklstConformanceRules
            // 
            resources.ApplyResources(this.chklstConformanceRules, "chklstConformanceRules");
            this.chklstConformanceRules.Name = "chklstConformanceRules";
            // 
            // gbxBOM
            // 
            this.gbxBOM.Controls.Add(this.chkRunBOM);
            resources.ApplyResources(this.gbxBOM, "gbxBOM");
            this.gbxBOM.Name = "gbxBOM";
            this.gbxBOM.TabStop = false;
            // 
            // chkRunBOM
            // 
            resources.ApplyResources(this.chkRunBOM, "chkRunBOM");
            this.chkRunBOM.Checked = true;
            this.chkRunBOM.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkRunBOM.Name = "chkRunBOM";
            // 
            // gbxDrawing
            // 
            this.gbxDrawing.Controls.Add(this.chkRunDrawing);
            resources.ApplyResources(this.gbxDrawing, "gbxDrawing");
            this.gbxDrawing.Name = "gbxDrawing";
            this.gbxDrawing.TabStop = false;
            // 
            // chkRunDrawing
            // 
            resources.ApplyResources(this.chkRunDrawing, "chkRunDrawing");
            this.chkRunDrawing.Checked = true;
            this.chkRunDrawing.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkRunDrawing.Name = "chkRunDrawing";
            // 
            // gbxPricing
            // 
            this.gbxPricing.Controls.Add(this.chkTotalPriceOnly);
            this.gbxPricing.Controls.Add(this.rbtnTgtPercentage);
            this.gbxPricing.Controls.Add(this.gbxDollars);
            this.gbxPricing.Controls.Add(this.rbtnDollar);
            this.gbxPricing.Controls.Add(this.chkPricing);
            this.gbxPricing.Controls.Add(this.rbtnPercentage);
            this.gbxPricing.Controls.Add(this.gbxPercentage);
            this.gbxPricing.Controls.Add(this.gbxTargetPercentage);
            resources.ApplyResources(this.gbxPricing, "gbxPricing");
            this.gbxPricing.Name = "gbxPricing";
            this.gbxPricing.TabStop = false;
            // 
            // chkTotalPriceOnly
            // 
            resources.ApplyResources(this.chkTotalPriceOnly, "chkTotalPriceOnly");
            this.chkTotalPriceOnly.Name = "chkTotalPriceOnly";
            this.chkTotalPriceOnly.UseVisualStyleBackColor = true;
            this.chkTotalPriceOnly.CheckedChanged += new System.EventHandler(this.chkTotalPriceOnly_CheckedChanged);
            // 
            // rbtnTgtPercentage
            // 
            resources.ApplyResources(this.rbtnTgtPercentage, "rbtnTgtPercentage");
            this.rbtnTgtPercentage.Name = "rbtnTgtPercentage";
            this.rbtnTgtPercentage.TabStop = true;
            this.rbtnTgtPercentage.UseVisualStyleBackColor = true;
            // 
            // gbxDollars
            // 
            this.gbxDollars.Controls.Add(this.nudModToleranceDollars);
            this.gbxDollars.Controls.Add(this.lblModToleranceDollars);
            this.gbxDollars.Controls.Add(this.nudPriceToleranceDollars);
            this.gbxDollars.Controls.Add(this.lblPriceToleranceDollars);
            resources.ApplyResources(this.gbxDollars, "gbxDollars");
            this.gbxDollars.Name = "gbxDollars";
            this.gbxDollars.TabStop = false;
            // 
            // nudModToleranceDollars
            // 
            this.nudModToleranceDollars.DecimalPlaces = 2;
            resources.ApplyResources(this.nudModToleranceDollars, "nudModToleranceDollars");
            this.nudModToleranceDollars.Maximum = new decimal(new int[] {
            9999999,
            0,
            0,
            0});
            this.nudModToleranceDollars.Name = "nudModToleranceDollars";
            // 
            // lblModToleranceDollars
            // 
            resources.ApplyResources(this.lblModToleranceDollars, "lblModToleranceDollars");
            this.lblModToleranceDollars.Name = "lblModToleranceDollars";
            // 
            // nudPriceToleranceDollars
            // 
            this.nudPriceToleranceDollars.DecimalPlaces = 2;
            resources.ApplyResources(this.nudPriceToleranceDollars, "nudPriceToleranceDollars");
            this.nudPriceToleranceDollars.Maximum = new decimal(new int[] {
            9999999,
            0,
            0,
            0});
            this.nudPriceToleranceDollars.Name = "nudPriceToleranceDollars";
            // 
            // lblPriceToleranceDollars
            // 
            resources.ApplyResources(this.lblPriceToleranceDollars, "lblPriceToleranceDollars");
            this.lblPriceToleranceDollars.Name = "lblPriceToleranceDollars";
            // 
            // rbtnDollar
            // 
            resources.ApplyResources(this.rbtnDollar, "rbtnDollar");
            this.rbtnDollar.Name = "rbtnDollar";
            this.rbtnDollar.TabStop = true;
            this.rbtnDollar.UseVisualStyleBackColor = true;
            this.rbtnDollar.CheckedChanged += new System.EventHandler(this.radioButtonPrice_Click);
            // 
            // chkPricing
            // 
            resources.ApplyResources(this.chkPricing, "chkPricing");
            this.chkPricing.Checked = true;
            this.chkPricing.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkPricing.Name = "chkPricing";
            // 
            // rbtnPercentage
            // 
            resources.ApplyResources(this.rbtnPercentage, "rbtnPercentage");
            this.rbtnPercentage.Name = "rbtnPercentage";
            this.rbtnPercentage.TabStop = true;
            this.rbtnPercentage.UseVisualStyleBackColor = true;
            this.rbtnPercentage.CheckedChanged += new System.EventHandler(this.radioButtonPrice_Click);
            // 
            // gbxPercentage
            // 
            this.gbxPercentage.Controls.Add(this.nudModTolerancePercent);
            this.gbxPercentage.Controls.Add(this.lblModTolerancePercent);
            this.gbxPercentage.Controls.Add(this.nudPriceTolerancePercent);
            this.gbxPercentage.Controls.Add(this.lblPriceTolerancePercent);
            resources.ApplyResources(this.gbxPercentage, "gbxPercentage");
            this.gbxPercentage.Name = "gbxPercentage";
            this.gbxPercentage.TabStop = false;
            // 
            // nudModTolerancePercent
            // 
            this.nudModTolerancePercent.DecimalPlaces = 2;
            resources.ApplyResources(this.nudModTolerancePercent, "nudModTolerancePercent");
            this.nudModTolerancePercent.Name = "nudModTolerancePercent";
            // 
            // lblModTolerancePercent
            // 
            resources.ApplyResources(this.lblModTolerancePercent, "lblModTolerancePercent");
            this.lblModTolerancePercent.Name = "lblModTolerancePercent";
            // 
            // nudPriceTolerancePercent
            // 
            this.nudPriceTolerancePercent.DecimalPlaces = 2;
            resources.ApplyResources(this.nudPriceTolerancePercent, "nudPriceTolerancePercent");
            this.nudPriceTolerancePercent.Name = "nudPriceTolerancePercent";
            // 
            // lblPriceTolerancePercent
            // 
            resources.ApplyResources(this.lblPriceTolerancePercent, "lblPriceTolerancePercent");
            this.lblPriceTolerancePercent.Name = "lblPriceTolerancePercent";
            // 
            // gbxTargetPercentage
            // 
            this.gbxTargetPercentage.Controls.Add(this.nudTgtPctModHi);
            this.gbxTargetPercentage.Controls.Add(this.nudTgtPctModLow);
            this.gbxTargetPercentage.Controls.Add(this.lblTgtPctMod);
            this.gbxTargetPercentage.Controls.Add(this.nudTgtPctPriceHi);
            this.gbxTargetPercentage.Controls.Add(this.nudTgtPctPriceLow);
            this.gbxTargetPercentage.Controls.Add(this.lblTgtPctModTo);
            this.gbxTargetPercentage.Controls.Add(this.lblTgtPctPriceTo);
            this.gbxTargetPercentage.Controls.Add(this.lblTgtPctPrice);
            resources.ApplyResources(this.gbxTargetPercentage, "gbxTargetPercentage");
            this.gbxTargetPercentage.Name = "gbxTargetPercentage";
            this.gbxTargetPercentage.TabStop = false;
            // 
            // nudTgtPctModHi
            // 
            this.nudTgtPctModHi.DecimalPlaces = 2;
            resources.ApplyResources(this.nudTgtPctModHi, "nudTgtPctModHi");
            this.nudTgtPctModHi.Minimum = new decimal(new int[] {
            9995,
            0,
            0,
            -2147352576});
            this.nudTgtPctModHi.Name = "nudTgtPctModHi";
            this.nudTgtPctModHi.ValueChanged += new System.EventHandler(this.numericUpDownTgtPctMod_ValueChanged);
            // 
            // nudTgtPctModLow
            // 
            this.nudTgtPctModLow.DecimalPlaces = 2;
            resources.ApplyResources(this.nudTgtPctModLow, "nudTgtPctModLow");
            this.nudTgtPctModLow.Maximum = new decimal(new int[] {
            9995,
            0,
            0,
            131072});
            this.nudTgtPctModLow.Minimum = new decimal(new int[] {
            100,
            0,
            0,
            -2147483648});
            this.nudTgtPctModLow.Name = "nudTgtPctModLow";
            this.nudTgtPctModLow.ValueChanged += new System.EventHandler(this.numericUpDownTgtPctMod_ValueChanged);
            // 
            // lblTgtPctMod
            // 
            resources.ApplyResources(this.lblTgtPctMod, "lblTgtPctMod");
            this.lblTgtPctMod.Name = "lblTgtPctMod";
            // 
            // nudTgtPctPriceHi
            // 
            this.nudTgtPctPriceHi.DecimalPlaces = 2;
            resources.ApplyResources(this.nudTgtPctPriceHi, "nudTgtPctPriceHi");
            this.nudTgtPctPriceHi.Minimum = new decimal(new int[] {
            9995,
            0,
            0,
            -2147352576});
            this.nudTgtPctPriceHi.Name = "nudTgtPctPriceHi";
            this.nudTgtPctPriceHi.ValueChanged += new System.EventHandler(this.numericUpDownTgtPctPrice_ValueChanged);
            // 
            // nudTgtPctPriceLow
            // 
            this.nudTgtPctPriceLow.DecimalPlaces = 2;
            resources.ApplyResources(this.nudTgtPctPriceLow, "nudTgtPctPriceLow");
            this.nudTgtPctPriceLow.Maximum = new decimal(new int[] {
            9995,
            0,
            0,
            131072});
            this.nudTgtPctPriceLow.Minimum = new decimal(new int[] {
            100,
            0,
            0,
            -2147483648});
            this.nudTgtPctPriceLow.Name = "nudTgtPctPriceLow";
            this.nudTgtPctPriceLow.ValueChanged += new System.EventHandler(this.numericUpDownTgtPctPrice_ValueChanged);
            // 
            // lblTgtPctModTo
            // 
            resources.ApplyResources(this.lblTgtPctModTo, "lblTgtPctModTo");
            this.lblTgtPctModTo.Name = "lblTgtPctModTo";
            // 
            // lblTgtPctPriceTo
            // 
            resources.ApplyResources(this.lblTgtPctPriceTo, "lblTgtPctPriceTo");
            this.lblTgtPctPriceTo.Name = "lblTgtPctPriceTo";
            // 
            // lblTgtPctPrice
            // 
            resources.ApplyResources(this.lblTgtPctPrice, "lblTgtPctPrice");
            this.lblTgtPctPrice.Name = "lblTgtPctPrice";
            // 
            // gbxConfiguratorFields
            // 
            this.gbxConfiguratorFields.Controls.Add(this.pnlCustomCboBoxes);
            this.gbxConfiguratorFields.Controls.Add(this.pnlConfiguratorContext);
            this.gbxConfiguratorFields.Controls.Add(this.pnlClient);
            this.gbxConfiguratorFields.Controls.Add(this.pnlPKVersions);
            resources.ApplyResources(this.gbxConfiguratorFields, "gbxConfiguratorFields");
            this.gbxConfiguratorFields.Name = "gbxConfiguratorFields";
            this.gbxConfiguratorFields.TabStop = false;
            // 
            // pnlCustomCboBoxes
            // 
            this.pnlCustomCboBoxes.Controls.Add(this.lblMarketSeg);
            this.pnlCustomCboBoxes.Controls.Add(this.cboMarketSegs);
            this.pnlCustomCboBoxes.Controls.Add(this.cboBusinessSegment);
            this.pnlCustomCboBoxes.Controls.Add(this.lblBusinessSegment);
            resources.ApplyResources(this.pnlCustomCboBoxes, "pnlCustomCboBoxes");
            this.pnlCustomCboBoxes.Name = "pnlCustomCboBoxes";
            // 
            // lblMarketSeg
            // 
            resources.ApplyResources(this.lblMarketSeg, "lblMarketSeg");
            this.lblMarketSeg.Name = "lblMarketSeg";
            // 
            // cboMarketSegs
            // 
            this.cboMarketSegs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboMarketSegs.FormattingEnabled = true;
            resources.ApplyResources(this.cboMarketSegs, "cboMarketSegs");
            this.cboMarketSegs.Name = "cboMarketSegs";
            this.cboMarketSegs.SelectedIndexChanged += new System.EventHandler(this.cboBusinessSegment_SelectedIndexChanged);
            // 
            // cboBusinessSegment
            // 
            this.cboBusinessSegment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboBusinessSegment.FormattingEnabled = true;
            resources.ApplyResources(this.cboBusinessSegment, "cboBusinessSegment");
            this.cboBusinessSegment.Name = "cboBusinessSegment";
            this.cboBusinessSegment.SelectedIndexChanged += new System.EventHandler(this.cboBusinessSegment_SelectedIndexChanged);
            // 
            // lblBusinessSegment
            // 
            resources.ApplyResources(this.lblBusinessSegment, "lblBusinessSegment");
            this.lblBusinessSegment.Name = "lblBusinessSegment";
            // 
            // pnlConfiguratorContext
            // 
            this.pnlConfiguratorContext.Controls.Add(this.cboContext);
            this.pnlConfiguratorContext.Controls.Add(this.lblConfiguratorContext);
            resources.ApplyResources(this.pnlConfiguratorContext, "pnlConfiguratorContext");
            this.pnlConfiguratorContext.Name = "pnlConfiguratorContext";
            // 
            // cboContext
            // 
            this.cboContext.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboContext.FormattingEnabled = true;
            resources.ApplyResources(this.cboContext, "cboContext");
            this.cboContext.Name = "cboContext";
            // 
            // lblConfiguratorContext
            // 
            resources.ApplyResources(this.lblConfiguratorContext, "lblConfiguratorContext");
            this.lblConfiguratorContext.Name = "lblConfiguratorContext";
            // 
            // pnlClient
            // 
            this.pnlClient.Controls.Add(this.cboGroup);
            this.pnlClient.Controls.Add(this.lblGroup);
            this.pnlClient.Controls.Add(this.chkUseGroups);
            this.pnlClient.Controls.Add(this.cboClients);
            this.pnlClient.Controls.Add(this.buttonClientSearch);
            this.pnlClient.Controls.Add(this.lblClient);
            resources.ApplyResources(this.pnlClient, "pnlClient");
            this.pnlClient.Name = "pnlClient";
            // 
            // cboGroup
            // 
            this.cboGroup.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest;
            this.cboGroup.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.cboGroup.DisplayMember = "GroupBackendName";
            this.cboGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboGroup.FormattingEnabled = true;
            resources.ApplyResources(this.cboGroup, "cboGroup");
            this.cboGroup.Name = "cboGroup";
            // 
            // lblGroup
            // 
            resources.ApplyResources(this.lblGroup, "lblGroup");
            this.lblGroup.Name = "lblGroup";
            // 
            // chkUseGroups
            // 
            resources.ApplyResources(this.chkUseGroups, "chkUseGroups");
            this.chkUseGroups.Name = "chkUseGroups";
            this.chkUseGroups.UseVisualStyleBackColor = true;
            this.chkUseGroups.CheckedChanged += new System.EventHandler(this.chkUseGroups_CheckedChanged);
            // 
            // cboClients
            // 
            this.cboClients.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboClients.DropDownWidth = 500;
            this.cboClients.FormattingEnabled = true;
            resources.ApplyResources(this.cboClients, "cboClients");
            this.cboClients.Name = "cboClients";
            this.cboClients.SelectedIndexChanged += new System.EventHandler(this.cboClients_SelectedIndexChanged);
            // 
            // buttonClientSearch
            // 
            this.buttonClientSearch.BackgroundImage = global::ZALDETIA.PKTesting.Properties.Resources.XPSearch;
            resources.ApplyResources(this.buttonClientSearch, "buttonClientSearch");
            this.buttonClientSearch.Name = "buttonClientSearch";
            this.buttonClientSearch.UseVisualStyleBackColor = true;
            this.buttonClientSearch.Click += new System.EventHandler(this.buttonClientSearch_Click);
            // 
            // lblClient
            // 
            resources.ApplyResources(this.lblClient, "lblClient");
            this.lblClient.Name = "lblClient";
            // 
            // pnlPKVersions
            // 
            this.pnlPKVersions.Controls.Add(this.lblTestSession);
            this.pnlPKVersions.Controls.Add(this.txtSessionLabel);
            this.pnlPKVersions.Controls.Add(this.lblPkVersion);
            this.pnlPKVersions.Controls.Add(this.dtpPriceDate2);
            this.pnlPKVersions.Controls.Add(this.chkTestCases);
            this.pnlPKVersions.Controls.Add(this.dtpPriceDate);
            this.pnlPKVersions.Controls.Add(this.chkPKVersions);
            this.pnlPKVersions.Controls.Add(this.cboMarkupDate2);
            this.pnlPKVersions.Controls.Add(this.txtPKVersion);
            this.pnlPKVersions.Controls.Add(this.cboMarkupDate);
            this.pnlPKVersions.Controls.Add(this.lblPKVersion2);
            this.pnlPKVersions.Controls.Add(this.txtPKVersion2);
            this.pnlPKVersions.Controls.Add(this.btnSelectPK1);
            this.pnlPKVersions.Controls.Add(this.btnSelectPK2);
            this.pnlPKVersions.Controls.Add(this.lblMarkupDate2);
            this.pnlPKVersions.Controls.Add(this.lblPriceDate);
            this.pnlPKVersions.Controls.Add(this.lblPriceDate2);
            this.pnlPKVersions.Controls.Add(this.lblMarkupDate);
            resources.ApplyResources(this.pnlPKVersions, "pnlPKVersions");
            this.pnlPKVersions.Name = "pnlPKVersions";
            // 
            // lblTestSession
            // 
            resources.ApplyResources(this.lblTestSession, "lblTestSession");
            this.lblTestSession.Name = "lblTestSession";
            // 
            // txtSessionLabel
            // 
            resources.ApplyResources(this.txtSessionLabel, "txtSessionLabel");
            this.txtSessionLabel.Name = "txtSessionLabel";
            // 
            // lblPkVersion
            // 
            resources.ApplyResources(this.lblPkVersion, "lblPkVersion");
            this.lblPkVersion.Name = "lblPkVersion";
            // 
            // dtpPriceDate2
            // 
            resources.ApplyResources(this.dtpPriceDate2, "dtpPriceDate2");
            this.dtpPriceDate2.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.dtpPriceDate2.Name = "dtpPriceDate2";
            // 
            // chkTestCases
            // 
            resources.ApplyResources(this.chkTestCases, "chkTestCases");
            this.chkTestCases.Checked = true;
            this.chkTestCases.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkTestCases.Name = "chkTestCases";
            // 
            // dtpPriceDate
            // 
            resources.ApplyResources(this.dtpPriceDate, "dtpPriceDate");
            this.dtpPriceDate.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.dtpPriceDate.Name = "dtpPriceDate";
            // 
            // chkPKVersions
            // 
            resources.ApplyResources(this.chkPKVersions, "chkPKVersions");
            this.chkPKVersions.Name = "chkPKVersions";
            this.chkPKVersions.CheckedChanged += new System.EventHandler(this.chkPKVersions_CheckedChanged);
            // 
            // cboMarkupDate2
            // 
            this.cboMarkupDate2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.cboMarkupDate2, "cboMarkupDate2");
            this.cboMarkupDate2.FormattingEnabled = true;
            this.cboMarkupDate2.Name = "cboMarkupDate2";
            this.cboMarkupDate2.SelectedIndexChanged += new System.EventHandler(this.cboBusinessSegment_SelectedIndexChanged);
            // 
            // txtPKVersion
            // 
            this.txtPKVersion.AcceptsReturn = true;
            resources.ApplyResources(this.txtPKVersion, "txtPKVersion");
            this.txtPKVersion.Name = "txtPKVersion";
            this.txtPKVersion.ReadOnly = true;
            this.txtPKVersion.TabStop = false;
            // 
            // cboMarkupDate
            // 
            this.cboMarkupDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboMarkupDate.FormattingEnabled = true;
            resources.ApplyResources(this.cboMarkupDate, "cboMarkupDate");
            this.cboMarkupDate.Name = "cboMarkupDate";
            this.cboMarkupDate.SelectedIndexChanged += new System.EventHandler(this.cboBusinessSegment_SelectedIndexChanged);
            // 
            // lblPKVersion2
            // 
            resources.ApplyResources(this.lblPKVersion2, "lblPKVersion2");
            this.lblPKVersion2.Name = "lblPKVersion2";
            // 
            // txtPKVersion2
            // 
            resources.ApplyResources(this.txtPKVersion2, "txtPKVersion2");
            this.txtPKVersion2.Name = "txtPKVersion2";
            this.txtPKVersion2.ReadOnly = true;
            this.txtPKVersion2.TabStop = false;
            // 
            // btnSelectPK1
            // 
            resources.ApplyResources(this.btnSelectPK1, "btnSelectPK1");
            this.btnSelectPK1.Name = "btnSelectPK1";
            this.btnSelectPK1.Click += new System.EventHandler(this.btnSelectPK1_Click);
            // 
            // btnSelectPK2
            // 
            resources.ApplyResources(this.btnSelectPK2, "btnSelectPK2");
            this.btnSelectPK2.Name = "btnSelectPK2";
            this.btnSelectPK2.Click += new System.EventHandler(this.btnSelectPK2_Click);
            // 
            // lblMarkupDate2
            // 
            resources.ApplyResources(this.lblMarkupDate2, "lblMarkupDate2");
            this.lblMarkupDate2.Name = "lblMarkupDate2";
            // 
            // lblPriceDate
            // 
            resources.ApplyResources(this.lblPriceDate, "lblPriceDate");
            this.lblPriceDate.Name = "lblPriceDate";
            // 
            // lblPriceDate2
            // 
            resources.ApplyResources(this.lblPriceDate2, "lblPriceDate2");
            this.lblPriceDate2.Name = "lblPriceDate2";
            // 
            // lblMarkupDate
            // 
            resources.ApplyResources(this.lblMarkupDate, "lblMarkupDate");
            this.lblMarkupDate.Name = "lblMarkupDate";
            // 
            // FormRunTest
            // 
            this.AcceptButton = this.btnOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.Controls.Add(this.pnlControls);
            this.Controls.Add(this.pnlCloseRun);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormRunTest";
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.Load += new System.EventHandler(this.FormRunTest_Load);
            this.pnlCloseRun.ResumeLayout(false);
            this.pnlControls.ResumeLayout(false);
            this.gbProductSearch.ResumeLayout(false);
            this.gbxTestCases.ResumeLayout(false);
            this.gbxConformanceRules.ResumeLayout(false);
            this.gbxBOM.ResumeLayout(false);
            this.gbxDrawing.ResumeLayout(false);
            this.gbxPricing.ResumeLayout(false);
            this.gbxPricing.PerformLayout();
            this.gbxDollars.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.nudModToleranceDollars)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudPriceToleranceDollars)).EndInit();
            this.gbxPercentage.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.nudModTolerancePercent)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudPriceTolerancePercent)).EndInit();
            this.gbxTargetPercentage.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.nudTgtPctModHi)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudTgtPctModLow)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudTgtPctPriceHi)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudTgtPctPriceLow)).EndInit();
            this.gbxConfiguratorFields.ResumeLayout(false);
            this.pnlCustomCboBoxes.ResumeLayout(false);
            this.pnlConfiguratorContext.ResumeLayout(false);
            this.pnlClient.ResumeLayout(false);
            this.pnlClient.PerformLayout();
            this.pnlPKVersions.ResumeLayout(false);
            this.pnlPKVersions.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel pnlCloseRun;
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Panel pnlControls;
        private System.Windows.Forms.GroupBox gbxConfiguratorFields;
        private System.Windows.Forms.GroupBox gbxTestCases;
        private System.Windows.Forms.CheckBox chkTestCases;
        private System.Windows.Forms.CheckBox chkPKVersions;
        private System.Windows.Forms.Label lblPkVersion;
        private System.Windows.Forms.TextBox txtPKVersion;
        private System.Windows.Forms.TextBox txtPKVersion2;
        private System.Windows.Forms.Label lblPKVersion2;
        private System.Windows.Forms.Button btnSelectPK1;
        private System.Windows.Forms.Button btnSelectPK2;
        private System.Windows.Forms.GroupBox gbxPricing;
        private System.Windows.Forms.CheckBox chkPricing;
        private System.Windows.Forms.GroupBox gbxDrawing;
        private System.Windows.Forms.GroupBox gbxBOM;
        private System.Windows.Forms.CheckBox chkRunDrawing;
        private System.Windows.Forms.CheckBox chkRunBOM;
        private System.Windows.Forms.DateTimePicker dtpPriceDate;
        private System.Windows.Forms.ComboBox cboBusinessSegment;
        private System.Windows.Forms.ComboBox cboClients;
        private System.Windows.Forms.Button buttonClientSearch;
        private System.Windows.Forms.Label lblBusinessSegment;
        private System.Windows.Forms.Label lblPriceDate;
        private System.Windows.Forms.Label lblClient;
        private System.Windows.Forms.GroupBox gbxPercentage;
        private System.Windows.Forms.NumericUpDown nudModTolerancePercent;
        private System.Windows.Forms.Label lblModTolerancePercent;
        private System.Windows.Forms.NumericUpDown nudPriceTolerancePercent;
        private System.Windows.Forms.Label lblPriceTolerancePercent;
        private System.Windows.Forms.GroupBox gbxDollars;
        private System.Windows.Forms.NumericUpDown nudModToleranceDollars;
        private System.Windows.Forms.Label lblModToleranceDollars;
        private System.Windows.Forms.NumericUpDown nudPriceToleranceDollars;
        private System.Windows.Forms.Label lblPriceToleranceDollars;
        private System.Windows.Forms.RadioButton rbtnPercentage;
        private System.Windows.Forms.RadioButton rbtnDollar;
        private System.Windows.Forms.GroupBox gbxTargetPercentage;
        private System.Windows.Forms.NumericUpDown nudTgtPctModHi;
        private System.Windows.Forms.NumericUpDown nudTgtPctModLow;
        private System.Windows.Forms.Label lblTgtPctMod;
        private System.Windows.Forms.NumericUpDown nudTgtPctPriceHi;
        private System.Windows.Forms.NumericUpDown nudTgtPctPriceLow;
        private System.Windows.Forms.Label lblTgtPctPrice;
        private System.Windows.Forms.RadioButton rbtnTgtPercentage;
        private System.Windows.Forms.Label lblTgtPctPriceTo;
        private System.Windows.Forms.Label lblTgtPctModTo;
        private System.Windows.Forms.DateTimePicker dtpPriceDate2;
        private System.Windows.Forms.Label lblMarkupDate2;
        private System.Windows.Forms.Label lblPriceDate2;
        private System.Windows.Forms.Label lblMarkupDate;
        private System.Windows.Forms.ComboBox cboMarkupDate2;
        private System.Windows.Forms.ComboBox cboMarkupDate;
        private System.Windows.Forms.CheckBox chkTotalPriceOnly;
        private System.Windows.Forms.Panel pnlPKVersions;
        private System.Windows.Forms.Panel pnlCustomCboBoxes;
        private System.Windows.Forms.Label lblMarketSeg;
        private System.Windows.Forms.ComboBox cboMarketSegs;
        private System.Windows.Forms.Panel pnlClient;
        private System.Windows.Forms.GroupBox gbxConformanceRules;
        private ZALDETIA.CommonLibrary.CheckListWithCheckAll chklstConformanceRules;
        private System.Windows.Forms.GroupBox gbProductSearch;
        private System.Windows.Forms.CheckBox cbRunNomenclatureTest;
        private System.Windows.Forms.CheckBox cbExactMatches;
        private System.Windows.Forms.ComboBox cboGroup;
        private System.Windows.Forms.Label lblGroup;
        private System.Windows.Forms.CheckBox chkUseGroups;
        private System.Windows.Forms.TextBox txtSessionLabel;
        private System.Windows.Forms.Label lblTestSession;
        private System.Windows.Forms.Panel pnlConfiguratorContext;
        private System.Windows.Forms.ComboBox cboContext;
        private System.Windows.Forms.Label lblConfiguratorContext;
        private System.Windows.Forms.HelpProvider hpHelpProvider;
    }
}
