using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows;
using System.Windows.Forms;
using System.Windows.Media.Effects;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CustomUIFramework.Regions;
using WeltaRia.ProgrammingPoints;


namespace DorroTo.LineItemControl
{
	// ReSharper disable InconsistentNaming
	public partial class LineItemMasterContainer : UserControl
	{
		public delegate void OnLineItemViewChanged(object cSender, LineItemEventArgs e);
		public delegate void OnUpdatePricing(object sender, OnUpdatePricingArgs eventArgs);
		public delegate void VendorPricingGlobalChangesRequest(object sender, VendorPricingGlobalChangesRequestEventArgs e);
		public delegate void OnDisplayQuote(object sender, OnDisplayQuoteArgs e);

        #region private fields
        public event EventHandler TotalPriceDirty;
        public event EventHandler TotalDlrCustomPrice;
        public event EventHandler TotalCtrCustomPrice;
        public event EventHandler CashDeposit;
        public event EventHandler CalculateCost;
        public event EventHandler ShowHideTotalDlrPrice;
        public event EventHandler QuoteDiscountCtrPrice;
        public event EventHandler QuoteDiscountDlrPrice;
        public event OnLineItemViewChanged LineItemViewChanged;
        public event OnUpdatePricing PricingUpdated;
        public event VendorPricingGlobalChangesRequest VendorPricingGlobalChanges;
        public event OnDisplayQuote DisplayQuote;
        /// <summary>
        /// Exposes the hosted WPF line-item control; it is disposed along with this container, so
        /// callers must not keep it past Dispose.
        /// </summary>
        public WPFLineItemControl LineItemControl
        {
            get { return this.wpfLineItemControl1; }
        }

