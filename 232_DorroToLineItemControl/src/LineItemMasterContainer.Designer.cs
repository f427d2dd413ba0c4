using System.ComponentModel;

namespace DorroTo.LineItemControl
{
    partial class LineItemMasterContainer
    {

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            components = new Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LineItemMasterContainer));
            this.m_sptHorizontal = new System.Windows.Forms.Splitter();
            this.m_pnlSummary = new System.Windows.Forms.Panel();
            this.m_pnlSummary1Fill = new System.Windows.Forms.Panel();
            this.m_pnlSummary2Fill = new System.Windows.Forms.Panel();
            this.m_pnlSummary3Fill = new System.Windows.Forms.Panel();
            this.m_pnlSummary4 = new System.Windows.Forms.Panel();
            this.pnlCalculateCost = new System.Windows.Forms.Panel();
            this.btnCalculateCost = new System.Windows.Forms.Button();
            this.pnlCashDeposit = new System.Windows.Forms.Panel();
            this.btnCashDeposit = new System.Windows.Forms.Button();
            this.gbxPaymentInfo = new System.Windows.Forms.GroupBox();
            this.btnPayments = new System.Windows.Forms.Button();
            this.lblBalanceDue = new System.Windows.Forms.Label();
            this.txtTotalPricePayments = new System.Windows.Forms.TextBox();
            this.txtBalanceDue = new System.Windows.Forms.TextBox();
            this.lblTotalPricePayments = new System.Windows.Forms.Label();
            this.lblTotalPayments = new System.Windows.Forms.Label();
            this.txtTotalPayments = new System.Windows.Forms.TextBox();
            this.m_pnlSummary3 = new System.Windows.Forms.Panel();
            this.gbxDealer = new System.Windows.Forms.GroupBox();
            this.panel5 = new System.Windows.Forms.Panel();
            this.lblTotalDlrTax2 = new System.Windows.Forms.Label();
            this.txtTotalDlrTax2 = new System.Windows.Forms.TextBox();
            this.panel4 = new System.Windows.Forms.Panel();
            this.txtTotalDlrTax1 = new System.Windows.Forms.TextBox();
            this.lblTotalDlrTax = new System.Windows.Forms.Label();
            this.pnlTotalMisc = new System.Windows.Forms.Panel();
            this.lblTotalDlrMiscl = new System.Windows.Forms.Label();
            this.txtTotalDlrMiscl = new System.Windows.Forms.TextBox();
            this.pnlTotalHandling = new System.Windows.Forms.Panel();
            this.txtTotalDlrH = new System.Windows.Forms.TextBox();
            this.lblTotalDlrHanding = new System.Windows.Forms.Label();
            this.pnlTotalFreight = new System.Windows.Forms.Panel();
            this.txtTotalDlrSH = new System.Windows.Forms.TextBox();
            this.lblTotalDlrSH = new System.Windows.Forms.Label();
            this.m_pnlSummary2 = new System.Windows.Forms.Panel();
            this.gbxSurtax = new System.Windows.Forms.GroupBox();
            this.textBoxSurtaxLimit = new System.Windows.Forms.TextBox();
            this.textBoxSurtaxAmt = new System.Windows.Forms.TextBox();
            this.lblSurtaxLimit = new System.Windows.Forms.Label();
            this.lblSurtaxAmt = new System.Windows.Forms.Label();
            this.gbxCustomer = new System.Windows.Forms.GroupBox();
            this.pnlCustomerTotalTax = new System.Windows.Forms.Panel();
            this.lblTotalSalesTax = new System.Windows.Forms.Label();
            this.txtTotalSalesTax = new System.Windows.Forms.TextBox();
            this.pnlCustomerTotalLabor = new System.Windows.Forms.Panel();
            this.lblTotalLabor = new System.Windows.Forms.Label();
            this.txtTotalLabor = new System.Windows.Forms.TextBox();
            this.pnlCustomerTotalFreight = new System.Windows.Forms.Panel();
            this.txtTotalFreight = new System.Windows.Forms.TextBox();
            this.lblTotalFreight = new System.Windows.Forms.Label();
            this.m_pnlSummary1 = new System.Windows.Forms.Panel();
            this.gbxTotalPrice = new System.Windows.Forms.GroupBox();
            this.pnlTotalPrice = new System.Windows.Forms.Panel();
            this.lblTotalListPrice = new System.Windows.Forms.Label();
            this.txtTotalManufacturerPrice = new System.Windows.Forms.TextBox();
            this.txtTotalListPrice = new System.Windows.Forms.TextBox();
            this.lblTotalManufacturerPrice = new System.Windows.Forms.Label();
            this.pnlTotalDealerPrice = new System.Windows.Forms.Panel();
            this.btnTotalDealerPrice = new System.Windows.Forms.Button();
            this.txtTotalDealerPrice = new System.Windows.Forms.TextBox();
            this.lblTotalDealerPrice = new System.Windows.Forms.Label();
            this.panelDealerQuoteDiscounts = new System.Windows.Forms.Panel();
            this.buttonDealerQuoteDiscounts = new System.Windows.Forms.Button();
            this.textBoxDealerQuoteDiscounts = new System.Windows.Forms.TextBox();
            this.labelDealerQuoteDiscounts = new System.Windows.Forms.Label();
            this.pnlSubTotalDealerPrice = new System.Windows.Forms.Panel();
            this.txtSubTotalDealerPrice = new System.Windows.Forms.TextBox();
            this.pcxShowHideTotalDlrPrice = new System.Windows.Forms.PictureBox();
            this.lblSubTotalDealerPrice = new System.Windows.Forms.Label();
            this.pnlTotalCustomerPrice = new System.Windows.Forms.Panel();
            this.txtTotalCustomerPrice = new System.Windows.Forms.TextBox();
            this.btnTotalCustomerPrice = new System.Windows.Forms.Button();
            this.lblTotalCustomerPrice = new System.Windows.Forms.Label();
            this.panelCustomerQuoteDiscounts = new System.Windows.Forms.Panel();
            this.buttonCustomerQuoteDiscounts = new System.Windows.Forms.Button();
            this.textBoxCustomerQuoteDiscounts = new System.Windows.Forms.TextBox();
            this.labelCustomerQuoteDiscounts = new System.Windows.Forms.Label();
            this.pnlSubTotalCustomerPrice = new System.Windows.Forms.Panel();
            this.txtSubTotalCustomerPrice = new System.Windows.Forms.TextBox();
            this.lblSubTotalCustomerPrice = new System.Windows.Forms.Label();
            this.pnlSubTotals = new System.Windows.Forms.Panel();
            this.gbSelectedQtys = new System.Windows.Forms.GroupBox();
            this.lblAttributePricingWarning = new System.Windows.Forms.Label();
            this.pnlExtendedSubQty = new System.Windows.Forms.Panel();
            this.txtSubQty = new System.Windows.Forms.TextBox();
            this.lblSelectedSubQtyName = new System.Windows.Forms.Label();
            this.pnlExtendedSelectedOfTotal = new System.Windows.Forms.Panel();
            this.txtSubQtyOfTotalQty = new System.Windows.Forms.TextBox();
            this.lblSelectedSubQtyOfTotalName = new System.Windows.Forms.Label();
            this.gbCustomerSubTotals = new System.Windows.Forms.GroupBox();
            this.pnlCustomerSubTotalTax = new System.Windows.Forms.Panel();
            this.lblCustSubTotalSalesTax = new System.Windows.Forms.Label();
            this.txtTotalTaxSubCust = new System.Windows.Forms.TextBox();
            this.pnlCustomerSubTotalLabor = new System.Windows.Forms.Panel();
            this.lblCustSubTotalLabor = new System.Windows.Forms.Label();
            this.txtTotalLaborSubCust = new System.Windows.Forms.TextBox();
            this.pnlCustomerSubTotalFreight = new System.Windows.Forms.Panel();
            this.txtTotalFreightSubCust = new System.Windows.Forms.TextBox();
            this.lblSubCustTotalFreight = new System.Windows.Forms.Label();
            this.gbSubtotalsTotals = new System.Windows.Forms.GroupBox();
            this.pnlSubTotalPrice = new System.Windows.Forms.Panel();
            this.lblSubTotalListPrice = new System.Windows.Forms.Label();
            this.txtSubTotalManufacturerPrice = new System.Windows.Forms.TextBox();
            this.textBox7 = new System.Windows.Forms.TextBox();
            this.pnlSubSubTotalDealerPrice = new System.Windows.Forms.Panel();
            this.txtSubSubTotalDealerPrice = new System.Windows.Forms.TextBox();
            this.lblSubSubTotalDealerPrice = new System.Windows.Forms.Label();
            this.pnlSubSubTotalCustomerPrice = new System.Windows.Forms.Panel();
            this.txtSubSubTotalCustomerPrice = new System.Windows.Forms.TextBox();
            this.lblSubSubTotalCustomerPrice = new System.Windows.Forms.Label();
            this.pnlExpander = new System.Windows.Forms.Panel();
            this.pnlCustomRegion = new System.Windows.Forms.Panel();
            this.pnlCustomButton = new System.Windows.Forms.Panel();
            this.btnCustom = new System.Windows.Forms.Button();
            this.imageListHidePricing = new System.Windows.Forms.ImageList(this.components);
            this.panelExtraLineItemData = new System.Windows.Forms.Panel();
            this.buttonHideCustomControls = new System.Windows.Forms.Button();
            this.pnlTotalGuestPrice = new System.Windows.Forms.Panel();
            this.txtTotalGuestPrice = new System.Windows.Forms.TextBox();
            this.lblTotalGuestPrice = new System.Windows.Forms.Label();
            this.txtPromotionalDiscountAmount = new System.Windows.Forms.TextBox();
            this.lblPromotionalDiscountAmount = new System.Windows.Forms.Label();
            this.panelLineItemPriceOptions = new System.Windows.Forms.Panel();
            this.buttonLineItemPriceOptions = new System.Windows.Forms.Button();
            this.contextMenuStripLineItemPriceOptions = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.hideManufacturerPriceToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.hideDealerPriceToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.hideCustomerPriceToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.hideListPriceToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.panelLineItemChildren = new System.Windows.Forms.Panel();
            this.buttonLineItemChildren = new System.Windows.Forms.Button();
            this.panelLineItemView = new System.Windows.Forms.Panel();
            this.buttonLineItemView = new System.Windows.Forms.Button();
            this.panelTogglePricing = new System.Windows.Forms.Panel();
            this.btnHidePricingSummary = new System.Windows.Forms.Button();
            this.panelMain = new System.Windows.Forms.Panel();
            this.panelLineItemHost = new System.Windows.Forms.Panel();
            this.wpfLineItemControl1 = new WPFLineItemControl();
            this.pricingWorksheetControl = new PricingWorksheetControl();
            this.panelTopButtons = new System.Windows.Forms.Panel();
            this.radioButtonPurchaseView = new System.Windows.Forms.RadioButton();
            this.radioButtonQuoteView = new System.Windows.Forms.RadioButton();
            this.pnlPricingWorksheet = new System.Windows.Forms.Panel();
            this.panelQuoteMessages = new System.Windows.Forms.Panel();
            this.lblQuoteMessageWarning = new System.Windows.Forms.Label();
            this.toolTipLineItemControl = new System.Windows.Forms.ToolTip(this.components);
            this.m_pnlSummary.SuspendLayout();
            this.m_pnlSummary1Fill.SuspendLayout();
            this.m_pnlSummary2Fill.SuspendLayout();
            this.m_pnlSummary3Fill.SuspendLayout();
            this.m_pnlSummary4.SuspendLayout();
            this.pnlCalculateCost.SuspendLayout();
            this.pnlCashDeposit.SuspendLayout();
            this.gbxPaymentInfo.SuspendLayout();
            this.m_pnlSummary3.SuspendLayout();
            this.gbxDealer.SuspendLayout();
            this.panel5.SuspendLayout();
            this.panel4.SuspendLayout();
            this.pnlTotalMisc.SuspendLayout();
            this.pnlTotalHandling.SuspendLayout();
            this.pnlTotalFreight.SuspendLayout();
            this.m_pnlSummary2.SuspendLayout();
            this.gbxSurtax.SuspendLayout();
            this.gbxCustomer.SuspendLayout();
            this.pnlCustomerTotalTax.SuspendLayout();
            this.pnlCustomerTotalLabor.SuspendLayout();
            this.pnlCustomerTotalFreight.SuspendLayout();
            this.m_pnlSummary1.SuspendLayout();
            this.gbxTotalPrice.SuspendLayout();
            this.pnlTotalPrice.SuspendLayout();
            this.pnlTotalDealerPrice.SuspendLayout();
            this.panelDealerQuoteDiscounts.SuspendLayout();
            this.pnlSubTotalDealerPrice.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pcxShowHideTotalDlrPrice)).BeginInit();
            this.pnlTotalCustomerPrice.SuspendLayout();
            this.panelCustomerQuoteDiscounts.SuspendLayout();
            this.pnlSubTotalCustomerPrice.SuspendLayout();
            this.pnlSubTotals.SuspendLayout();
            this.gbSelectedQtys.SuspendLayout();
            this.pnlExtendedSubQty.SuspendLayout();
            this.pnlExtendedSelectedOfTotal.SuspendLayout();
            this.gbCustomerSubTotals.SuspendLayout();
            this.pnlCustomerSubTotalTax.SuspendLayout();
            this.pnlCustomerSubTotalLabor.SuspendLayout();
            this.pnlCustomerSubTotalFreight.SuspendLayout();
            this.gbSubtotalsTotals.SuspendLayout();
            this.pnlSubTotalPrice.SuspendLayout();
            this.pnlSubSubTotalDealerPrice.SuspendLayout();
            this.pnlSubSubTotalCustomerPrice.SuspendLayout();
            this.pnlExpander.SuspendLayout();
            this.pnlCustomButton.SuspendLayout();
            this.panelExtraLineItemData.SuspendLayout();
            this.pnlTotalGuestPrice.SuspendLayout();
            this.panelLineItemPriceOptions.SuspendLayout();
            this.contextMenuStripLineItemPriceOptions.SuspendLayout();
            this.panelLineItemChildren.SuspendLayout();
            this.panelLineItemView.SuspendLayout();
            this.panelTogglePricing.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.panelLineItemHost.SuspendLayout();
            this.panelTopButtons.SuspendLayout();
            this.panelQuoteMessages.SuspendLayout();
            this.SuspendLayout();
            // 
            // m_sptHorizontal
            // 
            resources.ApplyResources(this.m_sptHorizontal, "m_sptHorizontal");
            this.m_sptHorizontal.Name = "m_sptHorizontal";
            this.m_sptHorizontal.TabStop = false;
            // 
            // m_pnlSummary
            // 
            this.m_pnlSummary.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.m_pnlSummary.Controls.Add(this.m_pnlSummary1Fill);
            this.m_pnlSummary.Controls.Add(this.m_pnlSummary1);
            this.m_pnlSummary.Controls.Add(this.pnlSubTotals);
            resources.ApplyResources(this.m_pnlSummary, "m_pnlSummary");
            this.m_pnlSummary.Name = "m_pnlSummary";
            // 
            // m_pnlSummary1Fill
            // 
            this.m_pnlSummary1Fill.Controls.Add(this.m_pnlSummary2Fill);
            this.m_pnlSummary1Fill.Controls.Add(this.m_pnlSummary2);
            resources.ApplyResources(this.m_pnlSummary1Fill, "m_pnlSummary1Fill");
            this.m_pnlSummary1Fill.Name = "m_pnlSummary1Fill";
            // 
            // m_pnlSummary2Fill
            // 
            this.m_pnlSummary2Fill.Controls.Add(this.m_pnlSummary3Fill);
            this.m_pnlSummary2Fill.Controls.Add(this.m_pnlSummary3);
            resources.ApplyResources(this.m_pnlSummary2Fill, "m_pnlSummary2Fill");
            this.m_pnlSummary2Fill.Name = "m_pnlSummary2Fill";
            // 
            // m_pnlSummary3Fill
            // 
            this.m_pnlSummary3Fill.Controls.Add(this.m_pnlSummary4);
            resources.ApplyResources(this.m_pnlSummary3Fill, "m_pnlSummary3Fill");
            this.m_pnlSummary3Fill.Name = "m_pnlSummary3Fill";
            // 
            // m_pnlSummary4
            // 
            this.m_pnlSummary4.Controls.Add(this.pnlCalculateCost);
            this.m_pnlSummary4.Controls.Add(this.pnlCashDeposit);
            this.m_pnlSummary4.Controls.Add(this.gbxPaymentInfo);
            resources.ApplyResources(this.m_pnlSummary4, "m_pnlSummary4");
            this.m_pnlSummary4.Name = "m_pnlSummary4";
            // 
            // pnlCalculateCost
            // 
            this.pnlCalculateCost.Controls.Add(this.btnCalculateCost);
            resources.ApplyResources(this.pnlCalculateCost, "pnlCalculateCost");
            this.pnlCalculateCost.Name = "pnlCalculateCost";
            // 
            // btnCalculateCost
            // 
            resources.ApplyResources(this.btnCalculateCost, "btnCalculateCost");
            this.btnCalculateCost.BackColor = System.Drawing.Color.Green;
            this.btnCalculateCost.Name = "btnCalculateCost";
            this.btnCalculateCost.UseVisualStyleBackColor = false;
            this.btnCalculateCost.Click += new System.EventHandler(this.OnClick_CalculateCost);
            // 
            // pnlCashDeposit
            // 
            this.pnlCashDeposit.Controls.Add(this.btnCashDeposit);
            resources.ApplyResources(this.pnlCashDeposit, "pnlCashDeposit");
            this.pnlCashDeposit.Name = "pnlCashDeposit";
            // 
            // btnCashDeposit
            // 
            resources.ApplyResources(this.btnCashDeposit, "btnCashDeposit");
            this.btnCashDeposit.BackColor = System.Drawing.Color.Green;
            this.btnCashDeposit.Name = "btnCashDeposit";
            this.btnCashDeposit.UseVisualStyleBackColor = false;
            this.btnCashDeposit.Click += new System.EventHandler(this.OnClick_CashDeposit);
            // 
            // gbxPaymentInfo
            // 
            this.gbxPaymentInfo.Controls.Add(this.btnPayments);
            this.gbxPaymentInfo.Controls.Add(this.lblBalanceDue);
            this.gbxPaymentInfo.Controls.Add(this.txtTotalPricePayments);
            this.gbxPaymentInfo.Controls.Add(this.txtBalanceDue);
            this.gbxPaymentInfo.Controls.Add(this.lblTotalPricePayments);
            this.gbxPaymentInfo.Controls.Add(this.lblTotalPayments);
            this.gbxPaymentInfo.Controls.Add(this.txtTotalPayments);
            resources.ApplyResources(this.gbxPaymentInfo, "gbxPaymentInfo");
            this.gbxPaymentInfo.Name = "gbxPaymentInfo";
            this.gbxPaymentInfo.TabStop = false;
            // 
            // btnPayments
            // 
            resources.ApplyResources(this.btnPayments, "btnPayments");
            this.btnPayments.BackColor = System.Drawing.Color.Green;
            this.btnPayments.Name = "btnPayments";
            this.btnPayments.UseVisualStyleBackColor = false;
            this.btnPayments.Click += new System.EventHandler(this.OnClick_CashDeposit);
            // 
            // lblBalanceDue
            // 
            resources.ApplyResources(this.lblBalanceDue, "lblBalanceDue");
            this.lblBalanceDue.Name = "lblBalanceDue";
            // 
            // txtTotalPricePayments
            // 
            resources.ApplyResources(this.txtTotalPricePayments, "txtTotalPricePayments");
            this.txtTotalPricePayments.Name = "txtTotalPricePayments";
            this.txtTotalPricePayments.ReadOnly = true;
            // 
            // txtBalanceDue
            // 
            resources.ApplyResources(this.txtBalanceDue, "txtBalanceDue");
            this.txtBalanceDue.Name = "txtBalanceDue";
            this.txtBalanceDue.ReadOnly = true;
            // 
            // lblTotalPricePayments
            // 
            resources.ApplyResources(this.lblTotalPricePayments, "lblTotalPricePayments");
            this.lblTotalPricePayments.Name = "lblTotalPricePayments";
            // 
            // lblTotalPayments
            // 
            resources.ApplyResources(this.lblTotalPayments, "lblTotalPayments");
            this.lblTotalPayments.Name = "lblTotalPayments";
            // 
            // txtTotalPayments
            // 
            resources.ApplyResources(this.txtTotalPayments, "txtTotalPayments");
            this.txtTotalPayments.Name = "txtTotalPayments";
            this.txtTotalPayments.ReadOnly = true;
            // 
            // m_pnlSummary3
            // 
            this.m_pnlSummary3.Controls.Add(this.gbxDealer);
            resources.ApplyResources(this.m_pnlSummary3, "m_pnlSummary3");
            this.m_pnlSummary3.Name = "m_pnlSummary3";
            // 
            // gbxDealer
            // 
            resources.ApplyResources(this.gbxDealer, "gbxDealer");
            this.gbxDealer.Controls.Add(this.panel5);
            this.gbxDealer.Controls.Add(this.panel4);
            this.gbxDealer.Controls.Add(this.pnlTotalMisc);
            this.gbxDealer.Controls.Add(this.pnlTotalHandling);
            this.gbxDealer.Controls.Add(this.pnlTotalFreight);
            this.gbxDealer.Name = "gbxDealer";
            this.gbxDealer.TabStop = false;
            // 
            // panel5
            // 
            this.panel5.Controls.Add(this.lblTotalDlrTax2);
            this.panel5.Controls.Add(this.txtTotalDlrTax2);
            resources.ApplyResources(this.panel5, "panel5");
            this.panel5.Name = "panel5";
            // 
            // lblTotalDlrTax2
            // 
            resources.ApplyResources(this.lblTotalDlrTax2, "lblTotalDlrTax2");
            this.lblTotalDlrTax2.Name = "lblTotalDlrTax2";
            // 
            // txtTotalDlrTax2
            // 
            resources.ApplyResources(this.txtTotalDlrTax2, "txtTotalDlrTax2");
            this.txtTotalDlrTax2.Name = "txtTotalDlrTax2";
            this.txtTotalDlrTax2.ReadOnly = true;
            this.txtTotalDlrTax2.Leave += new System.EventHandler(this.OnLeave_UpdateTotalPrices);
            // 
            // panel4
            // 
            this.panel4.Controls.Add(this.txtTotalDlrTax1);
            this.panel4.Controls.Add(this.lblTotalDlrTax);
            resources.ApplyResources(this.panel4, "panel4");
            this.panel4.Name = "panel4";
            // 
            // txtTotalDlrTax1
            // 
            resources.ApplyResources(this.txtTotalDlrTax1, "txtTotalDlrTax1");
            this.txtTotalDlrTax1.Name = "txtTotalDlrTax1";
            this.txtTotalDlrTax1.ReadOnly = true;
            this.txtTotalDlrTax1.Leave += new System.EventHandler(this.OnLeave_UpdateTotalPrices);
            // 
            // lblTotalDlrTax
            // 
            resources.ApplyResources(this.lblTotalDlrTax, "lblTotalDlrTax");
            this.lblTotalDlrTax.Name = "lblTotalDlrTax";
            // 
            // pnlTotalMisc
            // 
            this.pnlTotalMisc.Controls.Add(this.lblTotalDlrMiscl);
            this.pnlTotalMisc.Controls.Add(this.txtTotalDlrMiscl);
            resources.ApplyResources(this.pnlTotalMisc, "pnlTotalMisc");
            this.pnlTotalMisc.Name = "pnlTotalMisc";
            // 
            // lblTotalDlrMiscl
            // 
            resources.ApplyResources(this.lblTotalDlrMiscl, "lblTotalDlrMiscl");
            this.lblTotalDlrMiscl.Name = "lblTotalDlrMiscl";
            // 
            // txtTotalDlrMiscl
            // 
            resources.ApplyResources(this.txtTotalDlrMiscl, "txtTotalDlrMiscl");
            this.txtTotalDlrMiscl.Name = "txtTotalDlrMiscl";
            this.txtTotalDlrMiscl.ReadOnly = true;
            this.txtTotalDlrMiscl.Leave += new System.EventHandler(this.OnLeave_UpdateTotalPrices);
            // 
            // pnlTotalHandling
            // 
            this.pnlTotalHandling.Controls.Add(this.txtTotalDlrH);
            this.pnlTotalHandling.Controls.Add(this.lblTotalDlrHanding);
            resources.ApplyResources(this.pnlTotalHandling, "pnlTotalHandling");
            this.pnlTotalHandling.Name = "pnlTotalHandling";
            // 
            // txtTotalDlrH
            // 
            resources.ApplyResources(this.txtTotalDlrH, "txtTotalDlrH");
            this.txtTotalDlrH.Name = "txtTotalDlrH";
            this.txtTotalDlrH.ReadOnly = true;
            this.txtTotalDlrH.Leave += new System.EventHandler(this.OnLeave_UpdateTotalPrices);
            // 
            // lblTotalDlrHanding
            // 
            resources.ApplyResources(this.lblTotalDlrHanding, "lblTotalDlrHanding");
            this.lblTotalDlrHanding.Name = "lblTotalDlrHanding";
            // 
            // pnlTotalFreight
            // 
            this.pnlTotalFreight.Controls.Add(this.txtTotalDlrSH);
            this.pnlTotalFreight.Controls.Add(this.lblTotalDlrSH);
            resources.ApplyResources(this.pnlTotalFreight, "pnlTotalFreight");
            this.pnlTotalFreight.Name = "pnlTotalFreight";
            // 
            // txtTotalDlrSH
            // 
            resources.ApplyResources(this.txtTotalDlrSH, "txtTotalDlrSH");
            this.txtTotalDlrSH.Name = "txtTotalDlrSH";
            this.txtTotalDlrSH.ReadOnly = true;
            this.txtTotalDlrSH.Leave += new System.EventHandler(this.OnLeave_UpdateTotalPrices);
            // 
            // lblTotalDlrSH
            // 
            resources.ApplyResources(this.lblTotalDlrSH, "lblTotalDlrSH");
            this.lblTotalDlrSH.Name = "lblTotalDlrSH";
            // 
            // m_pnlSummary2
            // 
            this.m_pnlSummary2.Controls.Add(this.gbxSurtax);
            this.m_pnlSummary2.Controls.Add(this.gbxCustomer);
            resources.ApplyResources(this.m_pnlSummary2, "m_pnlSummary2");
            this.m_pnlSummary2.Name = "m_pnlSummary2";
            // 
            // gbxSurtax
            // 
            this.gbxSurtax.Controls.Add(this.textBoxSurtaxLimit);
            this.gbxSurtax.Controls.Add(this.textBoxSurtaxAmt);
            this.gbxSurtax.Controls.Add(this.lblSurtaxLimit);
            this.gbxSurtax.Controls.Add(this.lblSurtaxAmt);
            resources.ApplyResources(this.gbxSurtax, "gbxSurtax");
            this.gbxSurtax.Name = "gbxSurtax";
            this.gbxSurtax.TabStop = false;
            // 
            // textBoxSurtaxLimit
            // 
            resources.ApplyResources(this.textBoxSurtaxLimit, "textBoxSurtaxLimit");
            this.textBoxSurtaxLimit.Name = "textBoxSurtaxLimit";
            this.textBoxSurtaxLimit.ReadOnly = true;
            // 
            // textBoxSurtaxAmt
            // 
            resources.ApplyResources(this.textBoxSurtaxAmt, "textBoxSurtaxAmt");
            this.textBoxSurtaxAmt.Name = "textBoxSurtaxAmt";
            this.textBoxSurtaxAmt.ReadOnly = true;
            // 
            // lblSurtaxLimit
            // 
            resources.ApplyResources(this.lblSurtaxLimit, "lblSurtaxLimit");
            this.lblSurtaxLimit.Name = "lblSurtaxLimit";
            // 
            // lblSurtaxAmt
            // 
            resources.ApplyResources(this.lblSurtaxAmt, "lblSurtaxAmt");
            this.lblSurtaxAmt.Name = "lblSurtaxAmt";
            // 
            // gbxCustomer
            // 
            this.gbxCustomer.Controls.Add(this.pnlCustomerTotalTax);
            this.gbxCustomer.Controls.Add(this.pnlCustomerTotalLabor);
            this.gbxCustomer.Controls.Add(this.pnlCustomerTotalFreight);
            resources.ApplyResources(this.gbxCustomer, "gbxCustomer");
            this.gbxCustomer.Name = "gbxCustomer";
            this.gbxCustomer.TabStop = false;
            // 
            // pnlCustomerTotalTax
            // 
            this.pnlCustomerTotalTax.Controls.Add(this.lblTotalSalesTax);
            this.pnlCustomerTotalTax.Controls.Add(this.txtTotalSalesTax);
            resources.ApplyResources(this.pnlCustomerTotalTax, "pnlCustomerTotalTax");
            this.pnlCustomerTotalTax.Name = "pnlCustomerTotalTax";
            // 
            // lblTotalSalesTax
            // 
            resources.ApplyResources(this.lblTotalSalesTax, "lblTotalSalesTax");
            this.lblTotalSalesTax.Name = "lblTotalSalesTax";
            // 
            // txtTotalSalesTax
            // 
            resources.ApplyResources(this.txtTotalSalesTax, "txtTotalSalesTax");
            this.txtTotalSalesTax.Name = "txtTotalSalesTax";
            this.txtTotalSalesTax.ReadOnly = true;
            // 
            // pnlCustomerTotalLabor
            // 
            this.pnlCustomerTotalLabor.Controls.Add(this.lblTotalLabor);
            this.pnlCustomerTotalLabor.Controls.Add(this.txtTotalLabor);
            resources.ApplyResources(this.pnlCustomerTotalLabor, "pnlCustomerTotalLabor");
            this.pnlCustomerTotalLabor.Name = "pnlCustomerTotalLabor";
            // 
            // lblTotalLabor
            // 
            resources.ApplyResources(this.lblTotalLabor, "lblTotalLabor");
            this.lblTotalLabor.Name = "lblTotalLabor";
            // 
            // txtTotalLabor
            // 
            resources.ApplyResources(this.txtTotalLabor, "txtTotalLabor");
            this.txtTotalLabor.Name = "txtTotalLabor";
            this.txtTotalLabor.ReadOnly = true;
            // 
            // pnlCustomerTotalFreight
            // 
            this.pnlCustomerTotalFreight.Controls.Add(this.txtTotalFreight);
            this.pnlCustomerTotalFreight.Controls.Add(this.lblTotalFreight);
            resources.ApplyResources(this.pnlCustomerTotalFreight, "pnlCustomerTotalFreight");
            this.pnlCustomerTotalFreight.Name = "pnlCustomerTotalFreight";
            // 
            // txtTotalFreight
            // 
            resources.ApplyResources(this.txtTotalFreight, "txtTotalFreight");
            this.txtTotalFreight.Name = "txtTotalFreight";
            this.txtTotalFreight.ReadOnly = true;
            // 
            // lblTotalFreight
            // 
            resources.ApplyResources(this.lblTotalFreight, "lblTotalFreight");
            this.lblTotalFreight.Name = "lblTotalFreight";
            // 
            // m_pnlSummary1
            // 
            this.m_pnlSummary1.Controls.Add(this.gbxTotalPrice);
            resources.ApplyResources(this.m_pnlSummary1, "m_pnlSummary1");
            this.m_pnlSummary1.Name = "m_pnlSummary1";
            // 
            // gbxTotalPrice
            // 
            this.gbxTotalPrice.Controls.Add(this.pnlTotalPrice);
            this.gbxTotalPrice.Controls.Add(this.pnlTotalDealerPrice);
            this.gbxTotalPrice.Controls.Add(this.panelDealerQuoteDiscounts);
            this.gbxTotalPrice.Controls.Add(this.pnlSubTotalDealerPrice);
            this.gbxTotalPrice.Controls.Add(this.pnlTotalCustomerPrice);
            this.gbxTotalPrice.Controls.Add(this.panelCustomerQuoteDiscounts);
            this.gbxTotalPrice.Controls.Add(this.pnlSubTotalCustomerPrice);
            resources.ApplyResources(this.gbxTotalPrice, "gbxTotalPrice");
            this.gbxTotalPrice.Name = "gbxTotalPrice";
            this.gbxTotalPrice.TabStop = false;
            // 
            // pnlTotalPrice
            // 
            this.pnlTotalPrice.Controls.Add(this.lblTotalListPrice);
            this.pnlTotalPrice.Controls.Add(this.txtTotalManufacturerPrice);
            this.pnlTotalPrice.Controls.Add(this.txtTotalListPrice);
            this.pnlTotalPrice.Controls.Add(this.lblTotalManufacturerPrice);
            resources.ApplyResources(this.pnlTotalPrice, "pnlTotalPrice");
            this.pnlTotalPrice.Name = "pnlTotalPrice";
            // 
            // lblTotalListPrice
            // 
            resources.ApplyResources(this.lblTotalListPrice, "lblTotalListPrice");
            this.lblTotalListPrice.Name = "lblTotalListPrice";
            // 
            // txtTotalManufacturerPrice
            // 
            resources.ApplyResources(this.txtTotalManufacturerPrice, "txtTotalManufacturerPrice");
            this.txtTotalManufacturerPrice.Name = "txtTotalManufacturerPrice";
            this.txtTotalManufacturerPrice.ReadOnly = true;
            // 
            // txtTotalListPrice
            // 
            resources.ApplyResources(this.txtTotalListPrice, "txtTotalListPrice");
            this.txtTotalListPrice.Name = "txtTotalListPrice";
            this.txtTotalListPrice.ReadOnly = true;
            // 
            // lblTotalManufacturerPrice
            // 
            resources.ApplyResources(this.lblTotalManufacturerPrice, "lblTotalManufacturerPrice");
            this.lblTotalManufacturerPrice.Name = "lblTotalManufacturerPrice";
            // 
            // pnlTotalDealerPrice
            // 
            this.pnlTotalDealerPrice.Controls.Add(this.btnTotalDealerPrice);
            this.pnlTotalDealerPrice.Controls.Add(this.txtTotalDealerPrice);
            this.pnlTotalDealerPrice.Controls.Add(this.lblTotalDealerPrice);
            resources.ApplyResources(this.pnlTotalDealerPrice, "pnlTotalDealerPrice");
            this.pnlTotalDealerPrice.Name = "pnlTotalDealerPrice";
            // 
            // btnTotalDealerPrice
            // 
            resources.ApplyResources(this.btnTotalDealerPrice, "btnTotalDealerPrice");
            this.btnTotalDealerPrice.BackColor = System.Drawing.Color.Green;
            this.btnTotalDealerPrice.Name = "btnTotalDealerPrice";
            this.btnTotalDealerPrice.UseVisualStyleBackColor = false;
            this.btnTotalDealerPrice.Click += new System.EventHandler(this.OnClick_TotalDealerPrice);
            // 
            // txtTotalDealerPrice
            // 
            resources.ApplyResources(this.txtTotalDealerPrice, "txtTotalDealerPrice");
            this.txtTotalDealerPrice.Name = "txtTotalDealerPrice";
            this.txtTotalDealerPrice.ReadOnly = true;
            // 
            // lblTotalDealerPrice
            // 
            resources.ApplyResources(this.lblTotalDealerPrice, "lblTotalDealerPrice");
            this.lblTotalDealerPrice.Name = "lblTotalDealerPrice";
            // 
            // panelDealerQuoteDiscounts
            // 
            this.panelDealerQuoteDiscounts.Controls.Add(this.buttonDealerQuoteDiscounts);
            this.panelDealerQuoteDiscounts.Controls.Add(this.textBoxDealerQuoteDiscounts);
            this.panelDealerQuoteDiscounts.Controls.Add(this.labelDealerQuoteDiscounts);
            resources.ApplyResources(this.panelDealerQuoteDiscounts, "panelDealerQuoteDiscounts");
            this.panelDealerQuoteDiscounts.Name = "panelDealerQuoteDiscounts";
            // 
            // buttonDealerQuoteDiscounts
            // 
            resources.ApplyResources(this.buttonDealerQuoteDiscounts, "buttonDealerQuoteDiscounts");
            this.buttonDealerQuoteDiscounts.BackColor = System.Drawing.Color.Green;
            this.buttonDealerQuoteDiscounts.Name = "buttonDealerQuoteDiscounts";
            this.buttonDealerQuoteDiscounts.UseVisualStyleBackColor = false;
            this.buttonDealerQuoteDiscounts.Click += new System.EventHandler(this.buttonDealerQuoteDiscounts_Click);
            // 
            // textBoxDealerQuoteDiscounts
            // 
            resources.ApplyResources(this.textBoxDealerQuoteDiscounts, "textBoxDealerQuoteDiscounts");
            this.textBoxDealerQuoteDiscounts.Name = "textBoxDealerQuoteDiscounts";
            this.textBoxDealerQuoteDiscounts.ReadOnly = true;
            // 
            // labelDealerQuoteDiscounts
            // 
            resources.ApplyResources(this.labelDealerQuoteDiscounts, "labelDealerQuoteDiscounts");
            this.labelDealerQuoteDiscounts.Name = "labelDealerQuoteDiscounts";
            // 
            // pnlSubTotalDealerPrice
            // 
            this.pnlSubTotalDealerPrice.Controls.Add(this.txtSubTotalDealerPrice);
            this.pnlSubTotalDealerPrice.Controls.Add(this.pcxShowHideTotalDlrPrice);
            this.pnlSubTotalDealerPrice.Controls.Add(this.lblSubTotalDealerPrice);
            resources.ApplyResources(this.pnlSubTotalDealerPrice, "pnlSubTotalDealerPrice");
            this.pnlSubTotalDealerPrice.Name = "pnlSubTotalDealerPrice";
            // 
            // txtSubTotalDealerPrice
            // 
            resources.ApplyResources(this.txtSubTotalDealerPrice, "txtSubTotalDealerPrice");
            this.txtSubTotalDealerPrice.Name = "txtSubTotalDealerPrice";
            this.txtSubTotalDealerPrice.ReadOnly = true;
            // 
            // pcxShowHideTotalDlrPrice
            // 
            this.pcxShowHideTotalDlrPrice.BackColor = System.Drawing.Color.White;
            resources.ApplyResources(this.pcxShowHideTotalDlrPrice, "pcxShowHideTotalDlrPrice");
            this.pcxShowHideTotalDlrPrice.Name = "pcxShowHideTotalDlrPrice";
            this.pcxShowHideTotalDlrPrice.TabStop = false;
            this.pcxShowHideTotalDlrPrice.Click += new System.EventHandler(this.OnClick_ShowHideTotalDlrPrice);
            // 
            // lblSubTotalDealerPrice
            // 
            resources.ApplyResources(this.lblSubTotalDealerPrice, "lblSubTotalDealerPrice");
            this.lblSubTotalDealerPrice.Name = "lblSubTotalDealerPrice";
            // 
            // pnlTotalCustomerPrice
            // 
            this.pnlTotalCustomerPrice.Controls.Add(this.txtTotalCustomerPrice);
            this.pnlTotalCustomerPrice.Controls.Add(this.btnTotalCustomerPrice);
            this.pnlTotalCustomerPrice.Controls.Add(this.lblTotalCustomerPrice);
            resources.ApplyResources(this.pnlTotalCustomerPrice, "pnlTotalCustomerPrice");
            this.pnlTotalCustomerPrice.Name = "pnlTotalCustomerPrice";
            // 
            // txtTotalCustomerPrice
            // 
            resources.ApplyResources(this.txtTotalCustomerPrice, "txtTotalCustomerPrice");
            this.txtTotalCustomerPrice.Name = "txtTotalCustomerPrice";
            this.txtTotalCustomerPrice.ReadOnly = true;
            // 
            // btnTotalCustomerPrice
            // 
            resources.ApplyResources(this.btnTotalCustomerPrice, "btnTotalCustomerPrice");
            this.btnTotalCustomerPrice.BackColor = System.Drawing.Color.Green;
            this.btnTotalCustomerPrice.Name = "btnTotalCustomerPrice";
            this.btnTotalCustomerPrice.UseVisualStyleBackColor = false;
            this.btnTotalCustomerPrice.Click += new System.EventHandler(this.OnClick_TotalCustomerPrice);
            // 
            // lblTotalCustomerPrice
            // 
            resources.ApplyResources(this.lblTotalCustomerPrice, "lblTotalCustomerPrice");
            this.lblTotalCustomerPrice.Name = "lblTotalCustomerPrice";
            // 
            // panelCustomerQuoteDiscounts
            // 
            this.panelCustomerQuoteDiscounts.Controls.Add(this.buttonCustomerQuoteDiscounts);
            this.panelCustomerQuoteDiscounts.Controls.Add(this.textBoxCustomerQuoteDiscounts);
            this.panelCustomerQuoteDiscounts.Controls.Add(this.labelCustomerQuoteDiscounts);
            resources.ApplyResources(this.panelCustomerQuoteDiscounts, "panelCustomerQuoteDiscounts");
            this.panelCustomerQuoteDiscounts.Name = "panelCustomerQuoteDiscounts";
            // 
            // buttonCustomerQuoteDiscounts
            // 
            resources.ApplyResources(this.buttonCustomerQuoteDiscounts, "buttonCustomerQuoteDiscounts");
            this.buttonCustomerQuoteDiscounts.BackColor = System.Drawing.Color.Green;
            this.buttonCustomerQuoteDiscounts.Name = "buttonCustomerQuoteDiscounts";
            this.buttonCustomerQuoteDiscounts.UseVisualStyleBackColor = false;
            this.buttonCustomerQuoteDiscounts.Click += new System.EventHandler(this.buttonCustomerQuoteDiscounts_Click);
            // 
            // textBoxCustomerQuoteDiscounts
            // 
            resources.ApplyResources(this.textBoxCustomerQuoteDiscounts, "textBoxCustomerQuoteDiscounts");
            this.textBoxCustomerQuoteDiscounts.Name = "textBoxCustomerQuoteDiscounts";
            this.textBoxCustomerQuoteDiscounts.ReadOnly = true;
            // 
            // labelCustomerQuoteDiscounts
            // 
            resources.ApplyResources(this.labelCustomerQuoteDiscounts, "labelCustomerQuoteDiscounts");
            this.labelCustomerQuoteDiscounts.Name = "labelCustomerQuoteDiscounts";
            // 
            // pnlSubTotalCustomerPrice
            // 
            this.pnlSubTotalCustomerPrice.Controls.Add(this.txtSubTotalCustomerPrice);
            this.pnlSubTotalCustomerPrice.Controls.Add(this.lblSubTotalCustomerPrice);
            resources.ApplyResources(this.pnlSubTotalCustomerPrice, "pnlSubTotalCustomerPrice");
            this.pnlSubTotalCustomerPrice.Name = "pnlSubTotalCustomerPrice";
            // 
            // txtSubTotalCustomerPrice
            // 
            resources.ApplyResources(this.txtSubTotalCustomerPrice, "txtSubTotalCustomerPrice");
            this.txtSubTotalCustomerPrice.Name = "txtSubTotalCustomerPrice";
            this.txtSubTotalCustomerPrice.ReadOnly = true;
            // 
            // lblSubTotalCustomerPrice
            // 
            resources.ApplyResources(this.lblSubTotalCustomerPrice, "lblSubTotalCustomerPrice");
            this.lblSubTotalCustomerPrice.Name = "lblSubTotalCustomerPrice";
            // 
            // pnlSubTotals
            // 
            this.pnlSubTotals.Controls.Add(this.gbSelectedQtys);
            this.pnlSubTotals.Controls.Add(this.gbCustomerSubTotals);
            this.pnlSubTotals.Controls.Add(this.gbSubtotalsTotals);
            resources.ApplyResources(this.pnlSubTotals, "pnlSubTotals");
            this.pnlSubTotals.Name = "pnlSubTotals";
            // 
            // gbSelectedQtys
            // 
            this.gbSelectedQtys.Controls.Add(this.lblAttributePricingWarning);
            this.gbSelectedQtys.Controls.Add(this.pnlExtendedSubQty);
            this.gbSelectedQtys.Controls.Add(this.pnlExtendedSelectedOfTotal);
            resources.ApplyResources(this.gbSelectedQtys, "gbSelectedQtys");
            this.gbSelectedQtys.Name = "gbSelectedQtys";
            this.gbSelectedQtys.TabStop = false;
            // 
            // lblAttributePricingWarning
            // 
            resources.ApplyResources(this.lblAttributePricingWarning, "lblAttributePricingWarning");
            this.lblAttributePricingWarning.Name = "lblAttributePricingWarning";
            // 
            // pnlExtendedSubQty
            // 
            this.pnlExtendedSubQty.Controls.Add(this.txtSubQty);
            this.pnlExtendedSubQty.Controls.Add(this.lblSelectedSubQtyName);
            resources.ApplyResources(this.pnlExtendedSubQty, "pnlExtendedSubQty");
            this.pnlExtendedSubQty.Name = "pnlExtendedSubQty";
            // 
            // txtSubQty
            // 
            resources.ApplyResources(this.txtSubQty, "txtSubQty");
            this.txtSubQty.Name = "txtSubQty";
            this.txtSubQty.ReadOnly = true;
            // 
            // lblSelectedSubQtyName
            // 
            resources.ApplyResources(this.lblSelectedSubQtyName, "lblSelectedSubQtyName");
            this.lblSelectedSubQtyName.Name = "lblSelectedSubQtyName";
            // 
            // pnlExtendedSelectedOfTotal
            // 
            this.pnlExtendedSelectedOfTotal.Controls.Add(this.txtSubQtyOfTotalQty);
            this.pnlExtendedSelectedOfTotal.Controls.Add(this.lblSelectedSubQtyOfTotalName);
            resources.ApplyResources(this.pnlExtendedSelectedOfTotal, "pnlExtendedSelectedOfTotal");
            this.pnlExtendedSelectedOfTotal.Name = "pnlExtendedSelectedOfTotal";
            // 
            // txtSubQtyOfTotalQty
            // 
            resources.ApplyResources(this.txtSubQtyOfTotalQty, "txtSubQtyOfTotalQty");
            this.txtSubQtyOfTotalQty.Name = "txtSubQtyOfTotalQty";
            this.txtSubQtyOfTotalQty.ReadOnly = true;
            // 
            // lblSelectedSubQtyOfTotalName
            // 
            this.lblSelectedSubQtyOfTotalName.AllowDrop = true;
            resources.ApplyResources(this.lblSelectedSubQtyOfTotalName, "lblSelectedSubQtyOfTotalName");
            this.lblSelectedSubQtyOfTotalName.Name = "lblSelectedSubQtyOfTotalName";
            // 
            // gbCustomerSubTotals
            // 
            this.gbCustomerSubTotals.Controls.Add(this.pnlCustomerSubTotalTax);
            this.gbCustomerSubTotals.Controls.Add(this.pnlCustomerSubTotalLabor);
            this.gbCustomerSubTotals.Controls.Add(this.pnlCustomerSubTotalFreight);
            resources.ApplyResources(this.gbCustomerSubTotals, "gbCustomerSubTotals");
            this.gbCustomerSubTotals.Name = "gbCustomerSubTotals";
            this.gbCustomerSubTotals.TabStop = false;
            // 
            // pnlCustomerSubTotalTax
            // 
            this.pnlCustomerSubTotalTax.Controls.Add(this.lblCustSubTotalSalesTax);
            this.pnlCustomerSubTotalTax.Controls.Add(this.txtTotalTaxSubCust);
            resources.ApplyResources(this.pnlCustomerSubTotalTax, "pnlCustomerSubTotalTax");
            this.pnlCustomerSubTotalTax.Name = "pnlCustomerSubTotalTax";
            // 
            // lblCustSubTotalSalesTax
            // 
            resources.ApplyResources(this.lblCustSubTotalSalesTax, "lblCustSubTotalSalesTax");
            this.lblCustSubTotalSalesTax.Name = "lblCustSubTotalSalesTax";
            // 
            // txtTotalTaxSubCust
            // 
            resources.ApplyResources(this.txtTotalTaxSubCust, "txtTotalTaxSubCust");
            this.txtTotalTaxSubCust.Name = "txtTotalTaxSubCust";
            this.txtTotalTaxSubCust.ReadOnly = true;
            // 
            // pnlCustomerSubTotalLabor
            // 
            this.pnlCustomerSubTotalLabor.Controls.Add(this.lblCustSubTotalLabor);
            this.pnlCustomerSubTotalLabor.Controls.Add(this.txtTotalLaborSubCust);
            resources.ApplyResources(this.pnlCustomerSubTotalLabor, "pnlCustomerSubTotalLabor");
            this.pnlCustomerSubTotalLabor.Name = "pnlCustomerSubTotalLabor";
            // 
            // lblCustSubTotalLabor
            // 
            resources.ApplyResources(this.lblCustSubTotalLabor, "lblCustSubTotalLabor");
            this.lblCustSubTotalLabor.Name = "lblCustSubTotalLabor";
            // 
            // txtTotalLaborSubCust
            // 
            resources.ApplyResources(this.txtTotalLaborSubCust, "txtTotalLaborSubCust");
            this.txtTotalLaborSubCust.Name = "txtTotalLaborSubCust";
            this.txtTotalLaborSubCust.ReadOnly = true;
            // 
            // pnlCustomerSubTotalFreight
            // 
            this.pnlCustomerSubTotalFreight.Controls.Add(this.txtTotalFreightSubCust);
            this.pnlCustomerSubTotalFreight.Controls.Add(this.lblSubCustTotalFreight);
            resources.ApplyResources(this.pnlCustomerSubTotalFreight, "pnlCustomerSubTotalFreight");
            this.pnlCustomerSubTotalFreight.Name = "pnlCustomerSubTotalFreight";
            // 
            // txtTotalFreightSubCust
            // 
            resources.ApplyResources(this.txtTotalFreightSubCust, "txtTotalFreightSubCust");
            this.txtTotalFreightSubCust.Name = "txtTotalFreightSubCust";
            this.txtTotalFreightSubCust.ReadOnly = true;
            // 
            // lblSubCustTotalFreight
            // 
            resources.ApplyResources(this.lblSubCustTotalFreight, "lblSubCustTotalFreight");
            this.lblSubCustTotalFreight.Name = "lblSubCustTotalFreight";
            // 
            // gbSubtotalsTotals
            // 
            this.gbSubtotalsTotals.Controls.Add(this.pnlSubTotalPrice);
            this.gbSubtotalsTotals.Controls.Add(this.pnlSubSubTotalDealerPrice);
            this.gbSubtotalsTotals.Controls.Add(this.pnlSubSubTotalCustomerPrice);
            resources.ApplyResources(this.gbSubtotalsTotals, "gbSubtotalsTotals");
            this.gbSubtotalsTotals.Name = "gbSubtotalsTotals";
            this.gbSubtotalsTotals.TabStop = false;
            // 
            // pnlSubTotalPrice
            // 
            this.pnlSubTotalPrice.Controls.Add(this.lblSubTotalListPrice);
            this.pnlSubTotalPrice.Controls.Add(this.txtSubTotalManufacturerPrice);
            this.pnlSubTotalPrice.Controls.Add(this.textBox7);
            resources.ApplyResources(this.pnlSubTotalPrice, "pnlSubTotalPrice");
            this.pnlSubTotalPrice.Name = "pnlSubTotalPrice";
            // 
            // lblSubTotalListPrice
            // 
            resources.ApplyResources(this.lblSubTotalListPrice, "lblSubTotalListPrice");
            this.lblSubTotalListPrice.Name = "lblSubTotalListPrice";
            // 
            // txtSubTotalManufacturerPrice
            // 
            resources.ApplyResources(this.txtSubTotalManufacturerPrice, "txtSubTotalManufacturerPrice");
            this.txtSubTotalManufacturerPrice.Name = "txtSubTotalManufacturerPrice";
            this.txtSubTotalManufacturerPrice.ReadOnly = true;
            // 
            // textBox7
            // 
            resources.ApplyResources(this.textBox7, "textBox7");
            this.textBox7.Name = "textBox7";
            this.textBox7.ReadOnly = true;
            // 
            // pnlSubSubTotalDealerPrice
            // 
            this.pnlSubSubTotalDealerPrice.Controls.Add(this.txtSubSubTotalDealerPrice);
            this.pnlSubSubTotalDealerPrice.Controls.Add(this.lblSubSubTotalDealerPrice);
            resources.ApplyResources(this.pnlSubSubTotalDealerPrice, "pnlSubSubTotalDealerPrice");
            this.pnlSubSubTotalDealerPrice.Name = "pnlSubSubTotalDealerPrice";
            // 
            // txtSubSubTotalDealerPrice
            // 
            resources.ApplyResources(this.txtSubSubTotalDealerPrice, "txtSubSubTotalDealerPrice");
            this.txtSubSubTotalDealerPrice.Name = "txtSubSubTotalDealerPrice";
            this.txtSubSubTotalDealerPrice.ReadOnly = true;
            // 
            // lblSubSubTotalDealerPrice
            // 
            resources.ApplyResources(this.lblSubSubTotalDealerPrice, "lblSubSubTotalDealerPrice");
            this.lblSubSubTotalDealerPrice.Name = "lblSubSubTotalDealerPrice";
            // 
            // pnlSubSubTotalCustomerPrice
            // 
            this.pnlSubSubTotalCustomerPrice.Controls.Add(this.txtSubSubTotalCustomerPrice);
            this.pnlSubSubTotalCustomerPrice.Controls.Add(this.lblSubSubTotalCustomerPrice);
            resources.ApplyResources(this.pnlSubSubTotalCustomerPrice, "pnlSubSubTotalCustomerPrice");
            this.pnlSubSubTotalCustomerPrice.Name = "pnlSubSubTotalCustomerPrice";
            // 
            // txtSubSubTotalCustomerPrice
            // 
            resources.ApplyResources(this.txtSubSubTotalCustomerPrice, "txtSubSubTotalCustomerPrice");
            this.txtSubSubTotalCustomerPrice.Name = "txtSubSubTotalCustomerPrice";
            this.txtSubSubTotalCustomerPrice.ReadOnly = true;
            // 
            // lblSubSubTotalCustomerPrice
            // 
            resources.ApplyResources(this.lblSubSubTotalCustomerPrice, "lblSubSubTotalCustomerPrice");
            this.lblSubSubTotalCustomerPrice.Name = "lblSubSubTotalCustomerPrice";
            // 
            // pnlExpander
            // 
            this.pnlExpander.Controls.Add(this.pnlCustomRegion);
            this.pnlExpander.Controls.Add(this.pnlCustomButton);
            this.pnlExpander.Controls.Add(this.panelExtraLineItemData);
            this.pnlExpander.Controls.Add(this.pnlTotalGuestPrice);
            this.pnlExpander.Controls.Add(this.panelLineItemPriceOptions);
            this.pnlExpander.Controls.Add(this.panelLineItemChildren);
            this.pnlExpander.Controls.Add(this.panelLineItemView);
            this.pnlExpander.Controls.Add(this.panelTogglePricing);
            resources.ApplyResources(this.pnlExpander, "pnlExpander");
            this.pnlExpander.Name = "pnlExpander";
            // 
            // pnlCustomRegion
            // 
            this.pnlCustomRegion.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.pnlCustomRegion, "pnlCustomRegion");
            this.pnlCustomRegion.Name = "pnlCustomRegion";
            // 
            // pnlCustomButton
            // 
            resources.ApplyResources(this.pnlCustomButton, "pnlCustomButton");
            this.pnlCustomButton.Controls.Add(this.btnCustom);
            this.pnlCustomButton.Name = "pnlCustomButton";
            // 
            // btnCustom
            // 
            resources.ApplyResources(this.btnCustom, "btnCustom");
            this.btnCustom.ImageList = this.imageListHidePricing;
            this.btnCustom.Name = "btnCustom";
            this.toolTipLineItemControl.SetToolTip(this.btnCustom, resources.GetString("btnCustom.ToolTip"));
            this.btnCustom.UseVisualStyleBackColor = true;
            this.btnCustom.Click += new System.EventHandler(this.btnCustom_Click);
            // 
            // imageListHidePricing
            // 
            this.imageListHidePricing.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageListHidePricing.ImageStream")));
            this.imageListHidePricing.TransparentColor = System.Drawing.Color.Transparent;
            this.imageListHidePricing.Images.SetKeyName(0, "XPCollapse.ico");
            this.imageListHidePricing.Images.SetKeyName(1, "XPExpand.ico");
            this.imageListHidePricing.Images.SetKeyName(2, "XPExpandLeft.ico");
            // 
            // panelExtraLineItemData
            // 
            resources.ApplyResources(this.panelExtraLineItemData, "panelExtraLineItemData");
            this.panelExtraLineItemData.Controls.Add(this.buttonHideCustomControls);
            this.panelExtraLineItemData.Name = "panelExtraLineItemData";
            // 
            // buttonHideCustomControls
            // 
            resources.ApplyResources(this.buttonHideCustomControls, "buttonHideCustomControls");
            this.buttonHideCustomControls.ImageList = this.imageListHidePricing;
            this.buttonHideCustomControls.Name = "buttonHideCustomControls";
            this.toolTipLineItemControl.SetToolTip(this.buttonHideCustomControls, resources.GetString("buttonHideCustomControls.ToolTip"));
            this.buttonHideCustomControls.UseVisualStyleBackColor = true;
            this.buttonHideCustomControls.Click += new System.EventHandler(this.buttonHideCustomControls_Click);
            // 
            // pnlTotalGuestPrice
            // 
            resources.ApplyResources(this.pnlTotalGuestPrice, "pnlTotalGuestPrice");
            this.pnlTotalGuestPrice.Controls.Add(this.txtTotalGuestPrice);
            this.pnlTotalGuestPrice.Controls.Add(this.lblTotalGuestPrice);
            this.pnlTotalGuestPrice.Controls.Add(this.txtPromotionalDiscountAmount);
            this.pnlTotalGuestPrice.Controls.Add(this.lblPromotionalDiscountAmount);
            this.pnlTotalGuestPrice.Name = "pnlTotalGuestPrice";
            // 
            // txtTotalGuestPrice
            // 
            resources.ApplyResources(this.txtTotalGuestPrice, "txtTotalGuestPrice");
            this.txtTotalGuestPrice.Name = "txtTotalGuestPrice";
            this.txtTotalGuestPrice.ReadOnly = true;
            // 
            // lblTotalGuestPrice
            // 
            resources.ApplyResources(this.lblTotalGuestPrice, "lblTotalGuestPrice");
            this.lblTotalGuestPrice.Name = "lblTotalGuestPrice";
            // 
            // txtPromotionalDiscountAmount
            // 
            this.txtPromotionalDiscountAmount.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.txtPromotionalDiscountAmount, "txtPromotionalDiscountAmount");
            this.txtPromotionalDiscountAmount.ForeColor = System.Drawing.Color.Red;
            this.txtPromotionalDiscountAmount.Name = "txtPromotionalDiscountAmount";
            this.txtPromotionalDiscountAmount.ReadOnly = true;
            // 
            // lblPromotionalDiscountAmount
            // 
            resources.ApplyResources(this.lblPromotionalDiscountAmount, "lblPromotionalDiscountAmount");
            this.lblPromotionalDiscountAmount.Name = "lblPromotionalDiscountAmount";
            // 
            // panelLineItemPriceOptions
            // 
            resources.ApplyResources(this.panelLineItemPriceOptions, "panelLineItemPriceOptions");
            this.panelLineItemPriceOptions.Controls.Add(this.buttonLineItemPriceOptions);
            this.panelLineItemPriceOptions.Name = "panelLineItemPriceOptions";
            // 
            // buttonLineItemPriceOptions
            // 
            resources.ApplyResources(this.buttonLineItemPriceOptions, "buttonLineItemPriceOptions");
            this.buttonLineItemPriceOptions.ContextMenuStrip = this.contextMenuStripLineItemPriceOptions;
            this.buttonLineItemPriceOptions.ImageList = this.imageListHidePricing;
            this.buttonLineItemPriceOptions.Name = "buttonLineItemPriceOptions";
            this.toolTipLineItemControl.SetToolTip(this.buttonLineItemPriceOptions, resources.GetString("buttonLineItemPriceOptions.ToolTip"));
            this.buttonLineItemPriceOptions.UseVisualStyleBackColor = true;
            this.buttonLineItemPriceOptions.Click += new System.EventHandler(this.buttonLineItemPriceOptions_Click);
            // 
            // contextMenuStripLineItemPriceOptions
            // 
            this.contextMenuStripLineItemPriceOptions.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.hideManufacturerPriceToolStripMenuItem,
            this.hideDealerPriceToolStripMenuItem,
            this.hideCustomerPriceToolStripMenuItem,
            this.hideListPriceToolStripMenuItem});
            this.contextMenuStripLineItemPriceOptions.Name = "contextMenuStripLineItemPriceOptions";
            resources.ApplyResources(this.contextMenuStripLineItemPriceOptions, "contextMenuStripLineItemPriceOptions");
            // 
            // hideManufacturerPriceToolStripMenuItem
            // 
            this.hideManufacturerPriceToolStripMenuItem.Name = "hideManufacturerPriceToolStripMenuItem";
            resources.ApplyResources(this.hideManufacturerPriceToolStripMenuItem, "hideManufacturerPriceToolStripMenuItem");
            this.hideManufacturerPriceToolStripMenuItem.Click += new System.EventHandler(this.HidePriceToolStripMenuItem_Click);
            // 
            // hideDealerPriceToolStripMenuItem
            // 
            this.hideDealerPriceToolStripMenuItem.Name = "hideDealerPriceToolStripMenuItem";
            resources.ApplyResources(this.hideDealerPriceToolStripMenuItem, "hideDealerPriceToolStripMenuItem");
            this.hideDealerPriceToolStripMenuItem.Click += new System.EventHandler(this.OnClick_ShowHideTotalDlrPrice);
            // 
            // hideCustomerPriceToolStripMenuItem
            // 
            this.hideCustomerPriceToolStripMenuItem.Name = "hideCustomerPriceToolStripMenuItem";
            resources.ApplyResources(this.hideCustomerPriceToolStripMenuItem, "hideCustomerPriceToolStripMenuItem");
            this.hideCustomerPriceToolStripMenuItem.Click += new System.EventHandler(this.HidePriceToolStripMenuItem_Click);
            // 
            // hideListPriceToolStripMenuItem
            // 
            this.hideListPriceToolStripMenuItem.Name = "hideListPriceToolStripMenuItem";
            resources.ApplyResources(this.hideListPriceToolStripMenuItem, "hideListPriceToolStripMenuItem");
            this.hideListPriceToolStripMenuItem.Click += new System.EventHandler(this.HidePriceToolStripMenuItem_Click);
            // 
            // panelLineItemChildren
            // 
            resources.ApplyResources(this.panelLineItemChildren, "panelLineItemChildren");
            this.panelLineItemChildren.Controls.Add(this.buttonLineItemChildren);
            this.panelLineItemChildren.Name = "panelLineItemChildren";
            // 
            // buttonLineItemChildren
            // 
            resources.ApplyResources(this.buttonLineItemChildren, "buttonLineItemChildren");
            this.buttonLineItemChildren.ImageList = this.imageListHidePricing;
            this.buttonLineItemChildren.Name = "buttonLineItemChildren";
            this.toolTipLineItemControl.SetToolTip(this.buttonLineItemChildren, resources.GetString("buttonLineItemChildren.ToolTip"));
            this.buttonLineItemChildren.UseVisualStyleBackColor = true;
            this.buttonLineItemChildren.Click += new System.EventHandler(this.buttonLineItemChildren_Click);
            // 
            // panelLineItemView
            // 
            resources.ApplyResources(this.panelLineItemView, "panelLineItemView");
            this.panelLineItemView.Controls.Add(this.buttonLineItemView);
            this.panelLineItemView.Name = "panelLineItemView";
            // 
            // buttonLineItemView
            // 
            resources.ApplyResources(this.buttonLineItemView, "buttonLineItemView");
            this.buttonLineItemView.ImageList = this.imageListHidePricing;
            this.buttonLineItemView.Name = "buttonLineItemView";
            this.toolTipLineItemControl.SetToolTip(this.buttonLineItemView, resources.GetString("buttonLineItemView.ToolTip"));
            this.buttonLineItemView.UseVisualStyleBackColor = true;
            this.buttonLineItemView.Click += new System.EventHandler(this.buttonLineItemView_Click);
            // 
            // panelTogglePricing
            // 
            resources.ApplyResources(this.panelTogglePricing, "panelTogglePricing");
            this.panelTogglePricing.Controls.Add(this.btnHidePricingSummary);
            this.panelTogglePricing.Name = "panelTogglePricing";
            // 
            // btnHidePricingSummary
            // 
            resources.ApplyResources(this.btnHidePricingSummary, "btnHidePricingSummary");
            this.btnHidePricingSummary.ImageList = this.imageListHidePricing;
            this.btnHidePricingSummary.Name = "btnHidePricingSummary";
            this.btnHidePricingSummary.UseVisualStyleBackColor = true;
            this.btnHidePricingSummary.Click += new System.EventHandler(this.btnHidePricingSummary_Click);
            // 
            // panelMain
            // 
            this.panelMain.Controls.Add(this.panelLineItemHost);
            this.panelMain.Controls.Add(this.pricingWorksheetControl);
            this.panelMain.Controls.Add(this.panelTopButtons);
            resources.ApplyResources(this.panelMain, "panelMain");
            this.panelMain.Name = "panelMain";
            // 
            // panelLineItemHost
            // 
            this.panelLineItemHost.Controls.Add(this.wpfLineItemControl1);
            resources.ApplyResources(this.panelLineItemHost, "panelLineItemHost");
            this.panelLineItemHost.Name = "panelLineItemHost";
            // 
            // wpfLineItemControl1
            // 
            resources.ApplyResources(this.wpfLineItemControl1, "wpfLineItemControl1");
            this.wpfLineItemControl1.Name = "wpfLineItemControl1";
            this.wpfLineItemControl1.Layout += new System.Windows.Forms.LayoutEventHandler(this.LineItemMasterContainer_Layout);
            // 
            // pricingWorksheetControl
            // 
            resources.ApplyResources(this.pricingWorksheetControl, "pricingWorksheetControl");
            this.pricingWorksheetControl.Name = "pricingWorksheetControl";
            // 
            // panelTopButtons
            // 
            this.panelTopButtons.Controls.Add(this.radioButtonPurchaseView);
            this.panelTopButtons.Controls.Add(this.radioButtonQuoteView);
            resources.ApplyResources(this.panelTopButtons, "panelTopButtons");
            this.panelTopButtons.Name = "panelTopButtons";
            // 
            // radioButtonPurchaseView
            // 
            resources.ApplyResources(this.radioButtonPurchaseView, "radioButtonPurchaseView");
            this.radioButtonPurchaseView.Name = "radioButtonPurchaseView";
            this.radioButtonPurchaseView.UseVisualStyleBackColor = true;
            this.radioButtonPurchaseView.CheckedChanged += new System.EventHandler(this.radioButtonPurchaseView_CheckedChanged);
            // 
            // radioButtonQuoteView
            // 
            resources.ApplyResources(this.radioButtonQuoteView, "radioButtonQuoteView");
            this.radioButtonQuoteView.Checked = true;
            this.radioButtonQuoteView.Name = "radioButtonQuoteView";
            this.radioButtonQuoteView.TabStop = true;
            this.radioButtonQuoteView.UseVisualStyleBackColor = true;
            this.radioButtonQuoteView.CheckedChanged += new System.EventHandler(this.radioButtonQuoteView_CheckedChanged);
            // 
            // pnlPricingWorksheet
            // 
            resources.ApplyResources(this.pnlPricingWorksheet, "pnlPricingWorksheet");
            this.pnlPricingWorksheet.Name = "pnlPricingWorksheet";
            // 
            // panelQuoteMessages
            // 
            resources.ApplyResources(this.panelQuoteMessages, "panelQuoteMessages");
            this.panelQuoteMessages.Controls.Add(this.lblQuoteMessageWarning);
            this.panelQuoteMessages.Name = "panelQuoteMessages";
            // 
            // lblQuoteMessageWarning
            // 
            resources.ApplyResources(this.lblQuoteMessageWarning, "lblQuoteMessageWarning");
            this.lblQuoteMessageWarning.BackColor = System.Drawing.Color.Yellow;
            this.lblQuoteMessageWarning.Name = "lblQuoteMessageWarning";
            // 
            // LineItemMasterContainer
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panelMain);
            this.Controls.Add(this.pnlExpander);
            this.Controls.Add(this.m_sptHorizontal);
            this.Controls.Add(this.m_pnlSummary);
            this.Controls.Add(this.panelQuoteMessages);
            this.Name = "LineItemMasterContainer";
            this.m_pnlSummary.ResumeLayout(false);
            this.m_pnlSummary1Fill.ResumeLayout(false);
            this.m_pnlSummary2Fill.ResumeLayout(false);
            this.m_pnlSummary3Fill.ResumeLayout(false);
            this.m_pnlSummary4.ResumeLayout(false);
            this.pnlCalculateCost.ResumeLayout(false);
            this.pnlCashDeposit.ResumeLayout(false);
            this.gbxPaymentInfo.ResumeLayout(false);
            this.gbxPaymentInfo.PerformLayout();
            this.m_pnlSummary3.ResumeLayout(false);
            this.m_pnlSummary3.PerformLayout();
            this.gbxDealer.ResumeLayout(false);
            this.panel5.ResumeLayout(false);
            this.panel5.PerformLayout();
            this.panel4.ResumeLayout(false);
            this.panel4.PerformLayout();
            this.pnlTotalMisc.ResumeLayout(false);
            this.pnlTotalMisc.PerformLayout();
            this.pnlTotalHandling.ResumeLayout(false);
            this.pnlTotalHandling.PerformLayout();
            this.pnlTotalFreight.ResumeLayout(false);
            this.pnlTotalFreight.PerformLayout();
            this.m_pnlSummary2.ResumeLayout(false);
            this.gbxSurtax.ResumeLayout(false);
            this.gbxSurtax.PerformLayout();
            this.gbxCustomer.ResumeLayout(false);
            this.pnlCustomerTotalTax.ResumeLayout(false);
            this.pnlCustomerTotalTax.PerformLayout();
            this.pnlCustomerTotalLabor.ResumeLayout(false);
            this.pnlCustomerTotalLabor.PerformLayout();
            this.pnlCustomerTotalFreight.ResumeLayout(false);
            this.pnlCustomerTotalFreight.PerformLayout();
            this.m_pnlSummary1.ResumeLayout(false);
            this.gbxTotalPrice.ResumeLayout(false);
            this.pnlTotalPrice.ResumeLayout(false);
            this.pnlTotalPrice.PerformLayout();
            this.pnlTotalDealerPrice.ResumeLayout(false);
            this.pnlTotalDealerPrice.PerformLayout();
            this.panelDealerQuoteDiscounts.ResumeLayout(false);
            this.panelDealerQuoteDiscounts.PerformLayout();
            this.pnlSubTotalDealerPrice.ResumeLayout(false);
            this.pnlSubTotalDealerPrice.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pcxShowHideTotalDlrPrice)).EndInit();
            this.pnlTotalCustomerPrice.ResumeLayout(false);
            this.pnlTotalCustomerPrice.PerformLayout();
            this.panelCustomerQuoteDiscounts.ResumeLayout(false);
            this.panelCustomerQuoteDiscounts.PerformLayout();
            this.pnlSubTotalCustomerPrice.ResumeLayout(false);
            this.pnlSubTotalCustomerPrice.PerformLayout();
            this.pnlSubTotals.ResumeLayout(false);
            this.gbSelectedQtys.ResumeLayout(false);
            this.pnlExtendedSubQty.ResumeLayout(false);
            this.pnlExtendedSubQty.PerformLayout();
            this.pnlExtendedSelectedOfTotal.ResumeLayout(false);
            this.pnlExtendedSelectedOfTotal.PerformLayout();
            this.gbCustomerSubTotals.ResumeLayout(false);
            this.pnlCustomerSubTotalTax.ResumeLayout(false);
            this.pnlCustomerSubTotalTax.PerformLayout();
            this.pnlCustomerSubTotalLabor.ResumeLayout(false);
            this.pnlCustomerSubTotalLabor.PerformLayout();
            this.pnlCustomerSubTotalFreight.ResumeLayout(false);
            this.pnlCustomerSubTotalFreight.PerformLayout();
            this.gbSubtotalsTotals.ResumeLayout(false);
            this.pnlSubTotalPrice.ResumeLayout(false);
            this.pnlSubTotalPrice.PerformLayout();
            this.pnlSubSubTotalDealerPrice.ResumeLayout(false);
            this.pnlSubSubTotalDealerPrice.PerformLayout();
            this.pnlSubSubTotalCustomerPrice.ResumeLayout(false);
            this.pnlSubSubTotalCustomerPrice.PerformLayout();
            this.pnlExpander.ResumeLayout(false);
            this.pnlExpander.PerformLayout();
            this.pnlCustomButton.ResumeLayout(false);
            this.pnlCustomButton.PerformLayout();
            this.panelExtraLineItemData.ResumeLayout(false);
            this.panelExtraLineItemData.PerformLayout();
            this.pnlTotalGuestPrice.ResumeLayout(false);
            this.pnlTotalGuestPrice.PerformLayout();
            this.panelLineItemPriceOptions.ResumeLayout(false);
            this.panelLineItemPriceOptions.PerformLayout();
            this.contextMenuStripLineItemPriceOptions.ResumeLayout(false);
            this.panelLineItemChildren.ResumeLayout(false);
            this.panelLineItemChildren.PerformLayout();
            this.panelLineItemView.ResumeLayout(false);
            this.panelLineItemView.PerformLayout();
            this.panelTogglePricing.ResumeLayout(false);
            this.panelTogglePricing.PerformLayout();
            this.panelMain.ResumeLayout(false);
            this.panelLineItemHost.ResumeLayout(false);
            this.panelTopButtons.ResumeLayout(false);
            this.panelTopButtons.PerformLayout();
            this.panelQuoteMessages.ResumeLayout(false);
            this.panelQuoteMessages.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        #region Private Member vars

        private System.Windows.Forms.Splitter m_sptHorizontal;
        private System.Windows.Forms.Panel m_pnlSummary;
        private System.Windows.Forms.Panel m_pnlSummary1Fill;
        private System.Windows.Forms.Panel m_pnlSummary2Fill;
        private System.Windows.Forms.Panel m_pnlSummary3Fill;
        private System.Windows.Forms.Panel m_pnlSummary4;
        private System.Windows.Forms.Panel pnlCalculateCost;
        private System.Windows.Forms.Button btnCalculateCost;
        private System.Windows.Forms.Panel pnlCashDeposit;
        private System.Windows.Forms.Button btnCashDeposit;
        private System.Windows.Forms.GroupBox gbxPaymentInfo;
        private System.Windows.Forms.Button btnPayments;
        private System.Windows.Forms.Label lblBalanceDue;
        private System.Windows.Forms.TextBox txtTotalPricePayments;
        private System.Windows.Forms.TextBox txtBalanceDue;
        private System.Windows.Forms.Label lblTotalPricePayments;
        private System.Windows.Forms.Label lblTotalPayments;
        private System.Windows.Forms.TextBox txtTotalPayments;
        private System.Windows.Forms.Panel m_pnlSummary3;
        private System.Windows.Forms.GroupBox gbxDealer;
        private System.Windows.Forms.Panel panel5;
        private System.Windows.Forms.Label lblTotalDlrTax2;
        private System.Windows.Forms.TextBox txtTotalDlrTax2;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.TextBox txtTotalDlrTax1;
        private System.Windows.Forms.Label lblTotalDlrTax;
        private System.Windows.Forms.Panel pnlTotalMisc;
        private System.Windows.Forms.Label lblTotalDlrMiscl;
        private System.Windows.Forms.TextBox txtTotalDlrMiscl;
        private System.Windows.Forms.Panel pnlTotalHandling;
        private System.Windows.Forms.TextBox txtTotalDlrH;
        private System.Windows.Forms.Label lblTotalDlrHanding;
        private System.Windows.Forms.Panel pnlTotalFreight;
        private System.Windows.Forms.TextBox txtTotalDlrSH;
        private System.Windows.Forms.Label lblTotalDlrSH;
        private System.Windows.Forms.Panel m_pnlSummary2;
        private System.Windows.Forms.GroupBox gbxSurtax;
        private System.Windows.Forms.TextBox textBoxSurtaxLimit;
        private System.Windows.Forms.TextBox textBoxSurtaxAmt;
        private System.Windows.Forms.Label lblSurtaxLimit;
        private System.Windows.Forms.Label lblSurtaxAmt;
        private System.Windows.Forms.GroupBox gbxCustomer;
        private System.Windows.Forms.Panel pnlCustomerTotalTax;
        private System.Windows.Forms.Label lblTotalSalesTax;
        private System.Windows.Forms.TextBox txtTotalSalesTax;
        private System.Windows.Forms.Panel pnlCustomerTotalLabor;
        private System.Windows.Forms.Label lblTotalLabor;
        private System.Windows.Forms.TextBox txtTotalLabor;
        private System.Windows.Forms.Panel pnlCustomerTotalFreight;
        private System.Windows.Forms.TextBox txtTotalFreight;
        private System.Windows.Forms.Label lblTotalFreight;
        private System.Windows.Forms.Panel m_pnlSummary1;
        private System.Windows.Forms.GroupBox gbxTotalPrice;
        private System.Windows.Forms.Panel pnlTotalPrice;
        private System.Windows.Forms.Label lblTotalListPrice;
        private System.Windows.Forms.TextBox txtTotalManufacturerPrice;
        private System.Windows.Forms.TextBox txtTotalListPrice;
        private System.Windows.Forms.Label lblTotalManufacturerPrice;
        private System.Windows.Forms.Panel pnlTotalDealerPrice;
        private System.Windows.Forms.Button btnTotalDealerPrice;
        private System.Windows.Forms.TextBox txtTotalDealerPrice;
        private System.Windows.Forms.Label lblTotalDealerPrice;
        private System.Windows.Forms.Panel panelDealerQuoteDiscounts;
        private System.Windows.Forms.Button buttonDealerQuoteDiscounts;
        private System.Windows.Forms.TextBox textBoxDealerQuoteDiscounts;
        private System.Windows.Forms.Label labelDealerQuoteDiscounts;
        private System.Windows.Forms.Panel pnlSubTotalDealerPrice;
        private System.Windows.Forms.TextBox txtSubTotalDealerPrice;
        private System.Windows.Forms.PictureBox pcxShowHideTotalDlrPrice;
        private System.Windows.Forms.Label lblSubTotalDealerPrice;
        private System.Windows.Forms.Panel pnlTotalCustomerPrice;
        private System.Windows.Forms.TextBox txtTotalCustomerPrice;
        private System.Windows.Forms.Button btnTotalCustomerPrice;
        private System.Windows.Forms.Label lblTotalCustomerPrice;
        private System.Windows.Forms.Panel panelCustomerQuoteDiscounts;
        private System.Windows.Forms.Button buttonCustomerQuoteDiscounts;
        private System.Windows.Forms.TextBox textBoxCustomerQuoteDiscounts;
        private System.Windows.Forms.Label labelCustomerQuoteDiscounts;
        private System.Windows.Forms.Panel pnlSubTotalCustomerPrice;
        private System.Windows.Forms.TextBox txtSubTotalCustomerPrice;
        private System.Windows.Forms.Label lblSubTotalCustomerPrice;
        private System.Windows.Forms.Panel pnlSubTotals;
        private System.Windows.Forms.GroupBox gbSelectedQtys;
        private System.Windows.Forms.Label lblAttributePricingWarning;
        private System.Windows.Forms.Panel pnlExtendedSubQty;
        private System.Windows.Forms.TextBox txtSubQty;
        private System.Windows.Forms.Label lblSelectedSubQtyName;
        private System.Windows.Forms.Panel pnlExtendedSelectedOfTotal;
        private System.Windows.Forms.TextBox txtSubQtyOfTotalQty;
        private System.Windows.Forms.Label lblSelectedSubQtyOfTotalName;
        private System.Windows.Forms.GroupBox gbCustomerSubTotals;
        private System.Windows.Forms.Panel pnlCustomerSubTotalTax;
        private System.Windows.Forms.Label lblCustSubTotalSalesTax;
        private System.Windows.Forms.TextBox txtTotalTaxSubCust;
        private System.Windows.Forms.Panel pnlCustomerSubTotalLabor;
        private System.Windows.Forms.Label lblCustSubTotalLabor;
        private System.Windows.Forms.TextBox txtTotalLaborSubCust;
        private System.Windows.Forms.Panel pnlCustomerSubTotalFreight;
        private System.Windows.Forms.TextBox txtTotalFreightSubCust;
        private System.Windows.Forms.Label lblSubCustTotalFreight;
        private System.Windows.Forms.GroupBox gbSubtotalsTotals;
        private System.Windows.Forms.Panel pnlSubTotalPrice;
        private System.Windows.Forms.Label lblSubTotalListPrice;
        private System.Windows.Forms.TextBox txtSubTotalManufacturerPrice;
        private System.Windows.Forms.TextBox textBox7;
        private System.Windows.Forms.Panel pnlSubSubTotalDealerPrice;
        private System.Windows.Forms.TextBox txtSubSubTotalDealerPrice;
        private System.Windows.Forms.Label lblSubSubTotalDealerPrice;
        private System.Windows.Forms.Panel pnlSubSubTotalCustomerPrice;
        private System.Windows.Forms.TextBox txtSubSubTotalCustomerPrice;
        private System.Windows.Forms.Label lblSubSubTotalCustomerPrice;
        private System.Windows.Forms.Panel pnlExpander;
        private System.Windows.Forms.Panel pnlCustomRegion;
        private System.Windows.Forms.Panel pnlCustomButton;
        private System.Windows.Forms.Button btnCustom;
        private System.Windows.Forms.ImageList imageListHidePricing;
        private System.Windows.Forms.Panel panelExtraLineItemData;
        private System.Windows.Forms.Button buttonHideCustomControls;
        private System.Windows.Forms.Panel pnlTotalGuestPrice;
        private System.Windows.Forms.TextBox txtTotalGuestPrice;
        private System.Windows.Forms.Label lblTotalGuestPrice;
        private System.Windows.Forms.TextBox txtPromotionalDiscountAmount;
        private System.Windows.Forms.Label lblPromotionalDiscountAmount;
        private System.Windows.Forms.Panel panelLineItemPriceOptions;
        private System.Windows.Forms.Button buttonLineItemPriceOptions;
        private System.Windows.Forms.ContextMenuStrip contextMenuStripLineItemPriceOptions;
        private System.Windows.Forms.ToolStripMenuItem hideManufacturerPriceToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem hideDealerPriceToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem hideCustomerPriceToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem hideListPriceToolStripMenuItem;
        private System.Windows.Forms.Panel panelLineItemChildren;
        private System.Windows.Forms.Button buttonLineItemChildren;
        private System.Windows.Forms.Panel panelLineItemView;
        private System.Windows.Forms.Button buttonLineItemView;
        private System.Windows.Forms.Panel panelTogglePricing;
        private System.Windows.Forms.Button btnHidePricingSummary;
        private System.Windows.Forms.Panel panelMain;
        private System.Windows.Forms.Panel panelLineItemHost;
        private WPFLineItemControl wpfLineItemControl1;
        private PricingWorksheetControl pricingWorksheetControl;
        private System.Windows.Forms.Panel panelTopButtons;
        private System.Windows.Forms.RadioButton radioButtonPurchaseView;
        private System.Windows.Forms.RadioButton radioButtonQuoteView;
        private System.Windows.Forms.Panel pnlPricingWorksheet;
        private System.Windows.Forms.Panel panelQuoteMessages;
        private System.Windows.Forms.Label lblQuoteMessageWarning;
        private System.Windows.Forms.ToolTip toolTipLineItemControl;
        #endregion
    }
}
