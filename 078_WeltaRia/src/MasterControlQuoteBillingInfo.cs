/*
 * Runs the billing tab of a quote: it totals list price, discounts, payment discount, freight,
 * labor, tax and deposit from the quote's line items, shows them in text boxes, and writes user
 * edits back onto the quote and its line items. Initialize, the AppObject setter and entering the
 * control each call LoadControls, which sets field visibility from application settings and seeds
 * the boxes. Initialize and entering the control then call CalculateFields, which rebuilds every
 * total. Most edit handlers call CalculateFields again with UsePreviousType, so the last General
 * or TargetPrice mode carries over in m_eLastType. The m_bLoading flag keeps programmatic text
 * changes from marking the quote dirty, while real edits raise the static QuoteSetDirty event. The
 * AppObject setter must run before Initialize, because LoadControls and CalculateFields read
 * m_oAppObject with no null check.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CenterpointUI;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;
using ZALDETIA.HelperClasses;
using ZALDETIA.User;
using WeltaRia.ProgrammingPoints;
using RemoteDataAccessSQL = ZALDETIA.RemoteDataAccessSQL;

namespace WeltaRia
{
	/// <summary>
	/// Works on the quote object passed to Initialize, changing its payment, tax and line item
	/// fields directly rather than through a separate model.
	/// </summary>
	public class MasterControlQuoteBillingInfo : System.Windows.Forms.UserControl
	{
		#region private Variables

		/// <summary>
		/// Set by CalculateFields outside loading and by the pay term, tax exempt, number and
		/// target price handlers; AcquireDirtyData copies nothing back until it is true, and no
		/// shown code sets it back to false.
		/// </summary>
		private bool m_ControlUsed;
		/// <summary>
		/// True once the user has typed into txtNetBeforePaymentDiscount outside loading; the Leave
		/// handler offers to re-price for a target only while it is set, and CalculateFields and
		/// the Leave handler clear it.
		/// </summary>
		private bool m_bNetBeforePaymentDiscountChanged = false;
        /// <summary>
        /// Read from the user's security once, in the AppObject setter; it only decides whether the
        /// show button on the authorization number box is visible.
        /// </summary>
        private bool m_IsUserAbleToSeeAuthNumber = false;
        /// <summary>
        /// Same as the flag above, for the account number box.
        /// </summary>
        private bool m_IsUserAbleToSeeAccountNumber = false;
		/// <summary>
		/// True while Initialize and the Enter handler fill fields, so the TextChanged and
		/// CheckedChanged handlers skip dirty marking.
		/// </summary>
		private bool m_bLoading;
		/// <summary>
		/// Marks that the user changed something since the last load; CalculateFields raises
		/// QuoteSetDirty at its end only when this is set and loading is off.
		/// </summary>
		private bool m_bIsDirty;
		/// <summary>
		/// Working copy of the quote's payment terms id; zero means no terms, and AcquireDirtyData
		/// writes it back to the quote.
		/// </summary>
		private int m_iCustomerPaymentTermsID;
        /// <summary>
        /// Tax rate as a fraction; CalculateTaxAmount updates it by reference and LoadControls
        /// shows it multiplied by 100, so 0.075 appears as 7.5.
        /// </summary>
        private double m_dTaxRate;
        private clsQuotation m_oQuote;
        private clsApplicationObject m_oAppObject;
		/// <summary>
		/// Tax code of the quote, or an empty TaxCodeBilling when the quote has none; its MustTax
		/// flag sends every line into the taxable subtotal.
		/// </summary>
		private ZALDETIA.CommonLibrary.TaxCodeBilling	m_oTaxCode;
		private WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints;

		/// <summary>
		/// The last real calculation mode, General or TargetPrice; it is never stored as
		/// UsePreviousType.
		/// </summary>
		private BillingTabCalculationTypeEnum m_eLastType;
		#endregion

		#region Design

		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Panel pnlNonTaxableSubTotal;
		private System.Windows.Forms.Panel pnlLeftColumn;
		private System.Windows.Forms.Label lblLeftColumnSizingLabel;
		private System.Windows.Forms.GroupBox grpTaxCode;
		private System.Windows.Forms.Panel pnlTaxAmount;
		private System.Windows.Forms.TextBox txtTaxAmount;
		private System.Windows.Forms.Label lblTaxAmount;
		private System.Windows.Forms.Panel pnlTaxRate;
		private System.Windows.Forms.Label lblPercent3;
		private System.Windows.Forms.TextBox txtTaxRatePercent;
		private System.Windows.Forms.TextBox txtTaxRate;
		private System.Windows.Forms.Label lblTaxRate;
		private System.Windows.Forms.Panel pnlTaxableSubtotal;
		private System.Windows.Forms.TextBox txtTaxableSubtotal;
		private System.Windows.Forms.Label lblTaxableSubtotal;
		private System.Windows.Forms.Panel pnlLaborTax;
		private System.Windows.Forms.CheckBox chkLaborTax;
		private System.Windows.Forms.Panel pnlFreightTax;
		private System.Windows.Forms.CheckBox chkFreightTax;
		private System.Windows.Forms.Panel pnlTaxCode;
		private System.Windows.Forms.Label lblTaxCode;
		private System.Windows.Forms.TextBox txtTaxCode;
		private System.Windows.Forms.Button btnChooseTaxCode;
		private System.Windows.Forms.Label lblTaxInfoWidth;
		private System.Windows.Forms.GroupBox grpCustomerPricing;
		private System.Windows.Forms.Panel pnlLaborAmount;
		private System.Windows.Forms.TextBox txtLaborAmount;
		private System.Windows.Forms.Label lblLaborAmount;
		private System.Windows.Forms.Panel pnlLaborPercent;
		private System.Windows.Forms.TextBox txtLaborPercent;
		private System.Windows.Forms.Label lblLaborPercent;
		private System.Windows.Forms.Panel pnlFreightAmount;
		private System.Windows.Forms.TextBox txtFreightAmount;
		private System.Windows.Forms.Label lblFreightAmount;
		private System.Windows.Forms.Panel pnlFreightPercent;
		private System.Windows.Forms.TextBox txtFreightPercent;
		private System.Windows.Forms.Label lblFreightPercent;
		private System.Windows.Forms.Panel pnlPaymentDiscount;
		private System.Windows.Forms.Label lblPercent2;
		private System.Windows.Forms.TextBox txtPaymentDiscountPercent;
		private System.Windows.Forms.TextBox txtPaymentDiscountAmount;
		private System.Windows.Forms.Label lblPaymentDiscount;
		private System.Windows.Forms.Panel pnlNetBeforePaymentDiscount;
		private System.Windows.Forms.TextBox txtNetBeforePaymentDiscount;
		private System.Windows.Forms.Label lblNetBeforePaymentDiscount;
		private System.Windows.Forms.Panel pnlNonDiscountableAmount;
		private System.Windows.Forms.TextBox txtNonDiscountableAmount;
		private System.Windows.Forms.Label lblNonDiscountableAmount;
		private System.Windows.Forms.Panel pnlDiscount;
		private System.Windows.Forms.Label lblPercent1;
		private System.Windows.Forms.TextBox txtDiscountPercent;
		private System.Windows.Forms.TextBox txtDiscountAmount;
		private System.Windows.Forms.Label lblDiscount;
		private System.Windows.Forms.Panel pnlDiscountableAmount;
		private System.Windows.Forms.TextBox txtDiscountableAmount;
		private System.Windows.Forms.Label lblDiscountableAmount;
		private System.Windows.Forms.Panel pnlTotalListPrice;
		private System.Windows.Forms.TextBox txtTotalListPrice;
		private System.Windows.Forms.Label lblTotalListPrice;
		private System.Windows.Forms.Panel pnlAfterPaymentDiscounts;
		private System.Windows.Forms.TextBox txtAfterPaymentDiscounts;
		private System.Windows.Forms.Label lblAfterPaymentDiscounts;
		private System.Windows.Forms.Panel pnlRightColumn;
		private System.Windows.Forms.Panel pnlTaxExemptNumber;
		private System.Windows.Forms.TextBox txtTaxExemptNumber;
		private System.Windows.Forms.Label LblTaxExemptNumber;
		private System.Windows.Forms.Panel pnlTotalsAndPaymentInfo;
		private System.Windows.Forms.Button btnOrderPricing;
		private System.Windows.Forms.TextBox txtTotalPrice;
		private System.Windows.Forms.Button btnEnterDeposit;
		private System.Windows.Forms.TextBox txtAmountDue;
		private System.Windows.Forms.Label lblAmountDue;
		private System.Windows.Forms.TextBox txtDepositReceived;
		private System.Windows.Forms.Label lblDepositReceived;
		private System.Windows.Forms.Label lblTotal;
		private System.Windows.Forms.TextBox txtNonTaxableSubtotal;
		private System.Windows.Forms.Label lblNonTaxableSubtotal;
		private System.Windows.Forms.GroupBox gbOrderSummary;
		private System.Windows.Forms.GroupBox gbPaymentDetails;
		private System.Windows.Forms.Panel pnlAccountNumber;
        private CenterpointUI.MaskEditControl maskEditControlAccountNumber;
		private System.Windows.Forms.Label lblAccountNumber;
		private System.Windows.Forms.Panel pnlAuthorizationNumber;
        private CenterpointUI.MaskEditControl maskEditControlAuthNumber;
		private System.Windows.Forms.Label lblAuthorizationNumber;
		private System.Windows.Forms.Panel pnlPayTerms;
		private System.Windows.Forms.Label lblPayTerms;
		private System.Windows.Forms.TextBox txtPayTerms;
		private System.Windows.Forms.Button btnPayTerms;
		private PaymentControl paymentControl1;

		#endregion


		/************************* DELEGATES/EVENTS HANDLERS **************************/

        string m_sTextBoxPreviousVal = string.Empty;	//used to determine if the text in a text box is change...used to determine when to calculate the quote's fields

		/// <summary>
		/// The handler receives the quote being changed; SetQuoteDirty always passes false for
		/// fHeavy.
		/// </summary>
		public delegate void OnQuoteSetDirtyHandler(bool fHeavy, clsQuotation oQuote);
		/// <summary>
		/// Static, so one subscriber list is shared by every instance of this control.
		/// </summary>
		public static event OnQuoteSetDirtyHandler QuoteSetDirty;
		
		/// <summary>
		/// Instance event raised when the tab is left and after order pricing changes, so the host
		/// can refresh line item views from the quote.
		/// </summary>
		public delegate void OnRefreshLines(clsQuotation oQuote, bool RefreshQuoteHeader);
		public event OnRefreshLines RefreshLines;

        /// <summary>
        /// Static event raised after manufacturer users save price protection or dev fund statuses,
        /// so the host reopens the quote.
        /// </summary>
        public delegate void OnReopenQuoteHandler(clsQuotation quote);
        public static event OnReopenQuoteHandler ReopenQuote;

		/************************ END DELEGATES/EVENTHANDLERS *************************/

		public enum BillingTabCalculationTypeEnum : int
		{
			/// <summary>
			/// Totals come from the line items as they stand.
			/// </summary>
			General = 0,
			/// <summary>
			/// Reads txtNetBeforePaymentDiscount as a target net and re-prices every line item
			/// master to reach it.
			/// </summary>
			TargetPrice = 1,
			/// <summary>
			/// Passed by callers that want the last mode again; CalculateFields swaps it for
			/// m_eLastType.
			/// </summary>
			UsePreviousType = 2,
		}

		#region constructor/destructor
		/// <summary>
		/// Builds the designer layout, then subscribes to the payment control and to the edit
		/// buttons of both masked number boxes.
		/// </summary>
		public MasterControlQuoteBillingInfo()
		{			
			InitializeComponent();

			// Any change to the payment amount triggers a full recalculation, so the amount due
			// color matches the new payment.
			paymentControl1.AmountChanged += new PaymentControl.OnAmountChange(OnPaymentControlAmountChanged);

            this.maskEditControlAuthNumber.NumberEdit += new MaskEditControl.OnEditHandler(maskEditControlAuthNumber_NumberEdit);
            this.maskEditControlAccountNumber.NumberEdit += new MaskEditControl.OnEditHandler(maskEditControlAccountNumber_NumberEdit);
		}

		/// <summary>
		/// Unsubscribes from both NumberEdit events on either dispose path before releasing
		/// designer components.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
            this.maskEditControlAuthNumber.NumberEdit -= new MaskEditControl.OnEditHandler(maskEditControlAuthNumber_NumberEdit);
            this.maskEditControlAccountNumber.NumberEdit -= new MaskEditControl.OnEditHandler(maskEditControlAccountNumber_NumberEdit);

			if( disposing )
			{
                if (components != null)
                {
                    components.Dispose();
                }
			}
			base.Dispose( disposing );
		}

		#endregion
        /// <summary>
        /// Designer layout; most numeric boxes get txtBox_Enter on Enter and ValidateDouble on
        /// Leave, a pairing that lets ValidateDouble skip recalculation when the text did not
        /// change while the box had focus.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MasterControlQuoteBillingInfo));
            this.pnlLeftColumn = new System.Windows.Forms.Panel();
            this.grpTaxCode = new System.Windows.Forms.GroupBox();
            this.pnlTaxExemptNumber = new System.Windows.Forms.Panel();
            this.txtTaxExemptNumber = new System.Windows.Forms.TextBox();
            this.LblTaxExemptNumber = new System.Windows.Forms.Label();
            this.pnlTaxAmount = new System.Windows.Forms.Panel();
            this.txtTaxAmount = new System.Windows.Forms.TextBox();
            this.lblTaxAmount = new System.Windows.Forms.Label();
            this.pnlTaxRate = new System.Windows.Forms.Panel();
            this.lblPercent3 = new System.Windows.Forms.Label();
            this.txtTaxRatePercent = new System.Windows.Forms.TextBox();
            this.txtTaxRate = new System.Windows.Forms.TextBox();
            this.lblTaxRate = new System.Windows.Forms.Label();
            this.pnlTaxableSubtotal = new System.Windows.Forms.Panel();
            this.txtTaxableSubtotal = new System.Windows.Forms.TextBox();
            this.lblTaxableSubtotal = new System.Windows.Forms.Label();
            this.pnlNonTaxableSubTotal = new System.Windows.Forms.Panel();
            this.txtNonTaxableSubtotal = new System.Windows.Forms.TextBox();
            this.lblNonTaxableSubtotal = new System.Windows.Forms.Label();
            this.pnlLaborTax = new System.Windows.Forms.Panel();
            this.chkLaborTax = new System.Windows.Forms.CheckBox();
            this.pnlFreightTax = new System.Windows.Forms.Panel();
            this.chkFreightTax = new System.Windows.Forms.CheckBox();
            this.pnlTaxCode = new System.Windows.Forms.Panel();
            this.lblTaxCode = new System.Windows.Forms.Label();
            this.txtTaxCode = new System.Windows.Forms.TextBox();
            this.btnChooseTaxCode = new System.Windows.Forms.Button();
            this.lblTaxInfoWidth = new System.Windows.Forms.Label();
            this.grpCustomerPricing = new System.Windows.Forms.GroupBox();
            this.pnlLaborAmount = new System.Windows.Forms.Panel();
            this.txtLaborAmount = new System.Windows.Forms.TextBox();
            this.lblLaborAmount = new System.Windows.Forms.Label();
            this.pnlLaborPercent = new System.Windows.Forms.Panel();
            this.txtLaborPercent = new System.Windows.Forms.TextBox();
            this.lblLaborPercent = new System.Windows.Forms.Label();
            this.pnlFreightAmount = new System.Windows.Forms.Panel();
            this.txtFreightAmount = new System.Windows.Forms.TextBox();
            this.lblFreightAmount = new System.Windows.Forms.Label();
            this.pnlFreightPercent = new System.Windows.Forms.Panel();
            this.txtFreightPercent = new System.Windows.Forms.TextBox();
            this.lblFreightPercent = new System.Windows.Forms.Label();
            this.pnlAfterPaymentDiscounts = new System.Windows.Forms.Panel();
            this.txtAfterPaymentDiscounts = new System.Windows.Forms.TextBox();
            this.lblAfterPaymentDiscounts = new System.Windows.Forms.Label();
            this.pnlPaymentDiscount = new System.Windows.Forms.Panel();
            this.lblPercent2 = new System.Windows.Forms.Label();
            this.txtPaymentDiscountPercent = new System.Windows.Forms.TextBox();
            this.txtPaymentDiscountAmount = new System.Windows.Forms.TextBox();
            this.lblPaymentDiscount = new System.Windows.Forms.Label();
            this.pnlNetBeforePaymentDiscount = new System.Windows.Forms.Panel();
            this.txtNetBeforePaymentDiscount = new System.Windows.Forms.TextBox();
            this.lblNetBeforePaymentDiscount = new System.Windows.Forms.Label();
            this.pnlNonDiscountableAmount = new System.Windows.Forms.Panel();
            this.txtNonDiscountableAmount = new System.Windows.Forms.TextBox();
            this.lblNonDiscountableAmount = new System.Windows.Forms.Label();
            this.pnlDiscount = new System.Windows.Forms.Panel();
            this.lblPercent1 = new System.Windows.Forms.Label();
            this.txtDiscountPercent = new System.Windows.Forms.TextBox();
            this.txtDiscountAmount = new System.Windows.Forms.TextBox();
            this.lblDiscount = new System.Windows.Forms.Label();
            this.pnlDiscountableAmount = new System.Windows.Forms.Panel();
            this.txtDiscountableAmount = new System.Windows.Forms.TextBox();
            this.lblDiscountableAmount = new System.Windows.Forms.Label();
            this.pnlTotalListPrice = new System.Windows.Forms.Panel();
            this.txtTotalListPrice = new System.Windows.Forms.TextBox();
            this.lblTotalListPrice = new System.Windows.Forms.Label();
            this.lblLeftColumnSizingLabel = new System.Windows.Forms.Label();
            this.pnlRightColumn = new System.Windows.Forms.Panel();
            this.gbOrderSummary = new System.Windows.Forms.GroupBox();
            this.pnlTotalsAndPaymentInfo = new System.Windows.Forms.Panel();
            this.btnOrderPricing = new System.Windows.Forms.Button();
            this.txtTotalPrice = new System.Windows.Forms.TextBox();
            this.btnEnterDeposit = new System.Windows.Forms.Button();
            this.txtAmountDue = new System.Windows.Forms.TextBox();
            this.lblAmountDue = new System.Windows.Forms.Label();
            this.txtDepositReceived = new System.Windows.Forms.TextBox();
            this.lblDepositReceived = new System.Windows.Forms.Label();
            this.lblTotal = new System.Windows.Forms.Label();
            this.gbPaymentDetails = new System.Windows.Forms.GroupBox();
            this.paymentControl1 = new WeltaRia.PaymentControl();
            this.pnlAccountNumber = new System.Windows.Forms.Panel();
            this.maskEditControlAccountNumber = new ZALDETIA.CenterpointUI.MaskEditControl();
            this.lblAccountNumber = new System.Windows.Forms.Label();
            this.pnlAuthorizationNumber = new System.Windows.Forms.Panel();
            this.maskEditControlAuthNumber = new ZALDETIA.CenterpointUI.MaskEditControl();
            this.lblAuthorizationNumber = new System.Windows.Forms.Label();
            this.pnlPayTerms = new System.Windows.Forms.Panel();
            this.lblPayTerms = new System.Windows.Forms.Label();
            this.txtPayTerms = new System.Windows.Forms.TextBox();
            this.btnPayTerms = new System.Windows.Forms.Button();
            this.pnlLeftColumn.SuspendLayout();
            this.grpTaxCode.SuspendLayout();
            this.pnlTaxExemptNumber.SuspendLayout();
            this.pnlTaxAmount.SuspendLayout();
            this.pnlTaxRate.SuspendLayout();
            this.pnlTaxableSubtotal.SuspendLayout();
            this.pnlNonTaxableSubTotal.SuspendLayout();
            this.pnlLaborTax.SuspendLayout();
            this.pnlFreightTax.SuspendLayout();
            this.pnlTaxCode.SuspendLayout();
            this.grpCustomerPricing.SuspendLayout();
            this.pnlLaborAmount.SuspendLayout();
            this.pnlLaborPercent.SuspendLayout();
            this.pnlFreightAmount.SuspendLayout();
            this.pnlFreightPercent.SuspendLayout();
            this.pnlAfterPaymentDiscounts.SuspendLayout();
            this.pnlPaymentDiscount.SuspendLayout();
            this.pnlNetBeforePaymentDiscount.SuspendLayout();
            this.pnlNonDiscountableAmount.SuspendLayout();
            this.pnlDiscount.SuspendLayout();
            this.pnlDiscountableAmount.SuspendLayout();
            this.pnlTotalListPrice.SuspendLayout();
            this.pnlRightColumn.SuspendLayout();
            this.gbOrderSummary.SuspendLayout();
            this.pnlTotalsAndPaymentInfo.SuspendLayout();
            this.gbPaymentDetails.SuspendLayout();
            this.pnlAccountNumber.SuspendLayout();
            this.pnlAuthorizationNumber.SuspendLayout();
            this.pnlPayTerms.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlLeftColumn
            // 
            resources.ApplyResources(this.pnlLeftColumn, "pnlLeftColumn");
            this.pnlLeftColumn.Controls.Add(this.grpTaxCode);
            this.pnlLeftColumn.Controls.Add(this.grpCustomerPricing);
            this.pnlLeftColumn.Controls.Add(this.lblLeftColumnSizingLabel);
            this.pnlLeftColumn.Name = "pnlLeftColumn";
            // 
            // grpTaxCode
            // 
            resources.ApplyResources(this.grpTaxCode, "grpTaxCode");
            this.grpTaxCode.Controls.Add(this.pnlTaxExemptNumber);
            this.grpTaxCode.Controls.Add(this.pnlTaxAmount);
            this.grpTaxCode.Controls.Add(this.pnlTaxRate);
            this.grpTaxCode.Controls.Add(this.pnlTaxableSubtotal);
            this.grpTaxCode.Controls.Add(this.pnlNonTaxableSubTotal);
            this.grpTaxCode.Controls.Add(this.pnlLaborTax);
            this.grpTaxCode.Controls.Add(this.pnlFreightTax);
            this.grpTaxCode.Controls.Add(this.pnlTaxCode);
            this.grpTaxCode.Controls.Add(this.lblTaxInfoWidth);
            this.grpTaxCode.Name = "grpTaxCode";
            this.grpTaxCode.TabStop = false;
            // 
            // pnlTaxExemptNumber
            // 
            resources.ApplyResources(this.pnlTaxExemptNumber, "pnlTaxExemptNumber");
            this.pnlTaxExemptNumber.Controls.Add(this.txtTaxExemptNumber);
            this.pnlTaxExemptNumber.Controls.Add(this.LblTaxExemptNumber);
            this.pnlTaxExemptNumber.Name = "pnlTaxExemptNumber";
            // 
            // txtTaxExemptNumber
            // 
            resources.ApplyResources(this.txtTaxExemptNumber, "txtTaxExemptNumber");
            this.txtTaxExemptNumber.Name = "txtTaxExemptNumber";
            this.txtTaxExemptNumber.TextChanged += new System.EventHandler(this.txtTaxExemptNumber_TextChanged);
            this.txtTaxExemptNumber.Leave += new System.EventHandler(this.txtTaxExemptNumber_Leave);
            // 
            // LblTaxExemptNumber
            // 
            resources.ApplyResources(this.LblTaxExemptNumber, "LblTaxExemptNumber");
            this.LblTaxExemptNumber.Name = "LblTaxExemptNumber";
            // 
            // pnlTaxAmount
            // 
            resources.ApplyResources(this.pnlTaxAmount, "pnlTaxAmount");
            this.pnlTaxAmount.Controls.Add(this.txtTaxAmount);
            this.pnlTaxAmount.Controls.Add(this.lblTaxAmount);
            this.pnlTaxAmount.Name = "pnlTaxAmount";
            // 
            // txtTaxAmount
            // 
            resources.ApplyResources(this.txtTaxAmount, "txtTaxAmount");
            this.txtTaxAmount.Name = "txtTaxAmount";
            this.txtTaxAmount.Enter += new System.EventHandler(this.txtBox_Enter);
            this.txtTaxAmount.Leave += new System.EventHandler(this.ValidateDouble);
            // 
            // lblTaxAmount
            // 
            resources.ApplyResources(this.lblTaxAmount, "lblTaxAmount");
            this.lblTaxAmount.Name = "lblTaxAmount";
            // 
            // pnlTaxRate
            // 
            resources.ApplyResources(this.pnlTaxRate, "pnlTaxRate");
            this.pnlTaxRate.Controls.Add(this.lblPercent3);
            this.pnlTaxRate.Controls.Add(this.txtTaxRatePercent);
            this.pnlTaxRate.Controls.Add(this.txtTaxRate);
            this.pnlTaxRate.Controls.Add(this.lblTaxRate);
            this.pnlTaxRate.Name = "pnlTaxRate";
            // 
            // lblPercent3
            // 
            resources.ApplyResources(this.lblPercent3, "lblPercent3");
            this.lblPercent3.Name = "lblPercent3";
            // 
            // txtTaxRatePercent
            // 
            resources.ApplyResources(this.txtTaxRatePercent, "txtTaxRatePercent");
            this.txtTaxRatePercent.Name = "txtTaxRatePercent";
            this.txtTaxRatePercent.ReadOnly = true;
            this.txtTaxRatePercent.Enter += new System.EventHandler(this.txtBox_Enter);
            this.txtTaxRatePercent.Leave += new System.EventHandler(this.ValidateDouble);
            // 
            // txtTaxRate
            // 
            resources.ApplyResources(this.txtTaxRate, "txtTaxRate");
            this.txtTaxRate.Name = "txtTaxRate";
            this.txtTaxRate.ReadOnly = true;
            this.txtTaxRate.Enter += new System.EventHandler(this.txtBox_Enter);
            this.txtTaxRate.Leave += new System.EventHandler(this.ValidateDouble);
            // 
            // lblTaxRate
            // 
            resources.ApplyResources(this.lblTaxRate, "lblTaxRate");
            this.lblTaxRate.Name = "lblTaxRate";
            // 
            // pnlTaxableSubtotal
            // 
            resources.ApplyResources(this.pnlTaxableSubtotal, "pnlTaxableSubtotal");
            this.pnlTaxableSubtotal.Controls.Add(this.txtTaxableSubtotal);
            this.pnlTaxableSubtotal.Controls.Add(this.lblTaxableSubtotal);
            this.pnlTaxableSubtotal.Name = "pnlTaxableSubtotal";
            // 
            // txtTaxableSubtotal
            // 
            resources.ApplyResources(this.txtTaxableSubtotal, "txtTaxableSubtotal");
            this.txtTaxableSubtotal.Name = "txtTaxableSubtotal";
            this.txtTaxableSubtotal.ReadOnly = true;
            this.txtTaxableSubtotal.Enter += new System.EventHandler(this.txtBox_Enter);
            this.txtTaxableSubtotal.Leave += new System.EventHandler(this.ValidateDouble);
            // 
            // lblTaxableSubtotal
            // 
            resources.ApplyResources(this.lblTaxableSubtotal, "lblTaxableSubtotal");
            this.lblTaxableSubtotal.Name = "lblTaxableSubtotal";
            // 
            // pnlNonTaxableSubTotal
            // 
            resources.ApplyResources(this.pnlNonTaxableSubTotal, "pnlNonTaxableSubTotal");
            this.pnlNonTaxableSubTotal.Controls.Add(this.txtNonTaxableSubtotal);
            this.pnlNonTaxableSubTotal.Controls.Add(this.lblNonTaxableSubtotal);
            this.pnlNonTaxableSubTotal.Name = "pnlNonTaxableSubTotal";
            // 
            // txtNonTaxableSubtotal
            // 
            resources.ApplyResources(this.txtNonTaxableSubtotal, "txtNonTaxableSubtotal");
            this.txtNonTaxableSubtotal.Name = "txtNonTaxableSubtotal";
            this.txtNonTaxableSubtotal.ReadOnly = true;
            // 
            // lblNonTaxableSubtotal
            // 
            resources.ApplyResources(this.lblNonTaxableSubtotal, "lblNonTaxableSubtotal");
            this.lblNonTaxableSubtotal.Name = "lblNonTaxableSubtotal";
            // 
            // pnlLaborTax
            // 
            resources.ApplyResources(this.pnlLaborTax, "pnlLaborTax");
            this.pnlLaborTax.Controls.Add(this.chkLaborTax);
            this.pnlLaborTax.Name = "pnlLaborTax";
            // 
            // chkLaborTax
            // 
            resources.ApplyResources(this.chkLaborTax, "chkLaborTax");
            this.chkLaborTax.Name = "chkLaborTax";
            this.chkLaborTax.UseVisualStyleBackColor = true;
            this.chkLaborTax.CheckedChanged += new System.EventHandler(this.chkLaborTax_CheckedChanged);
            // 
            // pnlFreightTax
            // 
            resources.ApplyResources(this.pnlFreightTax, "pnlFreightTax");
            this.pnlFreightTax.Controls.Add(this.chkFreightTax);
            this.pnlFreightTax.Name = "pnlFreightTax";
            // 
            // chkFreightTax
            // 
            resources.ApplyResources(this.chkFreightTax, "chkFreightTax");
            this.chkFreightTax.Name = "chkFreightTax";
            this.chkFreightTax.UseVisualStyleBackColor = true;
            this.chkFreightTax.CheckStateChanged += new System.EventHandler(this.chkFreightTax_CheckStateChanged);
            // 
            // pnlTaxCode
            // 
            resources.ApplyResources(this.pnlTaxCode, "pnlTaxCode");
            this.pnlTaxCode.Controls.Add(this.lblTaxCode);
            this.pnlTaxCode.Controls.Add(this.txtTaxCode);
            this.pnlTaxCode.Controls.Add(this.btnChooseTaxCode);
            this.pnlTaxCode.Name = "pnlTaxCode";
            // 
            // lblTaxCode
            // 
            resources.ApplyResources(this.lblTaxCode, "lblTaxCode");
            this.lblTaxCode.Name = "lblTaxCode";
            // 
            // txtTaxCode
            // 
            resources.ApplyResources(this.txtTaxCode, "txtTaxCode");
            this.txtTaxCode.Name = "txtTaxCode";
            this.txtTaxCode.TextChanged += new System.EventHandler(this.txtTaxCode_TextChanged_1);
            // 
            // btnChooseTaxCode
            // 
            resources.ApplyResources(this.btnChooseTaxCode, "btnChooseTaxCode");
            this.btnChooseTaxCode.Name = "btnChooseTaxCode";
            this.btnChooseTaxCode.UseVisualStyleBackColor = true;
            this.btnChooseTaxCode.Click += new System.EventHandler(this.btnChooseTaxCode_Click);
            // 
            // lblTaxInfoWidth
            // 
            resources.ApplyResources(this.lblTaxInfoWidth, "lblTaxInfoWidth");
            this.lblTaxInfoWidth.Name = "lblTaxInfoWidth";
            // 
            // grpCustomerPricing
            // 
            resources.ApplyResources(this.grpCustomerPricing, "grpCustomerPricing");
            this.grpCustomerPricing.Controls.Add(this.pnlLaborAmount);
            this.grpCustomerPricing.Controls.Add(this.pnlLaborPercent);
            this.grpCustomerPricing.Controls.Add(this.pnlFreightAmount);
            this.grpCustomerPricing.Controls.Add(this.pnlFreightPercent);
            this.grpCustomerPricing.Controls.Add(this.pnlAfterPaymentDiscounts);
            this.grpCustomerPricing.Controls.Add(this.pnlPaymentDiscount);
            this.grpCustomerPricing.Controls.Add(this.pnlNetBeforePaymentDiscount);
            this.grpCustomerPricing.Controls.Add(this.pnlNonDiscountableAmount);
            this.grpCustomerPricing.Controls.Add(this.pnlDiscount);
            this.grpCustomerPricing.Controls.Add(this.pnlDiscountableAmount);
            this.grpCustomerPricing.Controls.Add(this.pnlTotalListPrice);
            this.grpCustomerPricing.Name = "grpCustomerPricing";
            this.grpCustomerPricing.TabStop = false;
            // 
            // pnlLaborAmount
            // 
            resources.ApplyResources(this.pnlLaborAmount, "pnlLaborAmount");
            this.pnlLaborAmount.Controls.Add(this.txtLaborAmount);
            this.pnlLaborAmount.Controls.Add(this.lblLaborAmount);
            this.pnlLaborAmount.Name = "pnlLaborAmount";
            // 
            // txtLaborAmount
            // 
            resources.ApplyResources(this.txtLaborAmount, "txtLaborAmount");
            this.txtLaborAmount.Name = "txtLaborAmount";
            this.txtLaborAmount.Enter += new System.EventHandler(this.txtBox_Enter);
            this.txtLaborAmount.Leave += new System.EventHandler(this.ValidateDouble);
            // 
            // lblLaborAmount
            // 
            resources.ApplyResources(this.lblLaborAmount, "lblLaborAmount");
            this.lblLaborAmount.Name = "lblLaborAmount";
            // 
            // pnlLaborPercent
            // 
            resources.ApplyResources(this.pnlLaborPercent, "pnlLaborPercent");
            this.pnlLaborPercent.Controls.Add(this.txtLaborPercent);
            this.pnlLaborPercent.Controls.Add(this.lblLaborPercent);
            this.pnlLaborPercent.Name = "pnlLaborPercent";
            // 
            // txtLaborPercent
            // 
            resources.ApplyResources(this.txtLaborPercent, "txtLaborPercent");
            this.txtLaborPercent.Name = "txtLaborPercent";
            this.txtLaborPercent.Enter += new System.EventHandler(this.txtBox_Enter);
            this.txtLaborPercent.Leave += new System.EventHandler(this.ValidateDouble);
            // 
            // lblLaborPercent
            // 
            resources.ApplyResources(this.lblLaborPercent, "lblLaborPercent");
            this.lblLaborPercent.Name = "lblLaborPercent";
            // 
            // pnlFreightAmount
            // 
            resources.ApplyResources(this.pnlFreightAmount, "pnlFreightAmount");
            this.pnlFreightAmount.Controls.Add(this.txtFreightAmount);
            this.pnlFreightAmount.Controls.Add(this.lblFreightAmount);
            this.pnlFreightAmount.Name = "pnlFreightAmount";
            // 
            // txtFreightAmount
            // 
            resources.ApplyResources(this.txtFreightAmount, "txtFreightAmount");
            this.txtFreightAmount.Name = "txtFreightAmount";
            this.txtFreightAmount.Enter += new System.EventHandler(this.txtBox_Enter);
            this.txtFreightAmount.Leave += new System.EventHandler(this.ValidateDouble);
            // 
            // lblFreightAmount
            // 
            resources.ApplyResources(this.lblFreightAmount, "lblFreightAmount");
            this.lblFreightAmount.Name = "lblFreightAmount";
            // 
            // pnlFreightPercent
            // 
            resources.ApplyResources(this.pnlFreightPercent, "pnlFreightPercent");
            this.pnlFreightPercent.Controls.Add(this.txtFreightPercent);
            this.pnlFreightPercent.Controls.Add(this.lblFreightPercent);
            this.pnlFreightPercent.Name = "pnlFreightPercent";
            // 
            // txtFreightPercent
            // 
            resources.ApplyResources(this.txtFreightPercent, "txtFreightPercent");
            this.txtFreightPercent.Name = "txtFreightPercent";
            this.txtFreightPercent.Enter += new System.EventHandler(this.txtBox_Enter);
            this.txtFreightPercent.Leave += new System.EventHandler(this.ValidateDouble);
            // 
            // lblFreightPercent
            // 
            resources.ApplyResources(this.lblFreightPercent, "lblFreightPercent");
            this.lblFreightPercent.Name = "lblFreightPercent";
            // 
            // pnlAfterPaymentDiscounts
            // 
            resources.ApplyResources(this.pnlAfterPaymentDiscounts, "pnlAfterPaymentDiscounts");
            this.pnlAfterPaymentDiscounts.Controls.Add(this.txtAfterPaymentDiscounts);
            this.pnlAfterPaymentDiscounts.Controls.Add(this.lblAfterPaymentDiscounts);
            this.pnlAfterPaymentDiscounts.Name = "pnlAfterPaymentDiscounts";
            // 
            // txtAfterPaymentDiscounts
            // 
            resources.ApplyResources(this.txtAfterPaymentDiscounts, "txtAfterPaymentDiscounts");
            this.txtAfterPaymentDiscounts.Name = "txtAfterPaymentDiscounts";
            this.txtAfterPaymentDiscounts.ReadOnly = true;
            // 
            // lblAfterPaymentDiscounts
            // 
            resources.ApplyResources(this.lblAfterPaymentDiscounts, "lblAfterPaymentDiscounts");
            this.lblAfterPaymentDiscounts.Name = "lblAfterPaymentDiscounts";
            // 
            // pnlPaymentDiscount
            // 
            resources.ApplyResources(this.pnlPaymentDiscount, "pnlPaymentDiscount");
            this.pnlPaymentDiscount.Controls.Add(this.lblPercent2);
            this.pnlPaymentDiscount.Controls.Add(this.txtPaymentDiscountPercent);
            this.pnlPaymentDiscount.Controls.Add(this.txtPaymentDiscountAmount);
            this.pnlPaymentDiscount.Controls.Add(this.lblPaymentDiscount);
            this.pnlPaymentDiscount.Name = "pnlPaymentDiscount";
            // 
            // lblPercent2
            // 
            resources.ApplyResources(this.lblPercent2, "lblPercent2");
            this.lblPercent2.Name = "lblPercent2";
            // 
            // txtPaymentDiscountPercent
            // 
            resources.ApplyResources(this.txtPaymentDiscountPercent, "txtPaymentDiscountPercent");
            this.txtPaymentDiscountPercent.Name = "txtPaymentDiscountPercent";
            this.txtPaymentDiscountPercent.ReadOnly = true;
            this.txtPaymentDiscountPercent.Enter += new System.EventHandler(this.txtBox_Enter);
            this.txtPaymentDiscountPercent.Leave += new System.EventHandler(this.ValidateDouble);
            // 
            // txtPaymentDiscountAmount
            // 
            resources.ApplyResources(this.txtPaymentDiscountAmount, "txtPaymentDiscountAmount");
            this.txtPaymentDiscountAmount.Name = "txtPaymentDiscountAmount";
            this.txtPaymentDiscountAmount.ReadOnly = true;
            this.txtPaymentDiscountAmount.Enter += new System.EventHandler(this.txtBox_Enter);
            this.txtPaymentDiscountAmount.Leave += new System.EventHandler(this.ValidateDouble);
            // 
            // lblPaymentDiscount
            // 
            resources.ApplyResources(this.lblPaymentDiscount, "lblPaymentDiscount");
            this.lblPaymentDiscount.Name = "lblPaymentDiscount";
            // 
            // pnlNetBeforePaymentDiscount
            // 
            resources.ApplyResources(this.pnlNetBeforePaymentDiscount, "pnlNetBeforePaymentDiscount");
            this.pnlNetBeforePaymentDiscount.Controls.Add(this.txtNetBeforePaymentDiscount);
            this.pnlNetBeforePaymentDiscount.Controls.Add(this.lblNetBeforePaymentDiscount);
            this.pnlNetBeforePaymentDiscount.Name = "pnlNetBeforePaymentDiscount";
            // 
            // txtNetBeforePaymentDiscount
            // 
            resources.ApplyResources(this.txtNetBeforePaymentDiscount, "txtNetBeforePaymentDiscount");
            this.txtNetBeforePaymentDiscount.Name = "txtNetBeforePaymentDiscount";
            this.txtNetBeforePaymentDiscount.TextChanged += new System.EventHandler(this.txtNetBeforePaymentDiscount_TextChanged_1);
            this.txtNetBeforePaymentDiscount.Leave += new System.EventHandler(this.txtNetBeforePaymentDiscount_Leave);
            // 
            // lblNetBeforePaymentDiscount
            // 
            resources.ApplyResources(this.lblNetBeforePaymentDiscount, "lblNetBeforePaymentDiscount");
            this.lblNetBeforePaymentDiscount.Name = "lblNetBeforePaymentDiscount";
            // 
            // pnlNonDiscountableAmount
            // 
            resources.ApplyResources(this.pnlNonDiscountableAmount, "pnlNonDiscountableAmount");
            this.pnlNonDiscountableAmount.Controls.Add(this.txtNonDiscountableAmount);
            this.pnlNonDiscountableAmount.Controls.Add(this.lblNonDiscountableAmount);
            this.pnlNonDiscountableAmount.Name = "pnlNonDiscountableAmount";
            // 
            // txtNonDiscountableAmount
            // 
            resources.ApplyResources(this.txtNonDiscountableAmount, "txtNonDiscountableAmount");
            this.txtNonDiscountableAmount.Name = "txtNonDiscountableAmount";
            this.txtNonDiscountableAmount.ReadOnly = true;
            this.txtNonDiscountableAmount.Enter += new System.EventHandler(this.txtBox_Enter);
            this.txtNonDiscountableAmount.Leave += new System.EventHandler(this.ValidateDouble);
            // 
            // lblNonDiscountableAmount
            // 
            resources.ApplyResources(this.lblNonDiscountableAmount, "lblNonDiscountableAmount");
            this.lblNonDiscountableAmount.Name = "lblNonDiscountableAmount";
            // 
            // pnlDiscount
            // 
            resources.ApplyResources(this.pnlDiscount, "pnlDiscount");
            this.pnlDiscount.Controls.Add(this.lblPercent1);
            this.pnlDiscount.Controls.Add(this.txtDiscountPercent);
            this.pnlDiscount.Controls.Add(this.txtDiscountAmount);
            this.pnlDiscount.Controls.Add(this.lblDiscount);
            this.pnlDiscount.Name = "pnlDiscount";
            // 
            // lblPercent1
            // 
            resources.ApplyResources(this.lblPercent1, "lblPercent1");
            this.lblPercent1.Name = "lblPercent1";
            // 
            // txtDiscountPercent
            // 
            resources.ApplyResources(this.txtDiscountPercent, "txtDiscountPercent");
            this.txtDiscountPercent.Name = "txtDiscountPercent";
            this.txtDiscountPercent.ReadOnly = true;
            this.txtDiscountPercent.Enter += new System.EventHandler(this.txtBox_Enter);
            this.txtDiscountPercent.Leave += new System.EventHandler(this.ValidateDouble);
            // 
            // txtDiscountAmount
            // 
            resources.ApplyResources(this.txtDiscountAmount, "txtDiscountAmount");
            this.txtDiscountAmount.Name = "txtDiscountAmount";
            this.txtDiscountAmount.ReadOnly = true;
            this.txtDiscountAmount.Enter += new System.EventHandler(this.txtBox_Enter);
            this.txtDiscountAmount.Leave += new System.EventHandler(this.ValidateDouble);
            // 
            // lblDiscount
            // 
            resources.ApplyResources(this.lblDiscount, "lblDiscount");
            this.lblDiscount.Name = "lblDiscount";
            // 
            // pnlDiscountableAmount
            // 
            resources.ApplyResources(this.pnlDiscountableAmount, "pnlDiscountableAmount");
            this.pnlDiscountableAmount.Controls.Add(this.txtDiscountableAmount);
            this.pnlDiscountableAmount.Controls.Add(this.lblDiscountableAmount);
            this.pnlDiscountableAmount.Name = "pnlDiscountableAmount";
            // 
            // txtDiscountableAmount
            // 
            resources.ApplyResources(this.txtDiscountableAmount, "txtDiscountableAmount");
            this.txtDiscountableAmount.Name = "txtDiscountableAmount";
            this.txtDiscountableAmount.ReadOnly = true;
            this.txtDiscountableAmount.Enter += new System.EventHandler(this.txtBox_Enter);
            this.txtDiscountableAmount.Leave += new System.EventHandler(this.ValidateDouble);
            // 
            // lblDiscountableAmount
            // 
            resources.ApplyResources(this.lblDiscountableAmount, "lblDiscountableAmount");
            this.lblDiscountableAmount.Name = "lblDiscountableAmount";
            // 
            // pnlTotalListPrice
            // 
            resources.ApplyResources(this.pnlTotalListPrice, "pnlTotalListPrice");
            this.pnlTotalListPrice.Controls.Add(this.txtTotalListPrice);
            this.pnlTotalListPrice.Controls.Add(this.lblTotalListPrice);
            this.pnlTotalListPrice.Name = "pnlTotalListPrice";
            // 
            // txtTotalListPrice
            // 
            resources.ApplyResources(this.txtTotalListPrice, "txtTotalListPrice");
            this.txtTotalListPrice.Name = "txtTotalListPrice";
            this.txtTotalListPrice.ReadOnly = true;
            this.txtTotalListPrice.Enter += new System.EventHandler(this.txtBox_Enter);
            this.txtTotalListPrice.Leave += new System.EventHandler(this.ValidateDouble);
            // 
            // lblTotalListPrice
            // 
            resources.ApplyResources(this.lblTotalListPrice, "lblTotalListPrice");
            this.lblTotalListPrice.Name = "lblTotalListPrice";
            // 
            // lblLeftColumnSizingLabel
            // 
            this.lblLeftColumnSizingLabel.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.lblLeftColumnSizingLabel, "lblLeftColumnSizingLabel");
            this.lblLeftColumnSizingLabel.Name = "lblLeftColumnSizingLabel";
            // 
            // pnlRightColumn
            // 
            resources.ApplyResources(this.pnlRightColumn, "pnlRightColumn");
            this.pnlRightColumn.Controls.Add(this.gbOrderSummary);
            this.pnlRightColumn.Controls.Add(this.gbPaymentDetails);
            this.pnlRightColumn.Name = "pnlRightColumn";
            // 
            // gbOrderSummary
            // 
            resources.ApplyResources(this.gbOrderSummary, "gbOrderSummary");
            this.gbOrderSummary.Controls.Add(this.pnlTotalsAndPaymentInfo);
            this.gbOrderSummary.Name = "gbOrderSummary";
            this.gbOrderSummary.TabStop = false;
            // 
            // pnlTotalsAndPaymentInfo
            // 
            resources.ApplyResources(this.pnlTotalsAndPaymentInfo, "pnlTotalsAndPaymentInfo");
            this.pnlTotalsAndPaymentInfo.Controls.Add(this.btnOrderPricing);
            this.pnlTotalsAndPaymentInfo.Controls.Add(this.txtTotalPrice);
            this.pnlTotalsAndPaymentInfo.Controls.Add(this.btnEnterDeposit);
            this.pnlTotalsAndPaymentInfo.Controls.Add(this.txtAmountDue);
            this.pnlTotalsAndPaymentInfo.Controls.Add(this.lblAmountDue);
            this.pnlTotalsAndPaymentInfo.Controls.Add(this.txtDepositReceived);
            this.pnlTotalsAndPaymentInfo.Controls.Add(this.lblDepositReceived);
            this.pnlTotalsAndPaymentInfo.Controls.Add(this.lblTotal);
            this.pnlTotalsAndPaymentInfo.Name = "pnlTotalsAndPaymentInfo";
            // 
            // btnOrderPricing
            // 
            resources.ApplyResources(this.btnOrderPricing, "btnOrderPricing");
            this.btnOrderPricing.Name = "btnOrderPricing";
            this.btnOrderPricing.UseVisualStyleBackColor = true;
            this.btnOrderPricing.Click += new System.EventHandler(this.btnOrderPricing_Click);
            // 
            // txtTotalPrice
            // 
            resources.ApplyResources(this.txtTotalPrice, "txtTotalPrice");
            this.txtTotalPrice.Name = "txtTotalPrice";
            this.txtTotalPrice.ReadOnly = true;
            // 
            // btnEnterDeposit
            // 
            resources.ApplyResources(this.btnEnterDeposit, "btnEnterDeposit");
            this.btnEnterDeposit.Name = "btnEnterDeposit";
            this.btnEnterDeposit.UseVisualStyleBackColor = true;
            this.btnEnterDeposit.Click += new System.EventHandler(this.btnEnterDeposit_Click);
            // 
            // txtAmountDue
            // 
            resources.ApplyResources(this.txtAmountDue, "txtAmountDue");
            this.txtAmountDue.Name = "txtAmountDue";
            this.txtAmountDue.ReadOnly = true;
            // 
            // lblAmountDue
            // 
            resources.ApplyResources(this.lblAmountDue, "lblAmountDue");
            this.lblAmountDue.Name = "lblAmountDue";
            // 
            // txtDepositReceived
            // 
            resources.ApplyResources(this.txtDepositReceived, "txtDepositReceived");
            this.txtDepositReceived.Name = "txtDepositReceived";
            this.txtDepositReceived.ReadOnly = true;
            this.txtDepositReceived.TextChanged += new System.EventHandler(this.txtDepositReceived_TextChanged);
            // 
            // lblDepositReceived
            // 
            resources.ApplyResources(this.lblDepositReceived, "lblDepositReceived");
            this.lblDepositReceived.Name = "lblDepositReceived";
            // 
            // lblTotal
            // 
            resources.ApplyResources(this.lblTotal, "lblTotal");
            this.lblTotal.Name = "lblTotal";
            // 
            // gbPaymentDetails
            // 
            this.gbPaymentDetails.Controls.Add(this.paymentControl1);
            this.gbPaymentDetails.Controls.Add(this.pnlAccountNumber);
            this.gbPaymentDetails.Controls.Add(this.pnlAuthorizationNumber);
            this.gbPaymentDetails.Controls.Add(this.pnlPayTerms);
            resources.ApplyResources(this.gbPaymentDetails, "gbPaymentDetails");
            this.gbPaymentDetails.Name = "gbPaymentDetails";
            this.gbPaymentDetails.TabStop = false;
            // 
            // paymentControl1
            // 
            resources.ApplyResources(this.paymentControl1, "paymentControl1");
            this.paymentControl1.ErrorMessage = "";
            this.paymentControl1.Name = "paymentControl1";
            // 
            // pnlAccountNumber
            // 
            resources.ApplyResources(this.pnlAccountNumber, "pnlAccountNumber");
            this.pnlAccountNumber.Controls.Add(this.maskEditControlAccountNumber);
            this.pnlAccountNumber.Controls.Add(this.lblAccountNumber);
            this.pnlAccountNumber.Name = "pnlAccountNumber";
            // 
            // maskEditControlAccountNumber
            // 
            this.maskEditControlAccountNumber.BackColorNumber = System.Drawing.SystemColors.Window;
            this.maskEditControlAccountNumber.EditButtonEnabled = true;
            resources.ApplyResources(this.maskEditControlAccountNumber, "maskEditControlAccountNumber");
            this.maskEditControlAccountNumber.MaskCharacter = '*';
            this.maskEditControlAccountNumber.Name = "maskEditControlAccountNumber";
            this.maskEditControlAccountNumber.Number = null;
            this.maskEditControlAccountNumber.ShowButtonEnabled = true;
            this.maskEditControlAccountNumber.ShowButtonVisible = true;
            this.maskEditControlAccountNumber.UnMaskLastFourCharacters = false;
            // 
            // lblAccountNumber
            // 
            resources.ApplyResources(this.lblAccountNumber, "lblAccountNumber");
            this.lblAccountNumber.Name = "lblAccountNumber";
            // 
            // pnlAuthorizationNumber
            // 
            resources.ApplyResources(this.pnlAuthorizationNumber, "pnlAuthorizationNumber");
            this.pnlAuthorizationNumber.Controls.Add(this.maskEditControlAuthNumber);
            this.pnlAuthorizationNumber.Controls.Add(this.lblAuthorizationNumber);
            this.pnlAuthorizationNumber.Name = "pnlAuthorizationNumber";
            // 
            // maskEditControlAuthNumber
            // 
            this.maskEditControlAuthNumber.BackColorNumber = System.Drawing.SystemColors.Window;
            this.maskEditControlAuthNumber.EditButtonEnabled = true;
            resources.ApplyResources(this.maskEditControlAuthNumber, "maskEditControlAuthNumber");
            this.maskEditControlAuthNumber.MaskCharacter = '*';
            this.maskEditControlAuthNumber.Name = "maskEditControlAuthNumber";
            this.maskEditControlAuthNumber.Number = null;
            this.maskEditControlAuthNumber.ShowButtonEnabled = true;
            this.maskEditControlAuthNumber.ShowButtonVisible = true;
            this.maskEditControlAuthNumber.UnMaskLastFourCharacters = false;
            // 
            // lblAuthorizationNumber
            // 
            resources.ApplyResources(this.lblAuthorizationNumber, "lblAuthorizationNumber");
            this.lblAuthorizationNumber.Name = "lblAuthorizationNumber";
            // 
            // pnlPayTerms
            // 
            resources.ApplyResources(this.pnlPayTerms, "pnlPayTerms");
            this.pnlPayTerms.Controls.Add(this.lblPayTerms);
            this.pnlPayTerms.Controls.Add(this.txtPayTerms);
            this.pnlPayTerms.Controls.Add(this.btnPayTerms);
            this.pnlPayTerms.Name = "pnlPayTerms";
            // 
            // lblPayTerms
            // 
            resources.ApplyResources(this.lblPayTerms, "lblPayTerms");
            this.lblPayTerms.Name = "lblPayTerms";
            // 
            // txtPayTerms
            // 
            resources.ApplyResources(this.txtPayTerms, "txtPayTerms");
            this.txtPayTerms.Name = "txtPayTerms";
            this.txtPayTerms.ReadOnly = true;
            this.txtPayTerms.TextChanged += new System.EventHandler(this.txtPayTerms_TextChanged);
            // 
            // btnPayTerms
            // 
            resources.ApplyResources(this.btnPayTerms, "btnPayTerms");
            this.btnPayTerms.Name = "btnPayTerms";
            this.btnPayTerms.UseVisualStyleBackColor = true;
            this.btnPayTerms.Click += new System.EventHandler(this.btnPayTerms_Click);
            // 
            // MasterControlQuoteBillingInfo
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlRightColumn);
            this.Controls.Add(this.pnlLeftColumn);
            this.Name = "MasterControlQuoteBillingInfo";
            this.Enter += new System.EventHandler(this.MasterControlQuoteBillingInfo_Enter);
            this.Leave += new System.EventHandler(this.MasterControlQuoteBillingInfo_Leave);
            this.pnlLeftColumn.ResumeLayout(false);
            this.pnlLeftColumn.PerformLayout();
            this.grpTaxCode.ResumeLayout(false);
            this.grpTaxCode.PerformLayout();
            this.pnlTaxExemptNumber.ResumeLayout(false);
            this.pnlTaxExemptNumber.PerformLayout();
            this.pnlTaxAmount.ResumeLayout(false);
            this.pnlTaxAmount.PerformLayout();
            this.pnlTaxRate.ResumeLayout(false);
            this.pnlTaxRate.PerformLayout();
            this.pnlTaxableSubtotal.ResumeLayout(false);
            this.pnlTaxableSubtotal.PerformLayout();
            this.pnlNonTaxableSubTotal.ResumeLayout(false);
            this.pnlNonTaxableSubTotal.PerformLayout();
            this.pnlLaborTax.ResumeLayout(false);
            this.pnlLaborTax.PerformLayout();
            this.pnlFreightTax.ResumeLayout(false);
            this.pnlFreightTax.PerformLayout();
            this.pnlTaxCode.ResumeLayout(false);
            this.pnlTaxCode.PerformLayout();
            this.grpCustomerPricing.ResumeLayout(false);
            this.grpCustomerPricing.PerformLayout();
            this.pnlLaborAmount.ResumeLayout(false);
            this.pnlLaborAmount.PerformLayout();
            this.pnlLaborPercent.ResumeLayout(false);
            this.pnlLaborPercent.PerformLayout();
            this.pnlFreightAmount.ResumeLayout(false);
            this.pnlFreightAmount.PerformLayout();
            this.pnlFreightPercent.ResumeLayout(false);
            this.pnlFreightPercent.PerformLayout();
            this.pnlAfterPaymentDiscounts.ResumeLayout(false);
            this.pnlAfterPaymentDiscounts.PerformLayout();
            this.pnlPaymentDiscount.ResumeLayout(false);
            this.pnlPaymentDiscount.PerformLayout();
            this.pnlNetBeforePaymentDiscount.ResumeLayout(false);
            this.pnlNetBeforePaymentDiscount.PerformLayout();
            this.pnlNonDiscountableAmount.ResumeLayout(false);
            this.pnlNonDiscountableAmount.PerformLayout();
            this.pnlDiscount.ResumeLayout(false);
            this.pnlDiscount.PerformLayout();
            this.pnlDiscountableAmount.ResumeLayout(false);
            this.pnlDiscountableAmount.PerformLayout();
            this.pnlTotalListPrice.ResumeLayout(false);
            this.pnlTotalListPrice.PerformLayout();
            this.pnlRightColumn.ResumeLayout(false);
            this.gbOrderSummary.ResumeLayout(false);
            this.pnlTotalsAndPaymentInfo.ResumeLayout(false);
            this.pnlTotalsAndPaymentInfo.PerformLayout();
            this.gbPaymentDetails.ResumeLayout(false);
            this.gbPaymentDetails.PerformLayout();
            this.pnlAccountNumber.ResumeLayout(false);
            this.pnlAccountNumber.PerformLayout();
            this.pnlAuthorizationNumber.ResumeLayout(false);
            this.pnlAuthorizationNumber.PerformLayout();
            this.pnlPayTerms.ResumeLayout(false);
            this.pnlPayTerms.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

		#region Public Methods

		/// <summary>
		/// Initialize sets the quote for this control, then loads the controls
		/// and calculates the billing fields.
		/// </summary>
        public void Initialize(clsQuotation oQuote, AProgrammingPoints oProgrammingPoints)
		{
			// Loading stays on through the whole setup so the text changes made by ClearFields,
			// LoadControls and CalculateFields do not mark the quote dirty.
			m_bLoading = true;
			m_bIsDirty = false;
			m_bNetBeforePaymentDiscountChanged = false;
            // Text boxes are emptied before the null check, so a null quote returns with a blank
            // tab and keeps whatever quote m_oQuote already held.
            ClearFields();


            if (oQuote == null)
            {
                return;
            }
            else
            {
                m_oQuote = oQuote;
            }

            // A missing payment record is created with the application's rounding settings, which
            // needs m_oAppObject to be set already.
            if (m_oQuote.PaymentInformation == null)
            {
                m_oQuote.PaymentInformation = new PaymentInformation(m_oAppObject.AppConfig.RoundPricesBeforeStoring, m_oAppObject.AppConfig.PercentRoundingPrecision);
            }

            m_iCustomerPaymentTermsID = m_oQuote.CustomerPaymentTermsID;

			txtTaxCode.ReadOnly = true;
			txtTaxRatePercent.ReadOnly = true;
   
			// Each load restarts in General mode, so an earlier target price mode does not carry
			// into a newly loaded quote.
			m_eLastType = BillingTabCalculationTypeEnum.General;
		
            LoadControls();
          	
			// General mode never calls the programming points, which is why they can be stored
			// only after this first calculation.
			CalculateFields(BillingTabCalculationTypeEnum.General);
            m_oProgrammingPoints = oProgrammingPoints;
            // The pricing group is relabeled only for two-step quotes and only for users who hold
            // the TwoStep permission.
            if (oQuote.QuoteType == QuoteTypes.TwoStep && m_oAppObject.User.ValidateSecurity("TwoStep"))
            {
                this.grpCustomerPricing.Text = "Two-Step Pricing";
            }

            m_bLoading = false;
        }

        /// <summary>
        /// Write-only; besides storing the object it caches the two number-viewing permissions, and
        /// it reloads the controls only when a quote is already present.
        /// </summary>
        public clsApplicationObject AppObject
        {
            set
            {
                m_oAppObject = value;
                m_IsUserAbleToSeeAuthNumber = m_oAppObject.User.ValidateSecurity("ViewAuthorizationNumbers");
                m_IsUserAbleToSeeAccountNumber = m_oAppObject.User.ValidateSecurity("ViewAccountNumbers");
                if (m_oQuote == null)
                {
                    return;
                }
                this.LoadControls();
            }
        }

		/// <summary>
		/// Returns the dirty data on the terms, tax and payment controls
		/// </summary>
		public void AcquireDirtyData()
		{
			// Copies text box values back to the quote only after the user has worked with the
			// tab; before that the quote keeps its own values.
			if (m_ControlUsed)
			{
				// A parse failure ends the copy at that field with no message, and assignments
				// already made stay on the quote.
				try 
				{
					// The payment discount percent is parsed without currency style, as a plain
					// number such as 2 or 2.5.
					m_oQuote.PaymentDiscountPercent = double.Parse(txtPaymentDiscountPercent.Text);
					m_oQuote.PaymentDiscountAmount = double.Parse(txtPaymentDiscountAmount.Text, System.Globalization.NumberStyles.Currency);

					m_oQuote.CustomerPaymentTermsID = m_iCustomerPaymentTermsID;

                    // When payments are taken in the system the payment control's record replaces
                    // the quote's, so the tax exempt number below lands on that record.
                    if (m_oAppObject.AppConfig.PaymentsTakenInSystem)
                    {
                        m_oQuote.PaymentInformation = paymentControl1.PaymentInfo;
                    }

				    m_oQuote.PaymentInformation.TaxExemptNumber = txtTaxExemptNumber.Text;

				    if (m_oQuote.QuoteType != QuoteTypes.TwoStep)
				    {
                        // Counts the direct line items of every master; a double keeps the
                        // per-item share fractional, so freight of 100 over 3 items gives
                        // 33.333... each.
                        double itemcount = 0;
					    foreach (clsLineItemMaster lineItemMaster in m_oQuote.LineItemMasters)
                        {
                            itemcount += lineItemMaster.LineItems.Count;
                        }

                        foreach (clsLineItemMaster lineItemMaster in m_oQuote.LineItemMasters)
					    {
						    foreach (clsLineItem lineItem in lineItemMaster.LineItems)
						    {
							    // Every line item gets the same percent, entered as a whole number
							    // and stored as a fraction (5 becomes 0.05), and an equal share of
							    // the freight and labor amounts.
							    lineItem.FreightPct = float.Parse(txtFreightPercent.Text) * 0.01F;
							    lineItem.FreightCharge = double.Parse(txtFreightAmount.Text, System.Globalization.NumberStyles.Currency) / itemcount;
							    lineItem.LaborBucketPct = float.Parse(txtLaborPercent.Text) * 0.01F;
							    lineItem.LaborBucketAmt = double.Parse(txtLaborAmount.Text, System.Globalization.NumberStyles.Currency) / itemcount;
							    lineItem.LaborTaxable = chkLaborTax.Checked;
							    lineItem.FreightTaxable = chkFreightTax.Checked;
							    // Each line item receives the full tax amount rather than a share;
							    // the text is parsed as float, then widened to double.
							    lineItem.Tax1 = (double) float.Parse(txtTaxAmount.Text, System.Globalization.NumberStyles.Currency);
							}
						}
					}
				}
				catch {}
			}
		}


		#endregion


		#region Private UI Shared Methods
		
		/// <summary>
		/// This exposed cleartext function is used to recalculate ALL fields
		/// and data across the quote (except very basic line item info)
		/// </summary>
		public void CalculateFields(BillingTabCalculationTypeEnum eType)
		{
			//used to determine if the pnlNetBeforePaymentDiscount is read only
			bool bIsBooked = (m_oQuote != null && m_oQuote.BookDate > DateTime.MinValue);

			// The && above keeps bIsBooked from reading BookDate on a null quote. The steps then
			// run in order: reload tax fields, resolve the mode, set terms and enablement, sum
			// line prices, optionally re-price for a target, apply the payment discount, split
			// taxable and non-taxable amounts, add tax, then work out the amount due. A validation
			// message returns early and leaves later boxes with their previous text.
			if (m_oQuote == null)
			{
				return;
			}

            // With PO functionality on, CPC, corporate account and contractor users can never edit
            // the target net price, and other users can edit it only until the quote is booked.
            if (m_oAppObject.AppConfig.EnablePOFunctionality)
            {
                if (m_oAppObject.User.ValidateSecurity(@"CPCUser") || m_oAppObject.User.ValidateSecurity(@"CorporateAccountUser") || m_oAppObject.User.ValidateSecurity(m_oAppObject.AppConfig.ContractorSecuritySetting))
                {
                    txtNetBeforePaymentDiscount.ReadOnly = true;
                    txtNetBeforePaymentDiscount.BackColor = SystemColors.Control;
                }
                else
                {
                    txtNetBeforePaymentDiscount.ReadOnly = bIsBooked;
                    if (bIsBooked)
                    {
                        txtNetBeforePaymentDiscount.BackColor = SystemColors.Control;
                    }
                    else
                    {
                        txtNetBeforePaymentDiscount.BackColor = SystemColors.Window;
                    }
                }

                txtTaxExemptNumber.Text = m_oQuote.PaymentInformation.TaxExemptNumber;
                
                txtTaxRatePercent.Text = this.m_oQuote.TaxRatePercent.ToString();

                // The tax code is looked up again on each recalculation when an id is set;
                // otherwise an empty code object is used, whose MustTax then decides nothing is
                // forced taxable.
                if (m_oQuote.CustomerTaxCodeID > 0)
                {
                    m_oTaxCode = m_oAppObject.DataAccess.GetTaxCodeBilling(m_oQuote.CustomerTaxCodeID);
                    this.txtTaxCode.Text = m_oTaxCode.Code;
                }
                else
                {
                    m_oTaxCode = new TaxCodeBilling();
                    this.txtTaxCode.Text = m_oTaxCode.Code;
                }
            }

			// For example, after a TargetPrice call, a later field edit passes UsePreviousType and
			// runs TargetPrice again against the current target price text.
			if (eType == BillingTabCalculationTypeEnum.UsePreviousType)
			{
				eType = m_eLastType;
			}
			else
			{
				m_eLastType = eType;
			}
			//*****************************************
			//  Set Selected Payment terms
			//*****************************************

			if (m_iCustomerPaymentTermsID != 0)
			{
				// The name is looked up from the data layer on every recalculation and is empty
				// when no term is found for the id.
				txtPayTerms.Text = this.GetPaymentTermName(m_iCustomerPaymentTermsID);
			}
			else
				this.txtPayTerms.Text = "";
			

			//************************************************
			//  Tax Code - validate user access and set selected name
			//************************************************
			

			if (m_oQuote.ClientID == Guid.Empty)
			{
				// With no client on the quote, tax code selection is disabled and the code text is
				// cleared.
				this.grpTaxCode.Enabled = false;
				this.txtTaxCode.Text = "";
			}
			else
			{
				this.grpTaxCode.Enabled = true;
			}
			
			// A quote with no line item masters has nothing to price, so the pricing, totals and
			// payment areas are disabled.
			if (m_oQuote.LineItemMasters.Count == 0)
			{
				this.grpCustomerPricing.Enabled = false;
				this.pnlTotalsAndPaymentInfo.Enabled = false;
				this.paymentControl1.Enabled = false;
				this.pnlPayTerms.Enabled    = false;
				this.pnlAccountNumber.Enabled = false;
				this.pnlAuthorizationNumber.Enabled = false;
				this.txtAmountDue.Text = "";
				this.txtTotalPrice.Text = "";
			}
			else
			{
				this.grpCustomerPricing.Enabled = true;
				this.pnlTotalsAndPaymentInfo.Enabled = true;
				this.paymentControl1.Enabled = true;
				this.pnlPayTerms.Enabled   = true;
				this.pnlAccountNumber.Enabled = true;
				this.pnlAuthorizationNumber.Enabled = true;
			}

			// Any calculation outside loading counts as use of the control, which allows
			// AcquireDirtyData to write back.
			if (!m_bLoading)
			{
				m_ControlUsed = true;
			}
			
			double dTotalListPrice = 0;
			double dTaxableSubTotal = 0;
			double dNonTaxableSubTotal = 0;
			double dSubTotalBeforePaymentDiscount = 0;
			double dTotalDiscountableAmount = 0;
			double dTotalNonDiscountableAmount = dTotalListPrice - dTotalDiscountableAmount;
			double dNetBeforePaymentDiscount = 0;
			double dTotalLeftOverAmount = 0;
			// These four take the values of the last line item visited rather than a sum, so after
			// the loop they hold the final line item's freight and labor settings.
			double dFreightChargePerLineItem = 0;
			double dFreightPctPerLineItem = 0;
			double dLaborChargePerLineItem = 0;
			double dLaborPctPerLineItem = 0;
			foreach (clsLineItemMaster lineItemMaster in m_oQuote.LineItemMasters)
			{
				foreach (clsLineItem lineItem in lineItemMaster.LineItems)
				{
                    // Each call adds the line item's amounts into the running totals passed by
                    // ref, so the totals cover all line items of all masters.
                    Pricing.GetExtPricingForNetTarget(lineItem, m_oQuote.QuoteType == QuoteTypes.TwoStep,
														ref dTotalListPrice, ref dNetBeforePaymentDiscount,
														ref dTotalDiscountableAmount, ref dTotalLeftOverAmount);
                    // For non-two-step quotes the checkbox states are pushed onto every line item
                    // at each recalculation, so a checkbox change reaches the line items the next
                    // time the fields are calculated.
                    if (m_oQuote.QuoteType != QuoteTypes.TwoStep)
                    {
                        dFreightChargePerLineItem = lineItem.FreightCharge;
                        dFreightPctPerLineItem = lineItem.FreightPct;
                        dLaborChargePerLineItem = lineItem.LaborBucketAmt;
                        dLaborPctPerLineItem = lineItem.LaborBucketPct;
                        lineItem.LaborTaxable = chkLaborTax.Checked;
                        lineItem.FreightTaxable = chkFreightTax.Checked;
                    }
				}
            }

			// General mode shows the net computed from the line items.
			if (eType == BillingTabCalculationTypeEnum.General)
			{
				dSubTotalBeforePaymentDiscount = dNetBeforePaymentDiscount;
			}
			else if (eType == BillingTabCalculationTypeEnum.TargetPrice)
			{
				try
				{
					// The target is parsed with currency style, so text such as $1,250.00 reads as
					// 1250.
					dSubTotalBeforePaymentDiscount = double.Parse(txtNetBeforePaymentDiscount.Text, System.Globalization.NumberStyles.Currency);
				}
				catch
				{
					MessageBox.Show(WeltaRia.CenterpointQuoteControlsResources.Strings.PleaseEnterAValidValueForTheTargetPrice, WeltaRia.CenterpointQuoteControlsResources.Strings.PriceValidation, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					return;
				}
			
				double dMarkupPct = 0;

				// A markup percent is solved only when something is discountable; with nothing
				// discountable the computed net stands and dMarkupPct stays 0.
				if (dTotalDiscountableAmount != 0)
				{
                    Pricing.GetMarkupPctForNetTarget((m_oQuote.MarkupType == MarkupTypes.Percent),
						m_oAppObject.AppConfig.PercentRoundingPrecision,
						dTotalDiscountableAmount,
						dSubTotalBeforePaymentDiscount,
                        dTotalListPrice,
						ref dMarkupPct,
						ref dFreightChargePerLineItem,
						ref dLaborChargePerLineItem);
				}
				else
				{
					dSubTotalBeforePaymentDiscount = dNetBeforePaymentDiscount;
					txtNetBeforePaymentDiscount.Text = dSubTotalBeforePaymentDiscount.ToString("C");
				}
					
				// The subtotal is rebuilt below from the re-priced masters, so the shown net is
				// what the line items actually reach, which rounding can keep a little off the
				// target.
				dSubTotalBeforePaymentDiscount = 0;

                // For each master, the markup is applied down through its items, then the margin
                // is updated between the Before and After programming points so custom code sees
                // the quote on both sides of the update.
                for (int i = 0; i < m_oQuote.LineItemMasters.Count; i++)
                {
                    clsLineItemMaster lineitemMaster = m_oQuote.LineItemMasters[i];
                    Pricing.ApplyDiscountRecursively(m_oQuote, lineitemMaster, dMarkupPct);
                    var parameters = new BeforeUpdateMarginParameters(BeforeUpdateMarginParametersTypes.LineItemMaster, m_oQuote, lineitemMaster, null, m_oAppObject);
                    this.m_oProgrammingPoints.BeforeUpdateMargin(parameters);
                    m_oAppObject.UpdateMarginFromQuote(lineitemMaster, m_oQuote, true, m_oAppObject.UseCustomerListPriceCodes(m_oQuote.ClientID));
                    var afterParameters = new AfterUpdateMarginParameters(AfterUpdateMarginParametersTypes.LineItemMaster, m_oQuote, lineitemMaster, null, m_oAppObject);
                    this.m_oProgrammingPoints.AfterUpdateMargin(afterParameters);
					dSubTotalBeforePaymentDiscount += Pricing.GetNetBeforePaymentDiscountAmount(m_oQuote, lineitemMaster);
				}
                // Tiered promotions are applied once after every master is re-priced, using the
                // same customer list price code setting.
                PricingHelper.UpdateMarginWithTieredPromotion(m_oProgrammingPoints, m_oQuote, m_oAppObject, m_oAppObject.UseCustomerListPriceCodes(m_oQuote.ClientID));
				txtNetBeforePaymentDiscount.Text = dSubTotalBeforePaymentDiscount.ToString("C");
			}

		
			txtTotalListPrice.Text = dTotalListPrice.ToString("C");
			txtDiscountableAmount.Text = dTotalDiscountableAmount.ToString("C");
            //added check to display Nondiscountable and labor and freight for STeP style pricing
			if (m_oQuote.QuoteType == QuoteTypes.TwoStep)
			{
				// The non-discountable amount is shown only on two-step quotes.
				txtNonDiscountableAmount.Text = dTotalNonDiscountableAmount.ToString("C");

			}
            
		    // The discount fraction is shown as a whole percent, so 0.125 displays as 12.5.
		    txtDiscountPercent.Text = (m_oQuote.CalculateDiscountPercent() * 100).ToString();
		    txtDiscountAmount.Text = m_oQuote.CalculateDiscountAmount().ToString("C");

			//set dNetBeforePaymentDiscount in text box
            txtNetBeforePaymentDiscount.Text = dSubTotalBeforePaymentDiscount.ToString("C");
            // Writing the text above fires TextChanged, which sets this flag outside loading;
            // clearing it here keeps the Leave handler from treating the program's own write as a
            // new target.
            m_bNetBeforePaymentDiscountChanged = false;

            // Example: a percent of 2 on a subtotal of 1000 gives a payment discount of 2 × 1000 ×
            // 0.01 = 20.
            if (txtPaymentDiscountPercent.Text.Length > 0)
			{
				try
				{
					m_oQuote.PaymentDiscountPercent = double.Parse(txtPaymentDiscountPercent.Text);
				}
				catch
				{
					MessageBox.Show(WeltaRia.CenterpointQuoteControlsResources.Strings.PleaseEnterAValidValueForThePaymentDiscountPercent,WeltaRia.CenterpointQuoteControlsResources.Strings.PriceValidation, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					return;
				}
				
				m_oQuote.PaymentDiscountAmount = (m_oQuote.PaymentDiscountPercent * dSubTotalBeforePaymentDiscount) * .01;
			}
			else
			{
				// An empty percent box means no payment discount, and the box is refilled with 0.
				m_oQuote.PaymentDiscountAmount = 0;
				m_oQuote.PaymentDiscountPercent = 0;
				txtPaymentDiscountPercent.Text = m_oQuote.PaymentDiscountPercent.ToString();
			}
			
			txtPaymentDiscountAmount.Text = m_oQuote.PaymentDiscountAmount.ToString("C");

			// Example: 1000 less a 20 payment discount leaves 980.
			double dAfterPaymentDiscounts = dSubTotalBeforePaymentDiscount - m_oQuote.PaymentDiscountAmount;
						
			txtAfterPaymentDiscounts.Text = dAfterPaymentDiscounts.ToString("C");
            //*******************************************
            //  Handle flexible pricing strucure for two-step
            //  and load/freight/labor for original quote
            //*******************************************

            txtFreightAmount.Text = dFreightChargePerLineItem.ToString("C");
		    txtFreightPercent.Text = dFreightPctPerLineItem.ToString();

			txtLaborAmount.Text = dLaborChargePerLineItem.ToString("C");
			txtLaborPercent.Text = dLaborPctPerLineItem.ToString();
        
			//***************************************
			//  Clear out taxable/nontaxable subtotals
			//***************************************
			
			dTaxableSubTotal = 0;
			// Both subtotals restart from zero here; the sums below come from the line items and
			// the freight and labor settings.
			dNonTaxableSubTotal = 0;

			//***************************************
			//  handle taxable/nontaxable portions
			//  of the subtotal.
			//***************************************

            foreach (clsLineItemMaster lineItemMaster in m_oQuote.LineItemMasters)
            {
                foreach (clsLineItem lineItem in lineItemMaster.LineItems)
                {
                    // A line item counts as taxable when its customer is taxable or the tax code
                    // forces tax; two-step quotes sum the two-step extended price, others the
                    // customer extended price.
                    if (lineItem.CustomerIsTaxable || (m_oTaxCode != null && m_oTaxCode.MustTax))
                    {
                        dTaxableSubTotal += m_oQuote.QuoteType == QuoteTypes.TwoStep ? lineItem.TwoStepExtendedPrice : lineItem.CustomerExtendedPrice;
                    }
                    else
                    {
                        dNonTaxableSubTotal += m_oQuote.QuoteType == QuoteTypes.TwoStep ? lineItem.TwoStepExtendedPrice : lineItem.CustomerExtendedPrice;
                    }
                    //labor added to subtotal and freignt is checked for inventory freight type(CP32089)                        
                        foreach (var LI in lineItem.LineItems)
                        {
                            // Nested labor bucket items add their extended price to the same
                            // taxable or non-taxable side under the same rule.
                            if (LI.ConfiguratorType == ConfiguratorTypes.LaborBucket)
                            {
                                if (LI.CustomerIsTaxable || (m_oTaxCode != null && m_oTaxCode.MustTax))
                                {
                                    dTaxableSubTotal += m_oQuote.QuoteType == QuoteTypes.TwoStep ? LI.TwoStepExtendedPrice : LI.CustomerExtendedPrice;
                                }
                                else
                                {
                                    dNonTaxableSubTotal += m_oQuote.QuoteType == QuoteTypes.TwoStep ? LI.TwoStepExtendedPrice : LI.CustomerExtendedPrice;
                                }
                            }
                            // Nested freight items add extended price times quantity, so a
                            // quantity of 2 at an extended price of 15 adds 30.
                            if ((LI.ConfiguratorType == ConfiguratorTypes.InventoryFreight || LI.ConfiguratorType == ConfiguratorTypes.Freight))
                            {
                                if (LI.CustomerIsTaxable || (m_oTaxCode != null && m_oTaxCode.MustTax))
                                {
                                    dTaxableSubTotal += LI.Quantity * (m_oQuote.QuoteType == QuoteTypes.TwoStep ? LI.TwoStepExtendedPrice : LI.CustomerExtendedPrice);
                                }
                                else
                                {
                                    dNonTaxableSubTotal += LI.Quantity * (m_oQuote.QuoteType == QuoteTypes.TwoStep ? LI.TwoStepExtendedPrice : LI.CustomerExtendedPrice);
                                }
                            }
                        }
                }
            }

            // Both subtotals take the same payment discount; at 2 percent a taxable 500 becomes
            // 500 × 0.98 = 490.
            dTaxableSubTotal = dTaxableSubTotal * (1 - (m_oQuote.PaymentDiscountPercent * .01));
            dNonTaxableSubTotal = dNonTaxableSubTotal * (1 - (m_oQuote.PaymentDiscountPercent * .01));

            // Freight is the after-discount total times the last line item's freight fraction plus
            // its charge, so 980 × 0.05 + 10 = 59; the checkbox picks the side, and with rounding
            // on the sum is rounded to cents, halves away from zero, so 60.125 becomes 60.13.
            if (chkFreightTax.Checked)
            {
                if (m_oAppObject.AppConfig.RoundPricesBeforeStoring)
                {
                    dTaxableSubTotal += Math.Round(dAfterPaymentDiscounts * dFreightPctPerLineItem + dFreightChargePerLineItem, 2, MidpointRounding.AwayFromZero);
                }
                else
                {
                    dTaxableSubTotal += dAfterPaymentDiscounts * dFreightPctPerLineItem + dFreightChargePerLineItem;
                }
            }
            else
            {
                if (m_oAppObject.AppConfig.RoundPricesBeforeStoring)
                {
                    dNonTaxableSubTotal += Math.Round(dAfterPaymentDiscounts * dFreightPctPerLineItem + dFreightChargePerLineItem, 2, MidpointRounding.AwayFromZero);
                }
                else
                {
                    dNonTaxableSubTotal += dAfterPaymentDiscounts * dFreightPctPerLineItem + dFreightChargePerLineItem;
                }

            }

            // Labor follows the same formula and rounding as freight, with the labor checkbox
            // choosing the side.
            if (chkLaborTax.Checked)
            {
                if (m_oAppObject.AppConfig.RoundPricesBeforeStoring)
                {
                    dTaxableSubTotal += Math.Round(dAfterPaymentDiscounts * dLaborPctPerLineItem + dLaborChargePerLineItem, 2, MidpointRounding.AwayFromZero);
                }
                else
                {
                    dTaxableSubTotal += dAfterPaymentDiscounts * dLaborPctPerLineItem + dLaborChargePerLineItem;
                }
            }
            else
            {
                if (m_oAppObject.AppConfig.RoundPricesBeforeStoring)
                {
                    dNonTaxableSubTotal += Math.Round(dAfterPaymentDiscounts * dLaborPctPerLineItem + dLaborChargePerLineItem, 2, MidpointRounding.AwayFromZero);
                }
                else
                {
                    dNonTaxableSubTotal += dAfterPaymentDiscounts * dLaborPctPerLineItem + dLaborChargePerLineItem;
                }

            }
            
			txtTaxableSubtotal.Text = dTaxableSubTotal.ToString("C");
			txtNonTaxableSubtotal.Text = dNonTaxableSubTotal.ToString("C");
						
            
			// Despite its name this holds a fraction: a box showing 7.5 yields 0.075.
			double dTaxRateInPercent = 0;
            
            //if the quote has a tax code set then use it and get the tax code object to send to grabtaxrate
            if(m_oQuote.CustomerTaxCodeID > 0)
            {
                // With a tax code set, GrabTaxRateAndCalculate rewrites the tax rate percent and
                // amount boxes read below, so a tax code replaces anything typed into them.
                this.GrabTaxRateAndCalculate(m_oAppObject.DataAccess.GetTaxCodeBilling(m_oQuote.CustomerTaxCodeID));
            }

            //if tax code is also blank then just use the current amount in the tax rate text box, user can fiddle with this if they want.
			if (txtTaxRatePercent.Text.Length > 0)
			{
				try
				{
					dTaxRateInPercent = double.Parse(txtTaxRatePercent.Text) * .01;
				}
				catch
				{
					MessageBox.Show(WeltaRia.CenterpointQuoteControlsResources.Strings.PleaseEnterAValidValueForTheTaxRatePercent,WeltaRia.CenterpointQuoteControlsResources.Strings.PriceValidation, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					return;
				}
			}

			// A precision of -1 turns rounding off; otherwise the fraction is rounded to that many
			// digits and shown again times 100, so a precision of 4 keeps two decimals of the
			// shown percent, as in 0.0725 shown as 7.25.
			if (m_oAppObject.AppConfig.PercentRoundingPrecision != -1)
			{
                dTaxRateInPercent = Math.Round(dTaxRateInPercent, m_oAppObject.AppConfig.PercentRoundingPrecision, MidpointRounding.AwayFromZero);
				txtTaxRatePercent.Text = (dTaxRateInPercent * 100).ToString();
			}
			
			// The dollar tax comes from the box text, which GrabTaxRateAndCalculate or
			// LoadControls wrote.
			double dTaxRateInDollars = double.Parse(txtTaxRate.Text, System.Globalization.NumberStyles.Currency);

			//control rounding along the lines of how its done in panorama
			if (m_oAppObject.AppConfig.RoundPricesBeforeStoring)
			{
				dTaxRateInDollars = Math.Round(dTaxRateInDollars, 2, MidpointRounding.AwayFromZero);
			}
		
			txtTaxRate.Text = dTaxRateInDollars.ToString("C");

			double dTaxAmount;
			
			// A blank tax amount counts as zero and the box is refilled with a zero currency
			// value.
			if (txtTaxAmount.Text.Length > 0)
			{
				try
				{
					dTaxAmount = double.Parse(txtTaxAmount.Text, System.Globalization.NumberStyles.Currency);
				}
				catch
				{
					MessageBox.Show(WeltaRia.CenterpointQuoteControlsResources.Strings.PleaseEnterAValidValueForTheTaxAmount, WeltaRia.CenterpointQuoteControlsResources.Strings.PriceValidation, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					return;
				}
			}
			else
			{
				dTaxAmount = 0;
				txtTaxAmount.Text = dTaxAmount.ToString("C");
			}

			//control rounding along the lines of how its done in panorama
			if (m_oAppObject.AppConfig.RoundPricesBeforeStoring)
			{
				dTaxAmount = Math.Round(dTaxAmount, 2, MidpointRounding.AwayFromZero);
				txtTaxAmount.Text = dTaxAmount.ToString("C");
			}

			// Example: 980 after payment discount plus 73.50 tax plus 0 extra tax amount gives
			// 1053.50.
			double dTotalPrice = dAfterPaymentDiscounts + dTaxRateInDollars + dTaxAmount;
			txtTotalPrice.Text = dTotalPrice.ToString("C");

			double dDepositReceived = 0;

			// A deposit that does not parse is taken as 0 with no message.
			if (txtDepositReceived.Text.Length > 0)
			{

				try
				{
					dDepositReceived = double.Parse(txtDepositReceived.Text, System.Globalization.NumberStyles.Currency);
				}
				catch {}
				
				//control rounding along the lines of how its done in panorama
				if (m_oAppObject.AppConfig.RoundPricesBeforeStoring)
				{
					dDepositReceived = Math.Round(dDepositReceived, 2, MidpointRounding.AwayFromZero);
					txtDepositReceived.Text = dDepositReceived.ToString("C");
				}
			}

			// Example: a total of 1053.50 less a 200 deposit leaves 853.50 due.
			double dAmountDue = dTotalPrice - dDepositReceived;
			this.txtAmountDue.Text = dAmountDue.ToString("C");

			if (m_oAppObject.AppConfig.PaymentsTakenInSystem)
			{
				// Both sides are rounded to cents first, so a payment of 853.49 against 853.50 due
				// shows red and an exact match shows green.
				if (Math.Round(this.paymentControl1.PaymentInfo.Amount,2) < Math.Round(dAmountDue,2))
				{
					this.txtAmountDue.BackColor = Color.DarkRed;
					this.txtAmountDue.ForeColor = Color.White;
				}
				else
				{
					this.txtAmountDue.BackColor = Color.DarkGreen;
					this.txtAmountDue.ForeColor = Color.White;
				}

				// A tax exempt number is copied to the payment record only when the record has
				// none yet, and a record with no payment method then becomes a cash payment dated
				// today.
				if (this.txtTaxExemptNumber.Text.Length > 0 && m_oQuote.PaymentInformation.TaxExemptNumber.Length == 0)
				{
					m_oQuote.PaymentInformation.TaxExemptNumber = this.txtTaxExemptNumber.Text;
					if (m_oQuote.PaymentInformation.PaymentMethod == PaymentMethodEnum.None)
					{
						m_oQuote.PaymentInformation.PaymentMethod = PaymentMethodEnum.Cash;
						m_oQuote.PaymentInformation.PaymentDate = DateTime.Today;
					}
				}
			}
            // Dirty notification fires only after a real user edit, never during a load.
            if (!m_bLoading && m_bIsDirty)
            {
                this.SetQuoteDirty();
            }
		}

        /// <summary>
        /// Opens a number entry dialog; on OK the number goes to both the quote's payment record,
        /// created if missing, and the masked box, while Cancel leaves both unchanged.
        /// </summary>
        void maskEditControlAuthNumber_NumberEdit()
        {
            FormNumberEntry dialog = new FormNumberEntry(this.ParentForm.Icon, "Enter an authorization number", 50, "");
            if (dialog.ShowDialog(this) == DialogResult.OK)
            {
                if (m_oQuote.PaymentInformation == null)
                {
                    m_oQuote.PaymentInformation = new PaymentInformation(m_oAppObject.AppConfig.RoundPricesBeforeStoring, m_oAppObject.AppConfig.PercentRoundingPrecision);
                }

                m_oQuote.PaymentInformation.AuthorizationNumber = dialog.Number;
                this.maskEditControlAuthNumber.Number = dialog.Number;
            }
        }

        /// <summary>
        /// Same flow as the authorization number editor, for the account number.
        /// </summary>
        void maskEditControlAccountNumber_NumberEdit()
        {
            FormNumberEntry dialog = new FormNumberEntry(this.ParentForm.Icon, "Enter an account number", 50, "");
            if (dialog.ShowDialog(this) == DialogResult.OK)
            {
                if (m_oQuote.PaymentInformation == null)
                {
                    m_oQuote.PaymentInformation = new PaymentInformation(m_oAppObject.AppConfig.RoundPricesBeforeStoring, m_oAppObject.AppConfig.PercentRoundingPrecision);
                }

                m_oQuote.PaymentInformation.AccountNumber = dialog.Number;
                this.maskEditControlAccountNumber.Number = dialog.Number;
            }
        }

        private void EnableDisableNumbers()
        {
            if (m_oQuote != null)
            {
                // Stored numbers may be edited only while the quote is open (None), or never with
                // no quote.
                if (m_oQuote.Status == QuoteStatus.None)
                {
                    maskEditControlAccountNumber.EditButtonEnabled = true;
                    maskEditControlAuthNumber.EditButtonEnabled = true;
                }
                else
                {
                    maskEditControlAccountNumber.EditButtonEnabled = false;
                    maskEditControlAuthNumber.EditButtonEnabled = false;
                }
            }
            else
            {
                maskEditControlAccountNumber.EditButtonEnabled = false;
                maskEditControlAuthNumber.EditButtonEnabled = false;
            }

            // Finance is detected from the shown term name, trimmed and lower-cased, so " Finance
            // " matches; both number panels appear only for finance terms.
            bool bIsFinance = false;
            if (this.txtPayTerms.Text.Trim().ToLower() == "finance")
            {
                bIsFinance = true;
            }

            // Both shown states enable the panel for finance terms, and the show button appears
            // only for users with the view permission read in the AppObject setter.
            switch (m_oAppObject.AppConfig.ShowAuthorizationNumberOnBillingTab)
            {
                case ControlStateEnum.EnabledShown:
                    if (bIsFinance)
                    {
                        pnlAuthorizationNumber.Visible = true;
                        pnlAuthorizationNumber.Enabled = true;
                        lblAuthorizationNumber.Visible = true;
                        maskEditControlAuthNumber.Visible = true;
                        maskEditControlAuthNumber.BackColorNumber = SystemColors.Control;
                        maskEditControlAuthNumber.ShowButtonVisible = m_IsUserAbleToSeeAuthNumber;
                    }
                    else
                    {
                        pnlAuthorizationNumber.Visible = false;
                    }
                    break;
                case ControlStateEnum.DisabledHidden:
                    pnlAuthorizationNumber.Visible = false;
                    break;
                case ControlStateEnum.DisabledShown:
                    if (bIsFinance)
                    {
                        pnlAuthorizationNumber.Visible = true;
                        pnlAuthorizationNumber.Enabled = true;
                        lblAuthorizationNumber.Visible = true;
                        maskEditControlAuthNumber.Visible = true;
                        maskEditControlAuthNumber.ShowButtonVisible = m_IsUserAbleToSeeAuthNumber;
                    }
                    else
                    {
                        pnlAuthorizationNumber.Visible = false;
                    }
                    break;
            }

            // The account number follows the same setting pattern with its own application setting
            // and permission.
            switch (m_oAppObject.AppConfig.ShowAccountNumberOnBillingTab)
            {
                case ControlStateEnum.EnabledShown:
                    if (bIsFinance)
                    {
                        pnlAccountNumber.Visible = true;
                        pnlAccountNumber.Enabled = true;
                        lblAccountNumber.Visible = true;
                        maskEditControlAccountNumber.Visible = true;
                        maskEditControlAccountNumber.BackColorNumber = SystemColors.Control;
                        maskEditControlAccountNumber.ShowButtonVisible = m_IsUserAbleToSeeAccountNumber;
                    }
                    else
                    {
                        pnlAccountNumber.Visible = false;
                    }
                    break;
                case ControlStateEnum.DisabledHidden:
                    pnlAccountNumber.Visible = false;
                    break;
                case ControlStateEnum.DisabledShown:
                    if (bIsFinance)
                    {
                        pnlAccountNumber.Visible = true;
                        pnlAccountNumber.Enabled = true;
                        lblAccountNumber.Visible = true;
                        maskEditControlAccountNumber.Visible = true;
                        maskEditControlAccountNumber.BackColorNumber = SystemColors.Control;
                        maskEditControlAccountNumber.ShowButtonVisible = m_IsUserAbleToSeeAccountNumber;
                    }
                    else
                    {
                        pnlAccountNumber.Visible = false;
                    }
                    break;
            }
        }

		/// <summary>
		/// Applies application settings to visibility and read-only state, then seeds the boxes
		/// from the quote; it reads both m_oAppObject and m_oQuote directly.
		/// </summary>
		private void LoadControls()
		{
            this.chkFreightTax.Visible = m_oAppObject.AppConfig.ShowFreightTaxFieldOnBillingTab;
            this.chkLaborTax.Visible = m_oAppObject.AppConfig.ShowLaborTaxFieldOnBillingTab;

			// Each ControlStateEnum value maps the same way throughout: EnabledShown shows an
			// editable field, DisabledShown shows it read-only, DisabledHidden hides it.
			switch (m_oAppObject.AppConfig.ShowTaxAmountFieldOnBillingTab)
			{
				case ControlStateEnum.EnabledShown:
					pnlTaxAmount.Visible = true;
					this.txtTaxAmount.ReadOnly = false;
					break;
				case ControlStateEnum.DisabledHidden:
					pnlTaxAmount.Visible = false;
					break;
				case ControlStateEnum.DisabledShown:
					pnlTaxAmount.Visible = true;
					this.txtTaxAmount.ReadOnly = true;
					break;
			}

			switch (m_oAppObject.AppConfig.ShowDiscountsFieldOnBillingTab)
			{
				case ControlStateEnum.EnabledShown:
					pnlDiscount.Visible = true;
					pnlDiscount.Enabled = true;
					txtDiscountAmount.Visible = true;
					txtDiscountAmount.ReadOnly = false;
					txtDiscountPercent.Visible = true;
					txtDiscountPercent.ReadOnly = false;
					lblDiscount.Visible = true;
                    // Percent markup quotes use discount wording and amount markup quotes use
                    // markup wording.
                    if (m_oQuote.MarkupType == MarkupTypes.Percent)
                    {
                        lblDiscountableAmount.Text = "Discountable amount:";
                        lblDiscount.Text = "Effective discount";
                        lblNonDiscountableAmount.Text = "Non-discountable amount:";
                    }
                    if (m_oQuote.MarkupType == MarkupTypes.Amount)
                    {
                        this.lblDiscountableAmount.Text = "Markupable amount:";
                        this.lblDiscount.Text = "Effective markup";
                        this.lblNonDiscountableAmount.Text = "Non-markupable amount:";
                    }
					lblPercent1.Visible = true;
					break;
				case ControlStateEnum.DisabledHidden:
					pnlDiscount.Visible = false;
					break;
				case ControlStateEnum.DisabledShown:
					pnlDiscount.Visible = true;
					pnlDiscount.Enabled = true;
					txtDiscountAmount.Visible = true;
					txtDiscountAmount.ReadOnly = true;
					txtDiscountPercent.Visible = true;
					txtDiscountPercent.ReadOnly = true;
					lblDiscount.Visible = true;
					if (m_oQuote.MarkupType == MarkupTypes.Percent)
					{
						this.lblDiscount.Text = "Effective discount";
						this.lblDiscountableAmount.Text = "Discountable amount:";
						this.lblNonDiscountableAmount.Text = "Non-discountable amount:";
				    }
					if (m_oQuote.MarkupType == MarkupTypes.Amount)
					{
						this.lblDiscount.Text = "Effective markup";
						this.lblDiscountableAmount.Text = "Markupable amount:";
						this.lblNonDiscountableAmount.Text = "Non-markupable amount:";
					}
					lblPercent1.Visible = true;
					break;
			}

			btnEnterDeposit.Enabled = true;
			btnPayTerms.Enabled = true;
            btnChooseTaxCode.Enabled = true;
			
            // This runs after the discount switch, so for CPC, restricted or contractor users it
            // hides the list price and discount panels whatever that switch set.
            if (this.m_oAppObject.User.ValidateSecurity("CPCUser")
                || m_oAppObject.User.ValidateSecurity("HideDiscountAndListPriceInformation") || m_oAppObject.User.ValidateSecurity(m_oAppObject.AppConfig.ContractorSecuritySetting))
			{
				btnPayTerms.Enabled = false;
				btnEnterDeposit.Enabled = false;
				pnlTotalListPrice.Visible = false;
				pnlDiscount.Visible = false;
				pnlNonDiscountableAmount.Visible = false;
				pnlDiscountableAmount.Visible = false;
			}

			// With this setting on, a booked quote locks deposit, payment terms and tax code
			// selection.
			if(m_oQuote != null && m_oAppObject.AppConfig.DisableDepositPaymentTermsAndTaxCodeAfterBooking)
			{
				if (m_oQuote.BookDate > DateTime.MinValue)
				{
					btnEnterDeposit.Enabled = false;
					btnPayTerms.Enabled = false;
                    btnChooseTaxCode.Enabled = false;
				}
			}			
            switch (m_oAppObject.AppConfig.ShowTaxExemptNumberOnBillingTab)
            {
                case ControlStateEnum.EnabledShown:
                    pnlTaxExemptNumber.Visible = true;
                    pnlTaxExemptNumber.Enabled = true;
                    LblTaxExemptNumber.Visible = true;
                    txtTaxExemptNumber.Visible = true;
                    txtTaxExemptNumber.ReadOnly = false;
                    break;
                case ControlStateEnum.DisabledHidden:
                    pnlTaxExemptNumber.Visible = false;
                    break;
                case ControlStateEnum.DisabledShown:
                    pnlTaxExemptNumber.Visible = true;
                    pnlTaxExemptNumber.Enabled = true;
                    LblTaxExemptNumber.Visible = true;
                    txtTaxExemptNumber.Visible = true;
                    txtTaxExemptNumber.ReadOnly = true;
                    break;
            }

            // This reads whatever text txtPayTerms holds at this moment to decide which number
            // panels to show.
            EnableDisableNumbers();

			// Stored numbers are copied to the masked boxes; null or empty values show as empty.
			if (m_oQuote.PaymentInformation != null)
			{
                this.txtTaxExemptNumber.Text = m_oQuote.PaymentInformation.TaxExemptNumber;

				if (m_oQuote.PaymentInformation.AuthorizationNumber != null && m_oQuote.PaymentInformation.AuthorizationNumber.Length > 0)
				{
					this.maskEditControlAuthNumber.Number = m_oQuote.PaymentInformation.AuthorizationNumber;
				}
				else
				{
					this.maskEditControlAuthNumber.Number = "";
				}

                if (m_oQuote.PaymentInformation.AccountNumber != null && m_oQuote.PaymentInformation.AccountNumber.Length > 0)
                {
                    this.maskEditControlAccountNumber.Number = m_oQuote.PaymentInformation.AccountNumber;
                }
                else
                {
                    this.maskEditControlAccountNumber.Number = "";
                }
			}
			else
			{
				this.txtTaxExemptNumber.Text = "";
				this.maskEditControlAuthNumber.Number = "";
				this.maskEditControlAccountNumber.Number = "";
			}
				
			switch (m_oAppObject.AppConfig.ShowFreightAmountOnBillingTab)
			{
				case ControlStateEnum.EnabledShown:
					this.pnlFreightAmount.Visible = true;
					break;
				case ControlStateEnum.DisabledHidden:
					pnlFreightAmount.Visible = false;
					break;
				case ControlStateEnum.DisabledShown:
					pnlFreightAmount.Visible = true;
					this.txtFreightAmount.ReadOnly = true;
					break;
			}

			switch (m_oAppObject.AppConfig.ShowFreightPercentOnBillingTab)
			{
				case ControlStateEnum.EnabledShown:
					pnlFreightPercent.Visible = true;
					break;
				case ControlStateEnum.DisabledHidden:
					pnlFreightPercent.Visible = false;
					break;
				case ControlStateEnum.DisabledShown:
					pnlFreightPercent.Visible = true;
					this.txtFreightPercent.ReadOnly = true;
					break;
			}

			switch (m_oAppObject.AppConfig.ShowLaborAmountOnBillingTab)
			{
				case ControlStateEnum.EnabledShown:
					pnlLaborAmount.Visible = true;
					break;
				case ControlStateEnum.DisabledHidden:
					pnlLaborAmount.Visible = false;
					break;
				case ControlStateEnum.DisabledShown:
					pnlLaborAmount.Visible = true;
					this.txtLaborAmount.ReadOnly = true;
					break;
			}

			switch (m_oAppObject.AppConfig.ShowLaborPercentOnBillingTab)
			{
				case ControlStateEnum.EnabledShown:
					pnlLaborPercent.Visible = true;
					break;
				case ControlStateEnum.DisabledHidden:
					pnlLaborPercent.Visible = false;
					break;
				case ControlStateEnum.DisabledShown:
					pnlLaborPercent.Visible = true;
					this.txtLaborPercent.ReadOnly = true;
					break;
			}


			
			// The quote's payment record is created if missing so the payment control always edits
			// the quote's own record.
			if (m_oAppObject.AppConfig.PaymentsTakenInSystem)
			{
				paymentControl1.Visible = true;
				if (this.m_oQuote.PaymentInformation == null)
				{
					this.m_oQuote.PaymentInformation = new PaymentInformation(m_oAppObject.AppConfig.RoundPricesBeforeStoring, m_oAppObject.AppConfig.PercentRoundingPrecision);
				}
				paymentControl1.Initialize(m_oQuote.PaymentInformation, m_oAppObject, false);
			}

			// Without in-system deposits the deposit box is widened and made editable, and typing
			// in it recalculates through its TextChanged handler.
			if (m_oAppObject.AppConfig.DepositsTakenInSystem)
			{
				btnEnterDeposit.Visible = true;
			}
			else
			{
				txtDepositReceived.Width = this.txtNonTaxableSubtotal.Width;
				txtDepositReceived.ReadOnly = false;
			}

			// The order pricing button is shown to manufacturers and to users with either PO line
			// item permission; otherwise the total box is widened to fill the space.
			if(m_oAppObject.User.Manufacturer == true || (this.m_oAppObject.User.ValidateSecurity("DisplayPOLineItems") == true || this.m_oAppObject.User.ValidateSecurity("DisplayPOLineItemsAdmin") == true))
			{
				btnOrderPricing.Visible = true;
			}
			else
			{
				btnOrderPricing.Visible = false;
				txtTotalPrice.Width = this.txtNonTaxableSubtotal.Width;
			}

			this.txtPaymentDiscountPercent.Text = m_oQuote.PaymentDiscountPercent.ToString();

			// Boxes are seeded from the first line item: fractions are shown times 100, and
			// per-item amounts are multiplied by the item count, reversing the split in
			// AcquireDirtyData, so 33.33 per item over 3 items shows 99.99.
			if ((m_oQuote.QuoteType != QuoteTypes.TwoStep) &&
				m_oQuote.LineItemMasters.Count > 0 && m_oQuote.LineItemMasters[0].LineItems.Count > 0)
			{
				double itemcount = 0;
                foreach (clsLineItemMaster lineItemMaster in m_oQuote.LineItemMasters)
                {
                    itemcount += lineItemMaster.LineItems.Count;
                }
                this.txtFreightPercent.Text = (((clsLineItem)m_oQuote.LineItemMasters[0].LineItems[0]).FreightPct * 100.0).ToString();
				this.txtFreightAmount.Text = (((clsLineItem)m_oQuote.LineItemMasters[0].LineItems[0]).FreightCharge * itemcount).ToString();
				this.txtLaborPercent.Text = (((clsLineItem)m_oQuote.LineItemMasters[0].LineItems[0]).LaborBucketPct * 100.0).ToString();
				this.txtLaborAmount.Text = (((clsLineItem)m_oQuote.LineItemMasters[0].LineItems[0]).LaborBucketAmt * itemcount).ToString();
				this.chkLaborTax.Checked = (((clsLineItem)m_oQuote.LineItemMasters[0].LineItems[0]).LaborTaxable);
				this.chkFreightTax.Checked = (((clsLineItem)m_oQuote.LineItemMasters[0].LineItems[0]).FreightTaxable);
				this.txtTaxRate.Text = m_oQuote.TaxRateAmount.ToString();
                m_dTaxRate = m_oQuote.TaxRatePercent;
                this.txtTaxRatePercent.Text = (m_dTaxRate * 100).ToString();
				this.txtTaxAmount.Text = ((clsLineItem)m_oQuote.LineItemMasters[0].LineItems[0]).Tax1.ToString("c");
			}
			else
			{
				// Two-step quotes and quotes without line items start with zeroed freight, labor,
				// discount and tax amount boxes.
				this.txtDiscountPercent.Text = "0";
				this.txtDiscountAmount.Text = "0";
				this.txtFreightPercent.Text = "0";
				this.txtFreightAmount.Text = "0";
				this.txtLaborPercent.Text = "0";
				this.txtLaborAmount.Text = "0";
				this.txtTaxRate.Text = m_oQuote.TaxRateAmount.ToString();
                m_dTaxRate = m_oQuote.TaxRatePercent;
                this.txtTaxRatePercent.Text = (m_dTaxRate * 100).ToString();
				this.txtTaxAmount.Text = "0";
            }

			if (m_oQuote.CustomerTaxCodeID > 0)
			{
				m_oTaxCode = m_oAppObject.DataAccess.GetTaxCodeBilling(m_oQuote.CustomerTaxCodeID);
				this.txtTaxCode.Text = m_oTaxCode.Code;
			}
            else
            {
				m_oTaxCode = new TaxCodeBilling();
            }
 
			// Setting the deposit text fires its TextChanged handler, which may recalculate but
			// does not mark dirty while loading.
			if (m_oQuote.DepositInformation != null)
			{
				this.txtDepositReceived.Text = m_oQuote.DepositInformation.Amount.ToString();
			}
			else
			{
				this.txtDepositReceived.Text =  "0";
			}
			
			// A quote that was ever booked keeps its target net price read-only.
			if (m_oQuote.WasBooked)
			{
				this.txtNetBeforePaymentDiscount.ReadOnly = true;
				txtNetBeforePaymentDiscount.BackColor = SystemColors.Control;
			}
			else
			{
				this.txtNetBeforePaymentDiscount.ReadOnly = false;
				txtNetBeforePaymentDiscount.BackColor = SystemColors.Window;
			}
		}

		/// <summary>
		/// Returns the term's code rather than a description, or an empty string when no term
		/// exists for the id.
		/// </summary>
		private string GetPaymentTermName(int customerPaymentTermsID)
		{
			string sRetVal = "";
			DealerCustomerPaymentTerm dpt = m_oAppObject.DataAccess.GetDealerCustomerPaymentTerm(customerPaymentTermsID);
			
			if (dpt != null)
			{
				sRetVal = dpt.PaymentTermCode;
			}

			return sRetVal;

		}
		
		/// <summary>
		/// Returns the tax code's code, or an empty string when the lookup finds none.
		/// </summary>
		private string GetTaxCodeName(int iTaxCodeID)
		{
			string sRetVal = "";
            ZALDETIA.CommonLibrary.TaxCodeBilling tc = m_oAppObject.DataAccess.GetTaxCodeBilling(iTaxCodeID);
			
			if (tc != null)
			{
				sRetVal = tc.Code;
			}

			return sRetVal;
		}
		/// <summary>
		/// This method does a very general clearing of fields.... 
		/// </summary>
		private void ClearFields()
		{
			// Walks every top-level child; ClearChildren clears only leaf text boxes, so a text
			// box with child controls of its own is left alone.
			foreach (Control ctl in this.Controls)
			{
				ClearChildren(ctl);
			}
		}

		/// <summary>
		/// Clears the text of every text box found under the given control.
		/// </summary>
		private void ClearChildren(Control Ctl)
		{
			// Leaves are tested for being a TextBox; containers are descended into without being
			// changed themselves.
			if (Ctl.Controls.Count == 0)
			{
				if (Ctl is TextBox)
				{
					((TextBox)Ctl).Text = "";
				}
			}
			else
			{
				foreach (Control child in Ctl.Controls)
				{
					ClearChildren(child);
				}
			}
		}
		
		#endregion

		#region Private Control and utility methods

        /// <summary>
        /// Opens the deposit dialog on the quote's deposit record, creating it first if missing.
        /// </summary>
        private void btnEnterDeposit_Click(object sender, System.EventArgs e)
		{
            formDepositForm fdf = new formDepositForm();
            
            if(m_oQuote.DepositInformation == null) 
            {
                m_oQuote.DepositInformation = new PaymentInformation(m_oAppObject.AppConfig.RoundPricesBeforeStoring, m_oAppObject.AppConfig.PercentRoundingPrecision);
            }

		    fdf.Initialize(m_oQuote.DepositInformation, m_oAppObject, m_oQuote, m_oProgrammingPoints);

            // On OK the deposit amount and the deposit's discount percent, rounded to three places
            // (2.12345 becomes 2.123), are copied into the boxes, then the fields are recalculated
            // in the last mode; the explicit call is needed because the deposit TextChanged
            // handler recalculates only when this button is hidden.
            if (fdf.ShowDialog() == DialogResult.OK)
			{
                txtDepositReceived.Text = fdf.PaymentInfo.Amount.ToString();
				txtPaymentDiscountPercent.Text = Math.Round(m_oQuote.DepositInformation.DiscountPercentage, 3, MidpointRounding.AwayFromZero).ToString();
				this.CalculateFields(BillingTabCalculationTypeEnum.UsePreviousType);
			}
		}

		/// <summary>
		/// Only an OK result changes the terms.
		/// </summary>
		private void btnPayTerms_Click(object sender, System.EventArgs e)
		{
            FormCustomerPaymentTerms dialog = new FormCustomerPaymentTerms(m_oAppObject, m_oQuote.ClientID);
            if (dialog.ShowDialog() == DialogResult.OK)
            {
                SetPayTerm(dialog.CustomerPaymentTermsID);
            }	
        }

		/// <summary>
		/// Skips the lookup when the same term is picked again and a name is already shown.
		/// </summary>
		private void SetPayTerm(int CustomerPaymentTerm)
		{
			if (this.txtPayTerms.Text.Length == 0 || this.m_iCustomerPaymentTermsID != CustomerPaymentTerm)
			{
				this.SetPayTerm(CustomerPaymentTerm, GetPaymentTermName(CustomerPaymentTerm));
			}
		}

		/// <summary>
		/// Public entry that updates the id and shown name when either differs, then re-evaluates
		/// the number panels for the new term; writing txtPayTerms also marks the quote dirty
		/// through its TextChanged handler outside loading.
		/// </summary>
		public void SetPayTerm(int CustomerPaymentTerm, string PaymentTermName)
		{
			if (this.txtPayTerms.Text != PaymentTermName || this.m_iCustomerPaymentTermsID != CustomerPaymentTerm)
			{
				this.m_iCustomerPaymentTermsID = CustomerPaymentTerm;
				this.txtPayTerms.Text = PaymentTermName;
                EnableDisableNumbers();
                // Leaving finance terms erases stored account and authorization numbers, both on
                // screen and on the quote. This happens only for open (None) or Ordered quotes.
                if (txtPayTerms.Text.Trim().ToLower() != "finance" && (m_oQuote.PaymentInformation != null))
                {
                    if (m_oQuote.Status == QuoteStatus.None || m_oQuote.Status == QuoteStatus.Ordered)
                    {
                        maskEditControlAccountNumber.Number = "";
                        maskEditControlAuthNumber.Number = "";
                        m_oQuote.PaymentInformation.AccountNumber = "";
                        m_oQuote.PaymentInformation.AuthorizationNumber = "";
                    }
                }
				// Changing terms counts as use of the control, so AcquireDirtyData will copy the
				// new id to the quote.
				m_ControlUsed = true;
			}
		}

        /// <summary>
        /// This function grabs the tax rate and calculates the taxable and non taxable sub totals
        /// and places the results into the TextBoxes
        /// </summary>
        /// <param name="TaxCode">I take in the TaxCode that is passed from TaxCodeSelectionDialog and assign it to member class variables.
        /// </param>
        private void GrabTaxRateAndCalculate(TaxCodeBilling TaxCode)
        {
            //set the member variable m_oTaxCode = TaxCode Object being passed in
            m_oTaxCode = TaxCode;

            //get the name of the tax code and set the text box txtTaxCode text to the Name of the TaxCode
            this.txtTaxCode.Text = m_oTaxCode.Code;
            // The id is written back to the quote so later calls to CalculateFields and
            // LoadControls find the same code through CustomerTaxCodeID.
            m_oQuote.CustomerTaxCodeID = m_oTaxCode.TaxCodeID;

            double dTaxRatePercent = 0;
            double dTaxRateAmount = 0;
            double dTaxableSubtotal = 0;

            // The taxable subtotal here is computed from the quote by the shared pricing code,
            // separately from the subtotal this tab displays.
            PricingShared.calcTaxable(ref dTaxableSubtotal, m_oTaxCode.MustTax, this.m_oQuote);
            // The percent, dollar amount and m_dTaxRate come back by ref; the fraction and dollar
            // amount are then stored on the quote as well as shown.
            PricingShared.CalculateTaxAmount(ref dTaxRatePercent, ref dTaxRateAmount, ref m_dTaxRate, dTaxableSubtotal, this.m_oTaxCode, m_oAppObject, this.m_oQuote.ContractDate);

            txtTaxRatePercent.Text = dTaxRatePercent.ToString();
            txtTaxRate.Text = dTaxRateAmount.ToString("C");
            m_oQuote.TaxRatePercent = m_dTaxRate;
            m_oQuote.TaxRateAmount = dTaxRateAmount;
        }

		/// <summary>
		/// Only an OK result from the tax code dialog changes the code.
		/// </summary>
		private void btnChooseTaxCode_Click(object sender, System.EventArgs e)
		{
            FormTaxCode taxCodeDialog = new FormTaxCode(m_oAppObject, m_oQuote.ClientID);
			
            if (taxCodeDialog.ShowDialog() == DialogResult.OK)
			{
                GrabTaxRateAndCalculate(taxCodeDialog.TaxCodeObject);

                try
                {
                    double.Parse(this.txtTaxableSubtotal.Text, System.Globalization.NumberStyles.Currency);
                }
                catch
                {
                }

                // Outside loading a new tax code marks the quote dirty before the recalculation.
                if (!m_bLoading)
                {
                    m_bIsDirty = true;
                    this.SetQuoteDirty();
                }

				// Recalculates in the last mode so totals reflect the new tax rate.
				CalculateFields(BillingTabCalculationTypeEnum.UsePreviousType);
			}
		}

        /// <summary>
        /// Opens order pricing; nothing happens unless the user confirms and the dialog reports
        /// changes.
        /// </summary>
        private void btnOrderPricing_Click(object sender, EventArgs e)
		{
			FormOrderPricing fop = new FormOrderPricing(m_oAppObject, m_oQuote.ClientID, m_oQuote, m_oProgrammingPoints);
			if (fop.ShowDialog() == DialogResult.OK)
			{
                //if the user hasn't changed data on the order pricing box, then we wont rebook the quote anyway.
                //this way, we wont redo the prices when the user selects ok, but he hadn't changed anything there
			    if (fop.FormDirty)
			    {
                    //this will store the Dev Fund status specifically if it wasn't checked went off of the default calculation;used only for the "Force Adjustments" option.
			        if (fop.SavePriceProtectionStatusSpecifically || fop.SaveDevFundStatusSpecifically)
			        {
			            // Manufacturers save the statuses remotely and request a reopen, returning
			            // early because the reopen reloads everything anyway.
			            if (m_oAppObject.User.Manufacturer)
			            {
                            ((RemoteDataAccessSQL.RemoteDataAccessSQL)m_oAppObject.RemoteDataAccessSQL).UpdatePriceProtectionAndDevFundStatuses(m_oQuote, fop.SavePriceProtectionStatusSpecifically, fop.SaveDevFundStatusSpecifically);
			                if (ReopenQuote != null)
			                    ReopenQuote(m_oQuote);
                            //return without refreshing, because the quote will be reopened anyway, and we wont have that many changes to make
			                return;
			            }
			        }

                    //this will keep the current form dirty state, it will be recalculated after the refresh
                    bool wasdirty = m_bIsDirty;

                    // RefreshLines lets the host update the quote from the line views before the
                    // billing tab reloads from it.
                    if (this.RefreshLines != null)
                    {
                        this.RefreshLines(m_oQuote, false);
                    }

                    //programming point that lets clients update the quote after the form is refreshed
                    m_oProgrammingPoints.AfterOrderPricingChange(m_oQuote, m_oAppObject);
                    //after the quote has been refreshed through the delegate
                    //quote base will be updated, now we update the billing tab
                    this.Initialize(m_oQuote, m_oProgrammingPoints);

                    //so that the form will not save comparing with what we brought from the database
                    m_bIsDirty = wasdirty;
                    // Initialize clears the dirty flag, so the saved state is put back; either way
                    // the tab ends dirty, and SetQuoteDirty fires only if it was clean before the
                    // dialog.
                    if (!m_bIsDirty)
                    {
                        m_bIsDirty = true;
                        this.SetQuoteDirty();
                    }
					
			    }
			}
		
		}

		/// <summary>
		/// This is the function which is attached to validate all of the 
		/// numbers as the user fills them in.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void ValidateDouble(object sender, EventArgs e)
		{
			// The text is compared with the value saved when the box got focus; unchanged text
			// does nothing, so leaving a box without edits costs no recalculation.
			TextBox oSender = (TextBox)sender;

            if (oSender.Text != m_sTextBoxPreviousVal)
			{
				if (oSender.ReadOnly)
				{
					oSender.BackColor = System.Drawing.SystemColors.Control;
				}
                else
                {
                    oSender.BackColor = System.Drawing.SystemColors.Window;
                }

                // An emptied box is refilled with 0 and returns without recalculating.
                if (oSender.Text.Length == 0)
                {
                    oSender.Text = "0";
                    return;
                }

                try
                {
                    // Parsing here only checks the text; a valid number recalculates in the last
                    // mode, while invalid text turns the box yellow and returns focus to editable
                    // boxes.
                    double.Parse(oSender.Text, System.Globalization.NumberStyles.Currency);
                    CalculateFields(MasterControlQuoteBillingInfo.BillingTabCalculationTypeEnum.UsePreviousType);
                }
                catch
                {
                    oSender.BackColor = System.Drawing.Color.Yellow;
                    if (!oSender.ReadOnly)
                    {
                        oSender.Focus();
                    }
                }
			}
		}

		/// <summary>
		/// Fired by the payment control; a recalculation updates the amount due color against the
		/// new payment.
		/// </summary>
		private void OnPaymentControlAmountChanged()
		{
			CalculateFields(MasterControlQuoteBillingInfo.BillingTabCalculationTypeEnum.UsePreviousType);
		}

		/// <summary>
		/// Marks every key press as handled, so no typed character reaches the box.
		/// </summary>
		private void txtAmountDue_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			e.Handled = true;
		}

		/// <summary>
		/// Leaving the tax exempt box stores the number on the payment record, created if missing;
		/// a record with no payment method becomes cash dated today.
		/// </summary>
		private void txtTaxExemptNumber_Leave(object sender, System.EventArgs e)
		{
			if (m_oQuote.PaymentInformation == null)
			{
                m_oQuote.PaymentInformation = new PaymentInformation(m_oAppObject.AppConfig.RoundPricesBeforeStoring, m_oAppObject.AppConfig.PercentRoundingPrecision);
			}

			m_oQuote.PaymentInformation.TaxExemptNumber = this.txtTaxExemptNumber.Text;

			if (m_oQuote.PaymentInformation.PaymentMethod == PaymentMethodEnum.None)
			{
				m_oQuote.PaymentInformation.PaymentMethod = PaymentMethodEnum.Cash;
				m_oQuote.PaymentInformation.PaymentDate = DateTime.Today;
			}
			m_ControlUsed = true;
		}

        /// <summary>
        /// Copies the masked authorization number to the quote and the payment control, and marks
        /// the quote dirty outside loading.
        /// </summary>
        void txtAuthorizationNumber_TextChanged(object sender, System.EventArgs e)
        {
            if (m_oQuote.PaymentInformation == null)
            {
                this.m_oQuote.PaymentInformation = new PaymentInformation(m_oAppObject.AppConfig.RoundPricesBeforeStoring, m_oAppObject.AppConfig.PercentRoundingPrecision);
            }

            this.m_oQuote.PaymentInformation.AuthorizationNumber = this.maskEditControlAuthNumber.Number;
            this.paymentControl1.AuthorizationNumber = m_oQuote.PaymentInformation.AuthorizationNumber;
            m_ControlUsed = true;
            if (!m_bLoading)
            {
                m_bIsDirty = true;
                this.SetQuoteDirty();
            }
        }

        /// <summary>
        /// Same sync for the account number, but it does not mark the quote dirty.
        /// </summary>
        void txtAccountNumber_TextChanged(object sender, System.EventArgs e)
        {
            if (m_oQuote.PaymentInformation == null)
            {
                this.m_oQuote.PaymentInformation = new PaymentInformation(m_oAppObject.AppConfig.RoundPricesBeforeStoring, m_oAppObject.AppConfig.PercentRoundingPrecision);
            }

            m_oQuote.PaymentInformation.AccountNumber = this.maskEditControlAccountNumber.Number;
            this.paymentControl1.AccountNumber = m_oQuote.PaymentInformation.AccountNumber;
            m_ControlUsed = true;
        }

        /// <summary>
        /// Keeps the masked box and the quote in step when the payment control changes the account
        /// number.
        /// </summary>
        void paymentControl1_AccountNumberChanged(string AccountNumber)
        {
            this.maskEditControlAccountNumber.Number = AccountNumber;

            if (m_oQuote.PaymentInformation != null)
            {
                m_oQuote.PaymentInformation.AccountNumber = AccountNumber;
            }
        }

        /// <summary>
        /// Same sync for the authorization number.
        /// </summary>
        void paymentControl1_AuthorizationNumberChanged(string AuthorizationNumber)
        {
            this.maskEditControlAuthNumber.Number = AuthorizationNumber;

			if (m_oQuote.PaymentInformation != null)
            {
                m_oQuote.PaymentInformation.AuthorizationNumber = AuthorizationNumber;
            }
        }

		/// <summary>
		/// If this tab is left then the quote will be updated to ensure 
        /// the quote and the control var are the same and also if 
        /// something changed, the linebase will be updated.
		/// </summary>
		private void MasterControlQuoteBillingInfo_Leave(object sender, System.EventArgs e)
		{
            //update the quote in contact with this control
            m_oAppObject.GetQuoteDirtyData(this.m_oQuote);
			
			// The quote is first updated from this control through the application object; the
			// line refresh is skipped while loading.
			if (!m_bLoading)
			{
                //update the quote base just in case user entered new data
				RefreshLines(m_oQuote, false);
			}
		}

		/// <summary>
		/// Handles the case when a deposit is put back onto the quote and recalculates things
		/// </summary>
		private void txtDepositReceived_TextChanged(object sender, System.EventArgs e)
		{
			// An empty box is refilled with 0, which raises this handler once more.
			if (txtDepositReceived.Text.Length == 0)
			{
				txtDepositReceived.Text = "0";
			}

			// Recalculates on every change only when the deposit button is not visible, the case
			// where the box itself is typed into.
			if (!btnEnterDeposit.Visible)
			{
				CalculateFields(MasterControlQuoteBillingInfo.BillingTabCalculationTypeEnum.UsePreviousType);
			}

            if (!m_bLoading)
            {
                m_bIsDirty = true;
                this.SetQuoteDirty();
            }
		}


        /// <summary>
        /// Refresh the control to ensure sync with the other tabs.
        /// </summary>
        private void MasterControlQuoteBillingInfo_Enter(object sender, System.EventArgs e)
        {
            // Entering the tab reloads settings and recalculates in General mode, so changes made
            // on other tabs show here without marking the quote dirty.
            m_bLoading = true;
            m_bIsDirty = false;
            this.LoadControls();
			CalculateFields(MasterControlQuoteBillingInfo.BillingTabCalculationTypeEnum.General);
            m_bLoading = false;
        }
		
        private void txtNetBeforePaymentDiscount_Leave(object sender, System.EventArgs e)
		{
			m_ControlUsed = true;
			TextBox oSender = (TextBox)sender;

			if (oSender.ReadOnly)
			{
				oSender.BackColor = System.Drawing.SystemColors.Control;
			}
			else
			{
				oSender.BackColor = System.Drawing.SystemColors.Window;
			}

			if (oSender.Text.Length == 0)
			{
				oSender.Text = "0";
				return;
			}

			// Target re-pricing is offered only when the box is editable and the user changed its
			// text.
			if (!oSender.ReadOnly && m_bNetBeforePaymentDiscountChanged)
			{
				try 
				{
					if (MessageBox.Show(WeltaRia.CenterpointQuoteControlsResources.Strings.ThisActionWillSetTheLineItemDiscountPercentOnAllDiscountableLineItemsAreYouSureYouWouldLikeToProceed, WeltaRia.CenterpointQuoteControlsResources.Strings.SetTargetPrice, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.Yes)
					{
						string sTargetNetPrice = oSender.Text;
						string sTargetNetPriceBeforeRounding = oSender.Text;
						// First pass re-prices for the typed target.
						CalculateFields(MasterControlQuoteBillingInfo.BillingTabCalculationTypeEnum.TargetPrice);
						
						double dTargetNetPrice = double.Parse(sTargetNetPrice, System.Globalization.NumberStyles.Currency);
								
						double dTargetNetPriceOld = dTargetNetPrice;
								
						int c = 0;
                        // If rounding misses the target, the input is nudged one cent at a time
                        // toward it and re-priced; for example a target of 1000.00 that yields
                        // 999.99 is retried as 1000.01, and the loop runs at most 21 times.
                        double dNetBeforePaymentDiscount = double.Parse(txtNetBeforePaymentDiscount.Text, System.Globalization.NumberStyles.Currency);
						//start a limit because of the weirdness that can result from the rounding working against us
						while (dTargetNetPriceOld != dNetBeforePaymentDiscount && c <= 20)
						{
							if (dTargetNetPrice > dNetBeforePaymentDiscount)
							{
								dTargetNetPrice = dTargetNetPrice + .01;
							}
							else
							{
								dTargetNetPrice = dTargetNetPrice - .01;
							}
							txtNetBeforePaymentDiscount.Text = dTargetNetPrice.ToString("C");
							CalculateFields(MasterControlQuoteBillingInfo.BillingTabCalculationTypeEnum.TargetPrice);
                            dNetBeforePaymentDiscount = double.Parse(txtNetBeforePaymentDiscount.Text, System.Globalization.NumberStyles.Currency);
                            c = c + 1;
						}

						// After the attempts run out, the typed target is applied once more and
						// the user is told the exact value cannot be reached.
						if (c > 20)
						{
							txtNetBeforePaymentDiscount.Text = sTargetNetPriceBeforeRounding;
							CalculateFields(MasterControlQuoteBillingInfo.BillingTabCalculationTypeEnum.TargetPrice);
							MessageBox.Show(WeltaRia.CenterpointQuoteControlsResources.Strings.BecauseOfRoundingTheTargetNetPriceYouHaveRequestedCannotBeAchievedThereWillBeADifferenceBetweenWhatYouRequestedAndTheNetPrice, WeltaRia.CenterpointQuoteControlsResources.Strings.TargetNetPriceRounding, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
						}
					}
					else
					{
						// Declining recalculates normally, which puts the computed net back into
						// the box.
						CalculateFields(MasterControlQuoteBillingInfo.BillingTabCalculationTypeEnum.General);
					}
				}
				catch
				{
					oSender.BackColor = System.Drawing.Color.Yellow;
					if (!oSender.ReadOnly)
					{
						oSender.Focus();
					}
				}
				// Cleared so the next Leave asks again only after another user edit.
				m_bNetBeforePaymentDiscountChanged = false;
			}
		}

		/// <summary>
		/// Outside loading, a typed target marks the quote dirty and arms the Leave handler's
		/// target price prompt.
		/// </summary>
		private void txtNetBeforePaymentDiscount_TextChanged_1(object sender, System.EventArgs e)
		{
            if (!this.m_bLoading)
            {
                m_bNetBeforePaymentDiscountChanged = true;
                m_bIsDirty = true;
                SetQuoteDirty();
            }
		}
		/// <summary>
		/// This handler and the ones below mark the quote dirty on user edits only, never while
		/// loading.
		/// </summary>
		private void txtTaxCode_TextChanged_1(object sender, System.EventArgs e)
		{
            if (!this.m_bLoading)
            {
                m_bIsDirty = true;
                SetQuoteDirty();
            }
		}

		private void chkFreightTax_CheckStateChanged(object sender, System.EventArgs e)
		{
            if (!this.m_bLoading)
            {
                m_bIsDirty = true;
                SetQuoteDirty();
            }
		}

		private void chkLaborTax_CheckedChanged(object sender, System.EventArgs e)
		{
            if (!this.m_bLoading)
            {
                m_bIsDirty = true;
                SetQuoteDirty();
            }
		}

		/// <summary>
		/// The tax exempt number is copied to the payment record only if one exists; the dirty flag
		/// is set either way.
		/// </summary>
		private void txtTaxExemptNumber_TextChanged(object sender, System.EventArgs e)
		{
            if (!this.m_bLoading)
            {
                if (m_oQuote.PaymentInformation != null)
                {
                    m_oQuote.PaymentInformation.TaxExemptNumber = this.txtTaxExemptNumber.Text;
                }

                m_bIsDirty = true;
                SetQuoteDirty();
            }
		}

		private void txtPayTerms_TextChanged(object sender, System.EventArgs e)
		{
			if (!this.m_bLoading)
			{
				m_bIsDirty = true;
				SetQuoteDirty();
			}
		}

		private void txtAccountNumber_TextChanged_1(object sender, System.EventArgs e)
		{
			if(!this.m_bLoading)
			{
				m_bIsDirty = true;
				SetQuoteDirty();
			}
		}

		#endregion
		#region Private UI Methods

		/// <summary>
		/// Raises the static event with fHeavy false, then stamps the quote's header change time
		/// with the local time.
		/// </summary>
		private void SetQuoteDirty()
		{
			QuoteSetDirty(false, m_oQuote);
			m_oQuote.LastQuoteHeaderChange = DateTime.Now;
		}

        private void txtBox_Enter(object sender, EventArgs e)
        {
            // One field serves every box, holding only the text of the box entered most recently
            // for ValidateDouble to compare against.
            m_sTextBoxPreviousVal = ((TextBox)sender).Text;
        }

		#endregion
	}
}