        private IContainer components;
		private const int HEIGHT_OFFSET = 70;
        /// <summary>
        /// Layout spacing in pixels for the summary panels: the first control starts 16 down,
        /// labels at x 8, inputs at x 96, with 4 between rows.
        /// </summary>
        private const int cControlStartY = 16, cLabelStartX = 8, cControlStartX = 96, cControlSeperator = 4,        // in pixels
                            SPLITER_OFFSET_WITH_VENDORS = 282;                          // Location offset of spliter with the vendor panels
		private bool m_bSubTotalsExpanded, m_bAttributePricingSelected;
        private BackgroundWorker m_oSubTotalsWorker = new BackgroundWorker();
        private QuotePricingTotals m_oQuoteSubTotals = new QuotePricingTotals();
        SizeF m_sFactor;
		private Splitter m_sptHorizontal;
		private Panel m_pnlSummary;
		private Panel m_pnlSummary1;
		private Panel m_pnlSummary1Fill;
		private Panel m_pnlSummary2;
		private Panel m_pnlSummary2Fill;
		private Panel m_pnlSummary3;
		private Panel m_pnlSummary3Fill;
		private bool bLoadingPrices;
		/// <summary>
		/// A value of -1 means no extended subtotal quantity has been computed yet; real quantities
		/// are never negative.
		/// </summary>
		private float m_fSubtotalExtendedQty = -1;
        /// <summary>
        /// When false, a selection change does not trigger Apply Pricing, so a saved pricing set is
        /// not reapplied when the lines have merely been deselected.
        /// </summary>
        private bool m_bRunPricingOnSelectionChange = true;              //To avoid running Apply Pricing with saved set EVEN THOUGH all line items maybe unselected
		private Panel m_pnlSummary4;
		private double m_dTotalLabor;
		private double m_dTotalFreight;
		private double m_dTotalSalesTax;
		private double m_dTotalListPrice;
		private double m_dTotalDealerPrice;
		private double m_dTotalCustomerPrice;
		private double m_dPromotionalDiscountAmount;
		private double m_dSubTotalDealerPrice;
		private double m_dSubTotalCustomerPrice;
        private double m_dTotalManufacturerPrice;
		private double m_dTotalDlrSH, m_dTotalDlrTax1, m_dTotalDlrTax2, m_dTotalDlrMiscl, m_dTotalDlrH;
		/// <summary>
		/// Payments are kept as decimal, unlike the other totals, so the balance due computed from
		/// them is exact to the cent.
		/// </summary>
		private decimal m_dTotalPayments;
		/// <summary>
		/// Dirty flags mark totals the user has edited since they were last loaded, so
		/// recalculation can tell a typed value from a computed one.
		/// </summary>
		private bool m_bTotalLaborDirty, m_bTotalFreightDirty, m_bTotalSalesTaxDirty,
			 m_bTotalDlrSHDirty, m_bTotalDlrHDirty, m_bTotalDlrMiscDirty, m_bTotalDlrTaxDirty1, m_bTotalDlrTaxDirty2;
		private bool m_bShowCustomDealerPrice, m_bShowCustomCustomerPrice, m_bShowCashDeposit,
			m_bShowCalculateCost, m_bShowHideTotalDlrPrice, m_bShowDealerCustomPricing, m_bEditDealerCustomPricing, m_bTwoStepUser;
		private bool m_bShowDealerCustomTax, m_bShowDealerCustomFreight, m_bShowDealerCustomMisc, m_bShowPricingTotalsOnLineItemsTab;
		/// <summary>
		/// Override flags mark dealer shipping, handling, miscellaneous and the two tax totals as
		/// manually set, so recalculation keeps the entered amount instead of the computed one.
		/// </summary>
		private bool m_bTotalDlrSHOverRide, m_bTotalDlrHOverRide, m_bTotalDlrMiscOverRide, m_bTotalDlrTaxOverRide1, m_bTotalDlrTaxOverRide2;
		private CtrCustomPrice m_stCtrCustomPrice;
		private decimal m_mTotalSurTaxAmt, m_mTotalSurTaxLimit;
		private bool m_bAnyLinesDisplayTBD;
		private clsApplicationObject m_oAppObject;
        private AProgrammingPoints m_oProgrammingPoints;
        private bool m_bShowPricingSummary;
		private bool m_bEnablePOFunctionality;
        private bool m_bQuoteViewAllowed;
        private bool m_bPOViewAllowed;
        private bool m_bPOViewAllowedLimited;
        private bool m_bShowPOViewAdmin;
        private bool m_bShowPOViewImmediate;
        private bool m_bShowListPriceColumns = true;
        private IRegionWrapper m_oCustomRegion;
        private bool m_bUseCustomerListPriceCodes;
        private LineItemMasterContainerSettings m_oSettings;
        private clsQuotation m_oQuote;
		private Label lblTotalListPrice;
		private Label lblTotalManufacturerPrice;
		private Label lblTotalDlrSH;
		private Label lblTotalDlrTax;
		private Label lblTotalDlrMiscl;
		private TextBox txtTotalListPrice;
		private TextBox txtTotalManufacturerPrice;
		private TextBox txtTotalDlrSH;
		private TextBox txtTotalDlrMiscl;
        private Button btnTotalDealerPrice;
        private Button btnTotalCustomerPrice;
        private Button btnCashDeposit;
        private Button btnCalculateCost;
        private string m_sImagesDir;
		private Image m_imageX, m_imageEye;
		private GroupBox gbxDealer;
		private Panel panelMain;
		private TextBox txtTotalDlrH;
		private TextBox txtTotalDlrTax1;
		private TextBox txtTotalDlrTax2;
		private Label lblTotalDlrHanding;
		private Label lblTotalDlrTax2;
		private Label lblSubTotalCustomerPrice;
		private Label lblSubTotalDealerPrice;
		private TextBox txtSubTotalCustomerPrice;
		private TextBox txtSubTotalDealerPrice;
		private Label lblTotalDealerPrice;
		private TextBox txtTotalDealerPrice;
		private TextBox txtTotalCustomerPrice;
		private Label lblTotalCustomerPrice;
		private Panel panelLineItemHost;
		private Panel panelTopButtons;
		private RadioButton radioButtonPurchaseView;
		private RadioButton radioButtonQuoteView;
		private Control lineItemControlPOControl;
		private IPOControl lineItemControlPOInterface;
		private Panel panelQuoteMessages;
		private Label lblQuoteMessageWarning;
		private Panel pnlTotalFreight;
		private Panel pnlTotalMisc;
		private Panel pnlTotalHandling;
		private Panel panel5;
		private Panel panel4;
		private GroupBox gbxSurtax;
		private TextBox textBoxSurtaxLimit;
		private Label lblSurtaxLimit;
		private TextBox textBoxSurtaxAmt;
		private Label lblSurtaxAmt;
		private GroupBox gbxPaymentInfo;
		private Label lblBalanceDue;
		private TextBox txtBalanceDue;
		private Label lblTotalPayments;
		private TextBox txtTotalPayments;
		private TextBox txtTotalPricePayments;
		private Label lblTotalPricePayments;
		private Button btnPayments;
		private GroupBox gbxTotalPrice;
		private Panel pnlTotalPrice;
		private Panel pnlTotalDealerPrice;
		private Panel pnlSubTotalDealerPrice;
		private Panel pnlTotalCustomerPrice;
		private Panel pnlSubTotalCustomerPrice;
		private Panel pnlCalculateCost;
		private Panel pnlCashDeposit;
		private Panel pnlExpander;
		private ImageList imageListHidePricing;
		private GroupBox gbxCustomer;
		private Panel pnlCustomerTotalTax;
		private Label lblTotalSalesTax;
		private TextBox txtTotalSalesTax;
		private Panel pnlCustomerTotalLabor;
		private Label lblTotalLabor;
		private TextBox txtTotalLabor;
		private Panel pnlCustomerTotalFreight;
		private TextBox txtTotalFreight;
		private Label lblTotalFreight;
        private WPFLineItemControl wpfLineItemControl1;
        private ContextMenuStrip contextMenuStripLineItemPriceOptions;
        private ToolStripMenuItem hideManufacturerPriceToolStripMenuItem;
        private ToolStripMenuItem hideDealerPriceToolStripMenuItem;
        private ToolStripMenuItem hideCustomerPriceToolStripMenuItem;
        private ToolStripMenuItem hideListPriceToolStripMenuItem;
        private Panel panelTogglePricing;
        private Button btnHidePricingSummary;
        private Panel panelLineItemView;
        private Panel panelLineItemPriceOptions;
        private Button buttonLineItemPriceOptions;
        private Panel panelLineItemChildren;
        private Button buttonLineItemChildren;
        private Button buttonLineItemView;
        private ToolTip toolTipLineItemControl;
        private Panel pnlTotalGuestPrice;
        private Label lblTotalGuestPrice;
        private TextBox txtTotalGuestPrice;
        private Panel panelDealerQuoteDiscounts;
        private TextBox textBoxDealerQuoteDiscounts;
        private Label labelDealerQuoteDiscounts;
        private Panel panelCustomerQuoteDiscounts;
        private TextBox textBoxCustomerQuoteDiscounts;
        private Label labelCustomerQuoteDiscounts;
        private Button buttonDealerQuoteDiscounts;
        private Button buttonCustomerQuoteDiscounts;
        private Panel panelExtraLineItemData;
        private Button buttonHideCustomControls;
        private Panel pnlCustomButton;
        private Button btnCustom;
        private Panel pnlCustomRegion;
        private Panel pnlSubTotals;
        private GroupBox gbSubtotalsTotals;
        private Panel pnlSubSubTotalDealerPrice;
        private TextBox txtSubSubTotalDealerPrice;
        private Label lblSubSubTotalDealerPrice;
        private Panel pnlSubSubTotalCustomerPrice;
        private TextBox txtSubSubTotalCustomerPrice;
        private Label lblSubSubTotalCustomerPrice;
        private Panel pnlSubTotalPrice;
        private Label lblSubTotalListPrice;
        private TextBox txtSubTotalManufacturerPrice;
        private TextBox textBox7;
        private GroupBox gbSelectedQtys;
        private Panel pnlExtendedSubQty;
        private Label lblSelectedSubQtyName;
        private TextBox txtSubQty;
        private Panel pnlExtendedSelectedOfTotal;
        private TextBox txtSubQtyOfTotalQty;
        private Label lblSelectedSubQtyOfTotalName;
        private GroupBox gbCustomerSubTotals;
        private Panel pnlCustomerSubTotalTax;
        private Label lblCustSubTotalSalesTax;
        private TextBox txtTotalTaxSubCust;
        private Panel pnlCustomerSubTotalLabor;
        private Label lblCustSubTotalLabor;
        private TextBox txtTotalLaborSubCust;
        private Panel pnlCustomerSubTotalFreight;
        private TextBox txtTotalFreightSubCust;
        private Label lblSubCustTotalFreight;
        private Label lblAttributePricingWarning;
        private Label lblPromotionalDiscountAmount;
        private TextBox txtPromotionalDiscountAmount;
        private Panel pnlPricingWorksheet;
        private PricingWorksheetControl pricingWorksheetControl;
        private PictureBox pcxShowHideTotalDlrPrice;

