/*
 * Hosts a WPF line-item control inside a WinForms user control and keeps the quote's pricing state
 * beside it: running totals, a dirty flag and an override flag for each adjustable total, and
 * flags that decide which pricing panels and views are shown. The constructor sets that state to
 * its starting values, turns on double-buffered painting and subscribes to line-item selection on
 * the hosted control. Dispose undoes this in reverse: it removes the selection handler before
 * disposing the hosted control, then releases the background worker, the custom region and the
 * pricing worksheet.
 */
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
        /// Returns the designer-created hosted control itself rather than a wrapper, so handlers
        /// that callers attach through it act on the same instance this class subscribes to.
        /// </summary>
        public WPFLineItemControl LineItemControl
        {
            get { return this.wpfLineItemControl1; }
        }

        private IContainer components;
		private const int HEIGHT_OFFSET = 70;
        private const int cControlStartY = 16, cLabelStartX = 8, cControlStartX = 96, cControlSeperator = 4,        // in pixels
                            SPLITER_OFFSET_WITH_VENDORS = 282;                          // Location offset of spliter with the vendor panels
		private bool m_bSubTotalsExpanded, m_bAttributePricingSelected;
        /// <summary>
        /// Created by the field initializer, so it already exists when the constructor runs;
        /// Dispose still checks it for null before unwiring it.
        /// </summary>
        private BackgroundWorker m_oSubTotalsWorker = new BackgroundWorker();
        private QuotePricingTotals m_oQuoteSubTotals = new QuotePricingTotals();
        SizeF m_sFactor;
		private bool bLoadingPrices;
		private float m_fSubtotalExtendedQty = -1;
        private bool m_bRunPricingOnSelectionChange = true;              //To avoid running Apply Pricing with saved set EVEN THOUGH all line items maybe unselected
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
		/// Payments are held as decimal while the other totals are double, so any arithmetic that
		/// mixes them needs an explicit conversion.
		/// </summary>
		private decimal m_dTotalPayments;
		/// <summary>
		/// Each dirty flag pairs with the total of the same name (labor, freight, sales tax, dealer
		/// S&amp;H, handling, misc and the two dealer taxes), and all start false.
		/// </summary>
		private bool m_bTotalLaborDirty, m_bTotalFreightDirty, m_bTotalSalesTaxDirty,
			 m_bTotalDlrSHDirty, m_bTotalDlrHDirty, m_bTotalDlrMiscDirty, m_bTotalDlrTaxDirty1, m_bTotalDlrTaxDirty2;
		private bool m_bShowCustomDealerPrice, m_bShowCustomCustomerPrice, m_bShowCashDeposit,
			m_bShowCalculateCost, m_bShowHideTotalDlrPrice, m_bShowDealerCustomPricing, m_bEditDealerCustomPricing, m_bTwoStepUser;
		private bool m_bShowDealerCustomTax, m_bShowDealerCustomFreight, m_bShowDealerCustomMisc, m_bShowPricingTotalsOnLineItemsTab;
		/// <summary>
		/// Override flags mirror the dealer-total dirty flags one for one and start false, so no
		/// dealer total begins overridden.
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
        private string m_sImagesDir;
		private Image m_imageX, m_imageEye;
		private Control lineItemControlPOControl;
		private IPOControl lineItemControlPOInterface;

        #endregion
        #region Constructor

        public LineItemMasterContainer()
		{
			InitializeComponent();

            // Resolves the Images folder next to the executing assembly; the trailing backslash
            // lets file names be appended directly, so an assembly in C:\App gives C:\App\Images\.
            m_sImagesDir = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), @"Images\");
			
            // C# fields already default to zero and false, so these assignments state the starting
            // pricing state explicitly rather than change it.
            m_dTotalLabor = 0;
			m_dTotalFreight = 0;
			m_dTotalSalesTax = 0;
			m_dTotalListPrice = 0;
			m_dSubTotalDealerPrice = 0;
			m_dSubTotalCustomerPrice = 0;
			m_dTotalDealerPrice = 0;
			m_dTotalCustomerPrice = 0;
			m_dPromotionalDiscountAmount = 0;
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

			m_stCtrCustomPrice = new CtrCustomPrice();

			m_mTotalSurTaxAmt = 0.0M;
			m_mTotalSurTaxLimit = 0.0M;

			m_bAnyLinesDisplayTBD = false;
			m_bShowPricingSummary = false;

			// With UserPaint and AllPaintingInWmPaint set, the control does all of its painting in
			// WM_PAINT, and DoubleBuffer draws it off-screen first, which cuts flicker when totals
			// repaint.
			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.DoubleBuffer, true);

            // Must follow InitializeComponent, which creates wpfLineItemControl1; Dispose removes
            // this same handler.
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
            // Reads the hosted container's value on every call and stores no copy; the attributes
            // keep the designer from listing the property or writing it to generated code.
            get
            {
                return wpfLineItemControl1.LineItemContainer.EditTextBoxVisible;
            }
        }

        /// <summary>
        /// A plain backing field with no change notification, so anything that depends on it must
        /// read it again after it is set.
        /// </summary>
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


        #endregion
        #region Dispose controls

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
                if (components != null)
                {
                    components.Dispose();
                }

                // Removing the handler before disposing stops the container from keeping a
                // reference back to this control through the event.
                if (wpfLineItemControl1 != null && wpfLineItemControl1.LineItemContainer != null)
                {
                    wpfLineItemControl1.LineItemContainer.LineItemSelected -= OnLineItemSelected;
                    wpfLineItemControl1.Dispose();
                }
                
                if (m_oSubTotalsWorker != null)
                {
                    UnwireBackgroundWorker();
                }

                DisposeCustomRegion();
                DisposePricingWorksheetControl();
            }

			// Runs on both paths, so base cleanup happens even when disposing is false and the
			// managed members above are skipped.
			base.Dispose(disposing);
		}

        /// <summary>
        /// Unsubscribes ApplyPricing before disposing so the worksheet cannot call OnApplyPricing
        /// on a control that is being torn down.
        /// </summary>
        private void DisposePricingWorksheetControl()
        {
            if (pricingWorksheetControl != null)
            {
                pricingWorksheetControl.ApplyPricing -= OnApplyPricing;  
                pricingWorksheetControl.Dispose();
            }
        }

        private void DisposeCustomRegion()
		{
            if (m_oCustomRegion != null)
            {
                // Publishes the dispose event through the region's own aggregator with a null
                // payload so its subscribers can release themselves, then clears the field so a
                // second call does nothing.
                m_oCustomRegion.RegionEventAggregator.GetEvent<CustomUI.DisposeCustomRegionEvent>().Publish(null);
                m_oCustomRegion = null;
            }
		}

        #endregion

    }
	// ReSharper restore InconsistentNaming
}
