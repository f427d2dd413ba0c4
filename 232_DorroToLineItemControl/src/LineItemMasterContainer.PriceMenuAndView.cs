using System;
using WeltaRia.ProgrammingPoints;

namespace DorroTo.LineItemControl
{
    // The line item price menu (hide manufacturer / dealer / customer / list price), the dealer total boxes' leave
    // handler and the quote / purchase view switch: missing from the other pieces, written from their callers here and
    // in 078's quote control.
    public partial class LineItemMasterContainer
    {
        /// <summary>
        /// Passes the price menu's choices to the settings the line rows are drawn with: a checked "hide" item
        /// hides that price.
        /// </summary>
        public void SetPricingFlags(LineItemControlSettings settings)
        {
            if (settings == null)
            {
                return;
            }
            m_bUseCustomerListPriceCodes = settings.UseCustomerListPriceCodes;
            settings.ManufacturerPriceVisible = !hideManufacturerPriceToolStripMenuItem.Checked;
            settings.DealerPriceVisible = !hideDealerPriceToolStripMenuItem.Checked;
            settings.CustomerPriceVisible = !hideCustomerPriceToolStripMenuItem.Checked;
            settings.ListPriceVisible = !hideListPriceToolStripMenuItem.Checked;
        }

        /// <summary>Shows the settings' price visibility in the price menu (a hidden price is checked).</summary>
        public void SetLineItemPriceMenuItems(LineItemControlSettings settings)
        {
            hideManufacturerPriceToolStripMenuItem.Checked = !settings.ManufacturerPriceVisible;
            hideDealerPriceToolStripMenuItem.Checked = !settings.DealerPriceVisible;
            hideCustomerPriceToolStripMenuItem.Checked = !settings.CustomerPriceVisible;
            hideListPriceToolStripMenuItem.Checked = !settings.ListPriceVisible;
        }

        /// <summary>Puts the price menu back to showing every price.</summary>
        private void SetDefaultLineItemPriceMenuItems()
        {
            hideManufacturerPriceToolStripMenuItem.Checked = false;
            hideDealerPriceToolStripMenuItem.Checked = false;
            hideCustomerPriceToolStripMenuItem.Checked = false;
            hideListPriceToolStripMenuItem.Checked = false;
        }

        /// <summary>
        /// Takes the quote, the user's rights and the view choices the quote control worked out: which totals and
        /// custom price boxes show, whether the purchase view (and its PO line control) is there, and sets up the
        /// pricing worksheet and the subtotal worker.
        /// </summary>
        public void Initialize(LineItemMasterContainerSettings settings)
        {
            m_oSettings = settings;
            m_oQuote = settings.Quote;
            m_oAppObject = settings.AppObject;
            m_oProgrammingPoints = settings.ProgrammingPoints;

            m_bShowCustomDealerPrice = settings.ShowCustomDealerPrice;
            m_bShowCustomCustomerPrice = settings.ShowCustomCustomerPrice;
            m_bShowCashDeposit = settings.ShowCashDeposit;
            m_bShowHideTotalDlrPrice = settings.ShowDealerPrice;
            m_bShowCalculateCost = settings.ShowCalculateCost;
            m_bShowDealerCustomPricing = settings.ShowDealerCustomPricing;
            m_bEditDealerCustomPricing = settings.EditDealerCustomPricing;
            m_bTwoStepUser = settings.TwoStepUser;
            m_bShowDealerCustomTax = settings.ShowDealerCustomTax;
            m_bShowDealerCustomFreight = settings.ShowDealerCustomFreight;
            m_bShowDealerCustomMisc = settings.ShowDealerCustomMisc;
            m_bShowPricingTotalsOnLineItemsTab = settings.ShowPricingTotalsOnLineItemsTab;
            m_bEnablePOFunctionality = settings.EnablePOFunctionality;
            m_bQuoteViewAllowed = settings.QuoteViewAllowed;
            m_bPOViewAllowed = settings.POViewAllowed;
            m_bPOViewAllowedLimited = settings.POViewAllowedLimited;
            m_bShowPOViewAdmin = settings.ShowPOViewAdmin;
            m_bShowPOViewImmediate = settings.ShowPOViewImmediate;

            InitializePictures();
            UnwireBackgroundWorker();
            SetupBackgroundWorker();
            if (m_bEnablePOFunctionality)
            {
                LoadPOControl(settings.POControlAssemblyName, settings.POControlClassName, settings.POControlAssemblyPath);
            }
            ResizeTopControl();
            ReSizeCustomDealer();
            ResizeBottomControl();

            pricingWorksheetControl.Initialize(m_oQuote, m_oAppObject, m_oProgrammingPoints, true, m_bTwoStepUser, m_bUseCustomerListPriceCodes);
            ShowHidePricingSummaryFromSetting();
        }

        /// <summary>True while the purchase view (not the quote's lines) is shown.</summary>
        public bool PurchaseViewVisible
        {
            get { return !QuoteView; }
        }

        /// <summary>The purchase order line control (created from the configured PO assembly); null when there is none.</summary>
        public IPOControl LineItemControlPO
        {
            get { return lineItemControlPOInterface; }
        }

        /// <summary>True while the quote's lines (not the purchase view) are shown.</summary>
        public bool QuoteView
        {
            get { return !m_bEnablePOFunctionality || radioButtonQuoteView.Checked; }
        }

        /// <summary>Shows the quote's lines (true) or the purchase view (false).</summary>
        public void ShowView(bool quoteView)
        {
            if (quoteView)
            {
                radioButtonQuoteView.Checked = true;
            }
            else
            {
                radioButtonPurchaseView.Checked = true;
            }
        }

        /// <summary>Whether the user can switch to the purchase view.</summary>
        public bool ShowPOView
        {
            get { return radioButtonPurchaseView.Visible; }
            set { radioButtonPurchaseView.Visible = value; }
        }

        /// <summary>Whether the user can switch to the quote view.</summary>
        public bool EnableQuoteView
        {
            get { return radioButtonQuoteView.Enabled; }
            set { radioButtonQuoteView.Enabled = value; }
        }

        /// <summary>Shows or hides the warning that some lines carry messages.</summary>
        public bool QuoteErrorMessageVisible
        {
            get { return panelQuoteMessages.Visible; }
            set { panelQuoteMessages.Visible = value; }
        }

        /// <summary>Leaving one of the dealer total boxes shows the totals again.</summary>
        private void OnLeave_UpdateTotalPrices(object sender, EventArgs e)
        {
            UpdateTotalPrices();
        }
    }
}