        #endregion
        #region Constructor

        public LineItemMasterContainer()
		{
			// InitializeComponent must run first; it creates wpfLineItemControl1, which the event
			// subscription at the end of the constructor relies on.
			InitializeComponent();

            // Images are resolved relative to the folder of the executing assembly, not the
            // working directory, so the "Images" subfolder must ship next to the assembly.
            m_sImagesDir = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), @"Images\");
			
            m_dTotalLabor = 0;
			m_dTotalFreight = 0;
			m_dTotalSalesTax = 0;
			m_dTotalListPrice = 0;
			m_dSubTotalDealerPrice = 0;
			m_dSubTotalCustomerPrice = 0;
			m_dTotalDealerPrice = 0;
			m_dTotalCustomerPrice = 0;
			m_dPromotionalDiscountAmount = 0;
			// Set through the auto-property; it starts at zero like the other totals.
			TotalCustomerListPrice = 0;
            m_dTotalManufacturerPrice = 0;
            
			m_dTotalDlrSH = 0;
			m_dTotalDlrH = 0;
			m_dTotalDlrTax1 = 0;
			m_dTotalDlrTax2 = 0;
			m_dTotalDlrMiscl = 0;
			m_dTotalPayments = 0;

			m_bTotalLaborDirty = false; 
			m_bTotalFreightDirty = false;
			m_bTotalSalesTaxDirty = false;
			m_bTotalDlrSHDirty = false;
			m_bTotalDlrHDirty = false;
			m_bTotalDlrMiscDirty = false;
			m_bTotalDlrTaxDirty1 = false;
			m_bTotalDlrTaxDirty2 = false;

