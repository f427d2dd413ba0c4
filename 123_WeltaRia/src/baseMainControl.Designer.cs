namespace WeltaRia
{
	partial class baseMainControl
	{
			#region Component Designer generated code
			/// <summary> 
			/// Required method for Designer support - do not modify 
			/// the contents of this method with the code editor.
			/// </summary>
			private void InitializeComponent()
			{
				System.ComponentModel.ComponentResourceManager baseOldDesignerMessages = new System.ComponentModel.ComponentResourceManager(typeof(baseMainControl));
				this.panelMain = new System.Windows.Forms.Panel();
				this.lblQuoteEffectiveDate = new System.Windows.Forms.Label();
				this.btnShipDateExclusionMessages = new System.Windows.Forms.Button();
				this.cmbPromotion = new System.Windows.Forms.ComboBox();
				this.lblPromotion = new System.Windows.Forms.Label();
				this.cmbHeldItemDeliveryMethod = new System.Windows.Forms.ComboBox();
				this.lblHeldItemDeliveryMethod = new System.Windows.Forms.Label();
				this.lblRetentionBillDate = new System.Windows.Forms.Label();
				this.comboAlternateQuote = new System.Windows.Forms.ComboBox();
				this.lblAlternateQuote = new System.Windows.Forms.Label();
				this.btnEnterDeposit = new System.Windows.Forms.Button();
				this.txtDepositReceived = new System.Windows.Forms.TextBox();
				this.lblDepositReceived = new System.Windows.Forms.Label();
				this.comboOrderType = new System.Windows.Forms.ComboBox();
				this.lblOrderType = new System.Windows.Forms.Label();
				this.comboBusinessSegment = new System.Windows.Forms.ComboBox();
				this.lblBusinessSegment = new System.Windows.Forms.Label();
				this.chkExpandable = new System.Windows.Forms.CheckBox();
				this.lblExpandableCheckbox = new System.Windows.Forms.Label();
				this.lblExpandableDate = new System.Windows.Forms.Label();
				this.comboBoxQuoteHeaderExpandableField = new System.Windows.Forms.ComboBox();
				this.labelQuoteHeaderExpandableField = new System.Windows.Forms.Label();
				this.comboPricingType = new System.Windows.Forms.ComboBox();
				this.lblPricingType = new System.Windows.Forms.Label();
				this.comboSiteMeasureStatus = new System.Windows.Forms.ComboBox();
				this.lblSiteMeasureStatus = new System.Windows.Forms.Label();
				this.lblSiteMeasureDate = new System.Windows.Forms.Label();
				this.lblRushWarning = new System.Windows.Forms.Label();
				this.lblInstallation = new System.Windows.Forms.Label();
				this.btnTaxCode = new System.Windows.Forms.Button();
				this.comboInstallation = new System.Windows.Forms.ComboBox();
				this.txtTaxCode = new System.Windows.Forms.TextBox();
				this.txtLeadTime = new System.Windows.Forms.TextBox();
				this.lblLeadTime = new System.Windows.Forms.Label();
				this.butCommission = new System.Windows.Forms.Button();
				this.txtPurchaseOrder = new System.Windows.Forms.TextBox();
				this.lblTaxCodePercentage = new System.Windows.Forms.Label();
				this.textBoxTaxCodePercentage = new System.Windows.Forms.TextBox();
				this.lblTaxCode = new System.Windows.Forms.Label();
				this.comboFOB = new System.Windows.Forms.ComboBox();
				this.textCustomDiscount = new System.Windows.Forms.TextBox();
				this.comboDiscount = new System.Windows.Forms.ComboBox();
				this.comboRush = new System.Windows.Forms.ComboBox();
				this.comboBranch = new System.Windows.Forms.ComboBox();
				this.textComment = new System.Windows.Forms.TextBox();
				this.textDropNumber = new System.Windows.Forms.TextBox();
				this.comboSalesTerms = new System.Windows.Forms.ComboBox();
				this.comboSalesPerson = new System.Windows.Forms.ComboBox();
				this.comboShippingZone = new System.Windows.Forms.ComboBox();
				this.comShippingMethod = new System.Windows.Forms.ComboBox();
				this.chxCreditHoldOverride = new System.Windows.Forms.CheckBox();
				this.lblCreditHoldOverride = new System.Windows.Forms.Label();
				this.lblCompletionDate = new System.Windows.Forms.Label();
				this.lblShipDate = new System.Windows.Forms.Label();
				this.lblLoadDate = new System.Windows.Forms.Label();
				this.lblFOB = new System.Windows.Forms.Label();
				this.lblDiscountCustom = new System.Windows.Forms.Label();
				this.lblDiscount = new System.Windows.Forms.Label();
				this.lblRush = new System.Windows.Forms.Label();
				this.lblBranch = new System.Windows.Forms.Label();
				this.lblComment = new System.Windows.Forms.Label();
				this.lblDropNumber = new System.Windows.Forms.Label();
				this.lblSalesTerms = new System.Windows.Forms.Label();
				this.lblSalesPerson = new System.Windows.Forms.Label();
				this.lblShippingZone = new System.Windows.Forms.Label();
				this.lblPurchaseOrder = new System.Windows.Forms.Label();
				this.lblDateRequested = new System.Windows.Forms.Label();
				this.lblShippingMethod = new System.Windows.Forms.Label();
				this.panelSoldTo = new System.Windows.Forms.Panel();
				this.panelCustomControl = new System.Windows.Forms.Panel();
				this.QuoteDataControl1 = new ZALDETIA.QuoteDataControl.QuoteDataControl();
				this.edpQuoteEffectiveDateHost = new System.Windows.Forms.Integration.ElementHost();
				this.dpQuoteEffectiveDate = new BrariLia.EnabledDatePicker();
				this.dtpRetentionBillDate = new DorroTo.ZALDETIACalendarControl.DatePicker();
				this.dtExpandable = new DorroTo.ZALDETIACalendarControl.DatePicker();
				this.dtSiteMeasureDate = new DorroTo.ZALDETIACalendarControl.DatePicker();
				this.dtShipDate = new DorroTo.ZALDETIACalendarControl.DatePicker();
				this.dtLoadDate = new DorroTo.ZALDETIACalendarControl.DatePicker();
				this.dtCompletionDate = new DorroTo.ZALDETIACalendarControl.DatePicker();
				this.dtNeededBy = new DorroTo.ZALDETIACalendarControl.DatePicker();
				this.panelMain.SuspendLayout();
				this.panelSoldTo.SuspendLayout();
				this.SuspendLayout();
				// 
				// panelMain
				// 
				this.panelMain.Controls.Add(this.edpQuoteEffectiveDateHost);
				this.panelMain.Controls.Add(this.lblQuoteEffectiveDate);
				this.panelMain.Controls.Add(this.dtpRetentionBillDate);
				this.panelMain.Controls.Add(this.btnShipDateExclusionMessages);
				this.panelMain.Controls.Add(this.cmbPromotion);
				this.panelMain.Controls.Add(this.lblPromotion);
				this.panelMain.Controls.Add(this.cmbHeldItemDeliveryMethod);
				this.panelMain.Controls.Add(this.lblHeldItemDeliveryMethod);
				this.panelMain.Controls.Add(this.lblRetentionBillDate);
				this.panelMain.Controls.Add(this.comboAlternateQuote);
				this.panelMain.Controls.Add(this.lblAlternateQuote);
				this.panelMain.Controls.Add(this.btnEnterDeposit);
				this.panelMain.Controls.Add(this.txtDepositReceived);
				this.panelMain.Controls.Add(this.lblDepositReceived);
				this.panelMain.Controls.Add(this.comboOrderType);
				this.panelMain.Controls.Add(this.lblOrderType);
				this.panelMain.Controls.Add(this.comboBusinessSegment);
				this.panelMain.Controls.Add(this.lblBusinessSegment);
				this.panelMain.Controls.Add(this.chkExpandable);
				this.panelMain.Controls.Add(this.lblExpandableCheckbox);
				this.panelMain.Controls.Add(this.dtExpandable);
				this.panelMain.Controls.Add(this.lblExpandableDate);
				this.panelMain.Controls.Add(this.comboBoxQuoteHeaderExpandableField);
				this.panelMain.Controls.Add(this.labelQuoteHeaderExpandableField);
				this.panelMain.Controls.Add(this.comboPricingType);
				this.panelMain.Controls.Add(this.lblPricingType);
				this.panelMain.Controls.Add(this.comboSiteMeasureStatus);
				this.panelMain.Controls.Add(this.lblSiteMeasureStatus);
				this.panelMain.Controls.Add(this.dtSiteMeasureDate);
				this.panelMain.Controls.Add(this.lblSiteMeasureDate);
				this.panelMain.Controls.Add(this.lblRushWarning);
				this.panelMain.Controls.Add(this.lblInstallation);
				this.panelMain.Controls.Add(this.btnTaxCode);
				this.panelMain.Controls.Add(this.comboInstallation);
				this.panelMain.Controls.Add(this.txtTaxCode);
				this.panelMain.Controls.Add(this.txtLeadTime);
				this.panelMain.Controls.Add(this.lblLeadTime);
				this.panelMain.Controls.Add(this.butCommission);
				this.panelMain.Controls.Add(this.txtPurchaseOrder);
				this.panelMain.Controls.Add(this.lblTaxCodePercentage);
				this.panelMain.Controls.Add(this.textBoxTaxCodePercentage);
				this.panelMain.Controls.Add(this.lblTaxCode);
				this.panelMain.Controls.Add(this.dtShipDate);
				this.panelMain.Controls.Add(this.dtLoadDate);
				this.panelMain.Controls.Add(this.dtCompletionDate);
				this.panelMain.Controls.Add(this.comboFOB);
				this.panelMain.Controls.Add(this.textCustomDiscount);
				this.panelMain.Controls.Add(this.comboDiscount);
				this.panelMain.Controls.Add(this.comboRush);
				this.panelMain.Controls.Add(this.comboBranch);
				this.panelMain.Controls.Add(this.textComment);
				this.panelMain.Controls.Add(this.textDropNumber);
				this.panelMain.Controls.Add(this.comboSalesTerms);
				this.panelMain.Controls.Add(this.comboSalesPerson);
				this.panelMain.Controls.Add(this.comboShippingZone);
				this.panelMain.Controls.Add(this.dtNeededBy);
				this.panelMain.Controls.Add(this.comShippingMethod);
				this.panelMain.Controls.Add(this.chxCreditHoldOverride);
				this.panelMain.Controls.Add(this.lblCreditHoldOverride);
				this.panelMain.Controls.Add(this.lblCompletionDate);
				this.panelMain.Controls.Add(this.lblShipDate);
				this.panelMain.Controls.Add(this.lblLoadDate);
				this.panelMain.Controls.Add(this.lblFOB);
				this.panelMain.Controls.Add(this.lblDiscountCustom);
				this.panelMain.Controls.Add(this.lblDiscount);
				this.panelMain.Controls.Add(this.lblRush);
				this.panelMain.Controls.Add(this.lblBranch);
				this.panelMain.Controls.Add(this.lblComment);
				this.panelMain.Controls.Add(this.lblDropNumber);
				this.panelMain.Controls.Add(this.lblSalesTerms);
				this.panelMain.Controls.Add(this.lblSalesPerson);
				this.panelMain.Controls.Add(this.lblShippingZone);
				this.panelMain.Controls.Add(this.lblPurchaseOrder);
				this.panelMain.Controls.Add(this.lblDateRequested);
				this.panelMain.Controls.Add(this.lblShippingMethod);
				baseOldDesignerMessages.ApplyResources(this.panelMain, "panelMain");
				this.panelMain.Name = "panelMain";
				// 
				// lblQuoteEffectiveDate
				// 
				baseOldDesignerMessages.ApplyResources(this.lblQuoteEffectiveDate, "lblQuoteEffectiveDate");
				this.lblQuoteEffectiveDate.Name = "lblQuoteEffectiveDate";
				// 
				// btnShipDateExclusionMessages
				// 
				baseOldDesignerMessages.ApplyResources(this.btnShipDateExclusionMessages, "btnShipDateExclusionMessages");
				this.btnShipDateExclusionMessages.Name = "btnShipDateExclusionMessages";
				this.btnShipDateExclusionMessages.UseVisualStyleBackColor = true;
				this.btnShipDateExclusionMessages.Click += new System.EventHandler(this.btnShipDateExclusionMessages_Click);
				// 
				// cmbPromotion
				// 
				baseOldDesignerMessages.ApplyResources(this.cmbPromotion, "cmbPromotion");
				this.cmbPromotion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
				this.cmbPromotion.Name = "cmbPromotion";
				this.cmbPromotion.SelectedIndexChanged += new System.EventHandler(this.cmbPromotion_SelectedIndexChanged);
				// 
				// lblPromotion
				// 
				baseOldDesignerMessages.ApplyResources(this.lblPromotion, "lblPromotion");
				this.lblPromotion.Name = "lblPromotion";
				// 
				// cmbHeldItemDeliveryMethod
				// 
				baseOldDesignerMessages.ApplyResources(this.cmbHeldItemDeliveryMethod, "cmbHeldItemDeliveryMethod");
				this.cmbHeldItemDeliveryMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
				this.cmbHeldItemDeliveryMethod.Name = "cmbHeldItemDeliveryMethod";
				this.cmbHeldItemDeliveryMethod.SelectedIndexChanged += new System.EventHandler(this.cmbHeldItemDeliveryMethod_SelectedIndexChanged);
				// 
				// lblHeldItemDeliveryMethod
				// 
				baseOldDesignerMessages.ApplyResources(this.lblHeldItemDeliveryMethod, "lblHeldItemDeliveryMethod");
				this.lblHeldItemDeliveryMethod.Name = "lblHeldItemDeliveryMethod";
				// 
				// lblRetentionBillDate
				// 
				baseOldDesignerMessages.ApplyResources(this.lblRetentionBillDate, "lblRetentionBillDate");
				this.lblRetentionBillDate.Name = "lblRetentionBillDate";
				// 
				// comboAlternateQuote
				// 
				baseOldDesignerMessages.ApplyResources(this.comboAlternateQuote, "comboAlternateQuote");
				this.comboAlternateQuote.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
				this.comboAlternateQuote.Name = "comboAlternateQuote";
				// 
				// lblAlternateQuote
				// 
				baseOldDesignerMessages.ApplyResources(this.lblAlternateQuote, "lblAlternateQuote");
				this.lblAlternateQuote.Name = "lblAlternateQuote";
				// 
				// btnEnterDeposit
				// 
				baseOldDesignerMessages.ApplyResources(this.btnEnterDeposit, "btnEnterDeposit");
				this.btnEnterDeposit.Name = "btnEnterDeposit";
				this.btnEnterDeposit.UseVisualStyleBackColor = true;
				this.btnEnterDeposit.Click += new System.EventHandler(this.btnEnterDeposit_Click);
				// 
				// txtDepositReceived
				// 
				baseOldDesignerMessages.ApplyResources(this.txtDepositReceived, "txtDepositReceived");
				this.txtDepositReceived.Name = "txtDepositReceived";
				this.txtDepositReceived.ReadOnly = true;
				// 
				// lblDepositReceived
				// 
				baseOldDesignerMessages.ApplyResources(this.lblDepositReceived, "lblDepositReceived");
				this.lblDepositReceived.Name = "lblDepositReceived";
				// 
				// comboOrderType
				// 
				baseOldDesignerMessages.ApplyResources(this.comboOrderType, "comboOrderType");
				this.comboOrderType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
				this.comboOrderType.Name = "comboOrderType";
				this.comboOrderType.SelectedIndexChanged += new System.EventHandler(this.comboOrderType_SelectedIndexChanged);
				// 
				// lblOrderType
				// 
				baseOldDesignerMessages.ApplyResources(this.lblOrderType, "lblOrderType");
				this.lblOrderType.Name = "lblOrderType";
				// 
				// comboBusinessSegment
				// 
				baseOldDesignerMessages.ApplyResources(this.comboBusinessSegment, "comboBusinessSegment");
				this.comboBusinessSegment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
				this.comboBusinessSegment.Name = "comboBusinessSegment";
				this.comboBusinessSegment.SelectedIndexChanged += new System.EventHandler(this.comboBusinessSegment_SelectedIndexChanged);
				// 
				// lblBusinessSegment
				// 
				baseOldDesignerMessages.ApplyResources(this.lblBusinessSegment, "lblBusinessSegment");
				this.lblBusinessSegment.Name = "lblBusinessSegment";
				// 
				// chkExpandable
				// 
				baseOldDesignerMessages.ApplyResources(this.chkExpandable, "chkExpandable");
				this.chkExpandable.Name = "chkExpandable";
				// 
				// lblExpandableCheckbox
				// 
				baseOldDesignerMessages.ApplyResources(this.lblExpandableCheckbox, "lblExpandableCheckbox");
				this.lblExpandableCheckbox.Name = "lblExpandableCheckbox";
				// 
				// lblExpandableDate
				// 
				baseOldDesignerMessages.ApplyResources(this.lblExpandableDate, "lblExpandableDate");
				this.lblExpandableDate.Name = "lblExpandableDate";
				// 
				// comboBoxQuoteHeaderExpandableField
				// 
				baseOldDesignerMessages.ApplyResources(this.comboBoxQuoteHeaderExpandableField, "comboBoxQuoteHeaderExpandableField");
				this.comboBoxQuoteHeaderExpandableField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
				this.comboBoxQuoteHeaderExpandableField.Name = "comboBoxQuoteHeaderExpandableField";
				this.comboBoxQuoteHeaderExpandableField.SelectedIndexChanged += new System.EventHandler(this.comboBoxQuoteHeaderExpandableField_SelectedIndexChanged);
				// 
				// labelQuoteHeaderExpandableField
				// 
				baseOldDesignerMessages.ApplyResources(this.labelQuoteHeaderExpandableField, "labelQuoteHeaderExpandableField");
				this.labelQuoteHeaderExpandableField.Name = "labelQuoteHeaderExpandableField";
				// 
				// comboPricingType
				// 
				baseOldDesignerMessages.ApplyResources(this.comboPricingType, "comboPricingType");
				this.comboPricingType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
				this.comboPricingType.Name = "comboPricingType";
				this.comboPricingType.SelectedIndexChanged += new System.EventHandler(this.comboPricingType_SelectedIndexChanged);
				// 
				// lblPricingType
				// 
				baseOldDesignerMessages.ApplyResources(this.lblPricingType, "lblPricingType");
				this.lblPricingType.Name = "lblPricingType";
				// 
				// comboSiteMeasureStatus
				// 
				baseOldDesignerMessages.ApplyResources(this.comboSiteMeasureStatus, "comboSiteMeasureStatus");
				this.comboSiteMeasureStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
				this.comboSiteMeasureStatus.Name = "comboSiteMeasureStatus";
				this.comboSiteMeasureStatus.SelectedIndexChanged += new System.EventHandler(this.ControlIsDirty);
				// 
				// lblSiteMeasureStatus
				// 
				baseOldDesignerMessages.ApplyResources(this.lblSiteMeasureStatus, "lblSiteMeasureStatus");
				this.lblSiteMeasureStatus.Name = "lblSiteMeasureStatus";
				// 
				// lblSiteMeasureDate
				// 
				baseOldDesignerMessages.ApplyResources(this.lblSiteMeasureDate, "lblSiteMeasureDate");
				this.lblSiteMeasureDate.Name = "lblSiteMeasureDate";
				// 
				// lblRushWarning
				// 
				baseOldDesignerMessages.ApplyResources(this.lblRushWarning, "lblRushWarning");
				this.lblRushWarning.Name = "lblRushWarning";
				// 
				// lblInstallation
				// 
				baseOldDesignerMessages.ApplyResources(this.lblInstallation, "lblInstallation");
				this.lblInstallation.Name = "lblInstallation";
				// 
				// btnTaxCode
				// 
				baseOldDesignerMessages.ApplyResources(this.btnTaxCode, "btnTaxCode");
				this.btnTaxCode.Name = "btnTaxCode";
				this.btnTaxCode.UseVisualStyleBackColor = true;
				this.btnTaxCode.Click += new System.EventHandler(this.btnTaxCode_Click);
				// 
				// comboInstallation
				// 
				baseOldDesignerMessages.ApplyResources(this.comboInstallation, "comboInstallation");
				this.comboInstallation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
				this.comboInstallation.Name = "comboInstallation";
				this.comboInstallation.SelectedIndexChanged += new System.EventHandler(this.comboInstallation_SelectedIndexChanged);
				// 
				// txtTaxCode
				// 
				baseOldDesignerMessages.ApplyResources(this.txtTaxCode, "txtTaxCode");
				this.txtTaxCode.Name = "txtTaxCode";
				this.txtTaxCode.ReadOnly = true;
				// 
				// txtLeadTime
				// 
				baseOldDesignerMessages.ApplyResources(this.txtLeadTime, "txtLeadTime");
				this.txtLeadTime.Name = "txtLeadTime";
				this.txtLeadTime.ReadOnly = true;
				// 
				// lblLeadTime
				// 
				baseOldDesignerMessages.ApplyResources(this.lblLeadTime, "lblLeadTime");
				this.lblLeadTime.Name = "lblLeadTime";
				// 
				// butCommission
				// 
				baseOldDesignerMessages.ApplyResources(this.butCommission, "butCommission");
				this.butCommission.Name = "butCommission";
				this.butCommission.UseVisualStyleBackColor = true;
				this.butCommission.Click += new System.EventHandler(this.butCommission_Click);
				// 
				// txtPurchaseOrder
				// 
				baseOldDesignerMessages.ApplyResources(this.txtPurchaseOrder, "txtPurchaseOrder");
				this.txtPurchaseOrder.Name = "txtPurchaseOrder";
				this.txtPurchaseOrder.TextChanged += new System.EventHandler(this.ControlIsDirty);
				this.txtPurchaseOrder.Leave += new System.EventHandler(this.txtPurchaseOrder_Leave);
				// 
				// lblTaxCodePercentage
				// 
				baseOldDesignerMessages.ApplyResources(this.lblTaxCodePercentage, "lblTaxCodePercentage");
				this.lblTaxCodePercentage.Name = "lblTaxCodePercentage";
				// 
				// textBoxTaxCodePercentage
				// 
				baseOldDesignerMessages.ApplyResources(this.textBoxTaxCodePercentage, "textBoxTaxCodePercentage");
				this.textBoxTaxCodePercentage.Name = "textBoxTaxCodePercentage";
				this.textBoxTaxCodePercentage.ReadOnly = true;
				// 
				// lblTaxCode
				// 
				baseOldDesignerMessages.ApplyResources(this.lblTaxCode, "lblTaxCode");
				this.lblTaxCode.Name = "lblTaxCode";
				// 
				// comboFOB
				// 
				baseOldDesignerMessages.ApplyResources(this.comboFOB, "comboFOB");
				this.comboFOB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
				this.comboFOB.Name = "comboFOB";
				this.comboFOB.SelectedIndexChanged += new System.EventHandler(this.comboFOB_SelectedIndexChanged);
				// 
				// textCustomDiscount
				// 
				baseOldDesignerMessages.ApplyResources(this.textCustomDiscount, "textCustomDiscount");
				this.textCustomDiscount.Name = "textCustomDiscount";
				// 
				// comboDiscount
				// 
				baseOldDesignerMessages.ApplyResources(this.comboDiscount, "comboDiscount");
				this.comboDiscount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
				this.comboDiscount.Name = "comboDiscount";
				this.comboDiscount.SelectedIndexChanged += new System.EventHandler(this.comboDiscount_SelectedIndexChanged);
				// 
				// comboRush
				// 
				baseOldDesignerMessages.ApplyResources(this.comboRush, "comboRush");
				this.comboRush.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
				this.comboRush.Name = "comboRush";
				this.comboRush.SelectedIndexChanged += new System.EventHandler(this.comboRush_SelectedIndexChanged);
				// 
				// comboBranch
				// 
				baseOldDesignerMessages.ApplyResources(this.comboBranch, "comboBranch");
				this.comboBranch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
				this.comboBranch.Name = "comboBranch";
				this.comboBranch.SelectedIndexChanged += new System.EventHandler(this.comboBranch_SelectedIndexChanged);
				// 
				// textComment
				// 
				baseOldDesignerMessages.ApplyResources(this.textComment, "textComment");
				this.textComment.Name = "textComment";
				this.textComment.Enter += new System.EventHandler(this.textComment_Enter);
				this.textComment.Leave += new System.EventHandler(this.textComment_Leave);
				// 
				// textDropNumber
				// 
				baseOldDesignerMessages.ApplyResources(this.textDropNumber, "textDropNumber");
				this.textDropNumber.Name = "textDropNumber";
				this.textDropNumber.TextChanged += new System.EventHandler(this.ControlIsDirty);
				// 
				// comboSalesTerms
				// 
				baseOldDesignerMessages.ApplyResources(this.comboSalesTerms, "comboSalesTerms");
				this.comboSalesTerms.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
				this.comboSalesTerms.Name = "comboSalesTerms";
				this.comboSalesTerms.SelectedIndexChanged += new System.EventHandler(this.comboSalesTerms_SelectedIndexChanged);
				// 
				// comboSalesPerson
				// 
				baseOldDesignerMessages.ApplyResources(this.comboSalesPerson, "comboSalesPerson");
				this.comboSalesPerson.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
				this.comboSalesPerson.Name = "comboSalesPerson";
				this.comboSalesPerson.SelectedIndexChanged += new System.EventHandler(this.comboSalesPerson_SelectedIndexChanged);
				this.comboSalesPerson.Click += new System.EventHandler(this.comboSalesPerson_Click);
				// 
				// comboShippingZone
				// 
				baseOldDesignerMessages.ApplyResources(this.comboShippingZone, "comboShippingZone");
				this.comboShippingZone.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
				this.comboShippingZone.Name = "comboShippingZone";
				this.comboShippingZone.SelectedIndexChanged += new System.EventHandler(this.comboShippingZone_SelectedIndexChanged);
				// 
				// comShippingMethod
				// 
				baseOldDesignerMessages.ApplyResources(this.comShippingMethod, "comShippingMethod");
				this.comShippingMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
				this.comShippingMethod.DropDownWidth = 144;
				this.comShippingMethod.Name = "comShippingMethod";
				this.comShippingMethod.SelectedIndexChanged += new System.EventHandler(this.comboShippingMethod_SelectedIndexChanged);
				// 
				// chxCreditHoldOverride
				// 
				baseOldDesignerMessages.ApplyResources(this.chxCreditHoldOverride, "chxCreditHoldOverride");
				this.chxCreditHoldOverride.Name = "chxCreditHoldOverride";
				this.chxCreditHoldOverride.CheckStateChanged += new System.EventHandler(this.chxCreditHoldOverride_CheckStateChanged);
				// 
				// lblCreditHoldOverride
				// 
				baseOldDesignerMessages.ApplyResources(this.lblCreditHoldOverride, "lblCreditHoldOverride");
				this.lblCreditHoldOverride.Name = "lblCreditHoldOverride";
				// 
				// lblCompletionDate
				// 
				baseOldDesignerMessages.ApplyResources(this.lblCompletionDate, "lblCompletionDate");
				this.lblCompletionDate.Name = "lblCompletionDate";
				// 
				// lblShipDate
				// 
				baseOldDesignerMessages.ApplyResources(this.lblShipDate, "lblShipDate");
				this.lblShipDate.Name = "lblShipDate";
				// 
				// lblLoadDate
				// 
				baseOldDesignerMessages.ApplyResources(this.lblLoadDate, "lblLoadDate");
				this.lblLoadDate.Name = "lblLoadDate";
				// 
				// lblFOB
				// 
				baseOldDesignerMessages.ApplyResources(this.lblFOB, "lblFOB");
				this.lblFOB.Name = "lblFOB";
				// 
				// lblDiscountCustom
				// 
				baseOldDesignerMessages.ApplyResources(this.lblDiscountCustom, "lblDiscountCustom");
				this.lblDiscountCustom.Name = "lblDiscountCustom";
				// 
				// lblDiscount
				// 
				baseOldDesignerMessages.ApplyResources(this.lblDiscount, "lblDiscount");
				this.lblDiscount.Name = "lblDiscount";
				// 
				// lblRush
				// 
				baseOldDesignerMessages.ApplyResources(this.lblRush, "lblRush");
				this.lblRush.Name = "lblRush";
				// 
				// lblBranch
				// 
				baseOldDesignerMessages.ApplyResources(this.lblBranch, "lblBranch");
				this.lblBranch.Name = "lblBranch";
				// 
				// lblComment
				// 
				baseOldDesignerMessages.ApplyResources(this.lblComment, "lblComment");
				this.lblComment.Name = "lblComment";
				// 
				// lblDropNumber
				// 
				baseOldDesignerMessages.ApplyResources(this.lblDropNumber, "lblDropNumber");
				this.lblDropNumber.Name = "lblDropNumber";
				// 
				// lblSalesTerms
				// 
				baseOldDesignerMessages.ApplyResources(this.lblSalesTerms, "lblSalesTerms");
				this.lblSalesTerms.Name = "lblSalesTerms";
				// 
				// lblSalesPerson
				// 
				baseOldDesignerMessages.ApplyResources(this.lblSalesPerson, "lblSalesPerson");
				this.lblSalesPerson.Name = "lblSalesPerson";
				// 
				// lblShippingZone
				// 
				baseOldDesignerMessages.ApplyResources(this.lblShippingZone, "lblShippingZone");
				this.lblShippingZone.Name = "lblShippingZone";
				// 
				// lblPurchaseOrder
				// 
				baseOldDesignerMessages.ApplyResources(this.lblPurchaseOrder, "lblPurchaseOrder");
				this.lblPurchaseOrder.Name = "lblPurchaseOrder";
				// 
				// lblDateRequested
				// 
				baseOldDesignerMessages.ApplyResources(this.lblDateRequested, "lblDateRequested");
				this.lblDateRequested.Name = "lblDateRequested";
				// 
				// lblShippingMethod
				// 
				baseOldDesignerMessages.ApplyResources(this.lblShippingMethod, "lblShippingMethod");
				this.lblShippingMethod.Name = "lblShippingMethod";
				// 
				// panelSoldTo
				// 
				this.panelSoldTo.Controls.Add(this.QuoteDataControl1);
				baseOldDesignerMessages.ApplyResources(this.panelSoldTo, "panelSoldTo");
				this.panelSoldTo.Name = "panelSoldTo";
				// 
				// panelCustomControl
				// 
				baseOldDesignerMessages.ApplyResources(this.panelCustomControl, "panelCustomControl");
				this.panelCustomControl.Name = "panelCustomControl";
				// 
				// QuoteDataControl1
				// 
				this.QuoteDataControl1.BackColor = System.Drawing.SystemColors.Control;
				baseOldDesignerMessages.ApplyResources(this.QuoteDataControl1, "QuoteDataControl1");
				this.QuoteDataControl1.Name = "QuoteDataControl1";
				// 
				// edpQuoteEffectiveDateHost
				// 
				baseOldDesignerMessages.ApplyResources(this.edpQuoteEffectiveDateHost, "edpQuoteEffectiveDateHost");
				this.edpQuoteEffectiveDateHost.Name = "edpQuoteEffectiveDateHost";
				this.edpQuoteEffectiveDateHost.Child = this.dpQuoteEffectiveDate;
				// 
				// dtpRetentionBillDate
				// 
				baseOldDesignerMessages.ApplyResources(this.dtpRetentionBillDate, "dtpRetentionBillDate");
				this.dtpRetentionBillDate.LockExcludedDays = true;
				this.dtpRetentionBillDate.Name = "dtpRetentionBillDate";
				this.dtpRetentionBillDate.Value = new System.DateTime(2002, 7, 11, 0, 0, 0, 0);
				// 
				// dtExpandable
				// 
				baseOldDesignerMessages.ApplyResources(this.dtExpandable, "dtExpandable");
				this.dtExpandable.LockExcludedDays = true;
				this.dtExpandable.Name = "dtExpandable";
				this.dtExpandable.Value = new System.DateTime(2002, 7, 11, 0, 0, 0, 0);
				// 
				// dtSiteMeasureDate
				// 
				baseOldDesignerMessages.ApplyResources(this.dtSiteMeasureDate, "dtSiteMeasureDate");
				this.dtSiteMeasureDate.LockExcludedDays = true;
				this.dtSiteMeasureDate.Name = "dtSiteMeasureDate";
				this.dtSiteMeasureDate.Value = new System.DateTime(2002, 7, 11, 0, 0, 0, 0);
				this.dtSiteMeasureDate.DateChanged += new System.EventHandler(this.ControlIsDirty);
				// 
				// dtShipDate
				// 
				baseOldDesignerMessages.ApplyResources(this.dtShipDate, "dtShipDate");
				this.dtShipDate.LockExcludedDays = true;
				this.dtShipDate.Name = "dtShipDate";
				this.dtShipDate.Value = new System.DateTime(2002, 7, 11, 0, 0, 0, 0);
				this.dtShipDate.DateChanged += new System.EventHandler(this.OnShipDateChanged);
				this.dtShipDate.Click += new System.EventHandler(this.OnShipDateClick);
				// 
				// dtLoadDate
				// 
				baseOldDesignerMessages.ApplyResources(this.dtLoadDate, "dtLoadDate");
				this.dtLoadDate.LockExcludedDays = true;
				this.dtLoadDate.Name = "dtLoadDate";
				this.dtLoadDate.Value = new System.DateTime(2002, 7, 11, 0, 0, 0, 0);
				this.dtLoadDate.DateChanged += new System.EventHandler(this.ControlIsDirty);
				// 
				// dtCompletionDate
				// 
				baseOldDesignerMessages.ApplyResources(this.dtCompletionDate, "dtCompletionDate");
				this.dtCompletionDate.LockExcludedDays = true;
				this.dtCompletionDate.Name = "dtCompletionDate";
				this.dtCompletionDate.Value = new System.DateTime(2002, 7, 11, 0, 0, 0, 0);
				this.dtCompletionDate.DateChanged += new System.EventHandler(this.ControlIsDirty);
				// 
				// dtNeededBy
				// 
				baseOldDesignerMessages.ApplyResources(this.dtNeededBy, "dtNeededBy");
				this.dtNeededBy.LockExcludedDays = true;
				this.dtNeededBy.Name = "dtNeededBy";
				this.dtNeededBy.Value = new System.DateTime(2002, 7, 11, 0, 0, 0, 0);
				this.dtNeededBy.DateChanged += new System.EventHandler(this.dtNeededBy_ValueChanged);
				// 
				// baseMainControl
				// 
				baseOldDesignerMessages.ApplyResources(this, "$this");
				this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
				this.Controls.Add(this.panelCustomControl);
				this.Controls.Add(this.panelSoldTo);
				this.Controls.Add(this.panelMain);
				this.Name = "baseMainControl";
				this.Paint += new System.Windows.Forms.PaintEventHandler(this.baseMainControl_Paint);
				this.Resize += new System.EventHandler(this.baseMainControl_Resize);
				this.panelMain.ResumeLayout(false);
				this.panelMain.PerformLayout();
				this.panelSoldTo.ResumeLayout(false);
				this.ResumeLayout(false);

			}
			#endregion

			private void comboOrderType_SelectedIndexChanged(object sender, System.EventArgs e)
			{
				ControlIsDirty(sender, e);
				AfterFieldValueChange((System.Windows.Forms.Control)sender);
			}
		private void baseMainControl_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
		{
			if (edpQuoteEffectiveDateHost.Visible)
			{
				System.Windows.Media.SolidColorBrush brush =
					new System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(edpQuoteEffectiveDateHost.BackColor.R, edpQuoteEffectiveDateHost.BackColor.G, edpQuoteEffectiveDateHost.BackColor.B));
				this.dpQuoteEffectiveDate.Background = brush;
			}
		}

				public partial class SiteMeasurementStatus
				{
					public int ID;
				}
			}
		}