			m_bShowCustomDealerPrice = false;
			m_bShowCustomCustomerPrice = false;
			m_bShowCashDeposit = false;
			m_bShowCalculateCost = false;
			m_bShowDealerCustomPricing = false;
			m_bEditDealerCustomPricing = false;

			m_bTotalDlrSHOverRide = false;
			m_bTotalDlrHOverRide = false;
			m_bTotalDlrMiscOverRide = false;
			m_bTotalDlrTaxOverRide1 = false;
			m_bTotalDlrTaxOverRide2 = false;

			// Start with an empty custom-price record so code reading it never finds null before a
			// price has been loaded.
			m_stCtrCustomPrice = new CtrCustomPrice();

			// Surtax amount and limit start at zero and are decimal, unlike the double totals, so
			// currency arithmetic on them rounds exactly.
			m_mTotalSurTaxAmt = 0.0M;
			m_mTotalSurTaxLimit = 0.0M;

			m_bAnyLinesDisplayTBD = false;
			m_bShowPricingSummary = false;

			// UserPaint, AllPaintingInWmPaint and DoubleBuffer together make the control paint
			// off-screen in one pass, which reduces flicker while the summary panels resize.
			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.DoubleBuffer, true);

            // This subscription is undone in Dispose; any other handler added to LineItemContainer
            // here also needs a matching removal there, or the hosted control keeps this container
            // alive.
            wpfLineItemControl1.LineItemContainer.LineItemSelected += OnLineItemSelected;
        }
		#endregion
        #region Properties

        /// <summary>
        ///  Check to see if Text Box in Quote View should be enabled or note.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool QuoteViewEditTextBoxVisible
        {
            get
            {
                // Read straight from the hosted WPF container on each access, so the value is
                // current but requires wpfLineItemControl1 to exist.
                return wpfLineItemControl1.LineItemContainer.EditTextBoxVisible;
            }
        }

        public bool AnyLinesDisplayTBD
		{
			get
			{
				return m_bAnyLinesDisplayTBD;
			}
			set
			{
				m_bAnyLinesDisplayTBD = value;
			}
		}

        public double TotalCustomerListPrice { get; set; }

        #endregion
        #region Dispose controls

		protected override void Dispose(bool disposing)
		{
			// Managed parts (designer components, the hosted line-item control, the worker, the
			// custom region and the worksheet) are released only on an explicit Dispose; on the
			// finalizer path they may already be gone.
			if (disposing)
			{
                if (components != null)
                {
                    components.Dispose();
                }

                // LineItemContainer is checked as well as the host, because the constructor
                // subscribed through it and unsubscribing from a null container would throw during
                // dispose.
                if (wpfLineItemControl1 != null && wpfLineItemControl1.LineItemContainer != null)
                {
                    wpfLineItemControl1.LineItemContainer.LineItemSelected -= OnLineItemSelected;
                    wpfLineItemControl1.Dispose();
                }
                
                // The background worker is created when the field is declared, so this check only
                // matters if it is later set to null; unwiring its handlers stops subtotal work
                // from completing against a disposed control.
                if (m_oSubTotalsWorker != null)
                {
                    UnwireBackgroundWorker();
                }

                DisposeCustomRegion();
                DisposePricingWorksheetControl();
            }

			// The base call stays last so child controls are still valid while the steps above
			// detach from them.
			base.Dispose(disposing);
		}

        private void DisposePricingWorksheetControl()
        {
            if (pricingWorksheetControl != null)
            {
                // Unhook OnApplyPricing before disposing, so a pricing apply raised while the
                // worksheet shuts down does not call back into this container.
                pricingWorksheetControl.ApplyPricing -= OnApplyPricing;  
                pricingWorksheetControl.Dispose();
            }
        }

        private void DisposeCustomRegion()
		{
            if (m_oCustomRegion != null)
            {
                // Teardown of the custom region is requested by publishing
                // DisposeCustomRegionEvent with a null payload on the region's event aggregator;
                // subscribers must accept null. The field is then cleared so a second Dispose does
                // not publish again.
                m_oCustomRegion.RegionEventAggregator.GetEvent<CustomUI.DisposeCustomRegionEvent>().Publish(null);
                m_oCustomRegion = null;
            }
		}

        #endregion

    }
	// ReSharper restore InconsistentNaming
}
