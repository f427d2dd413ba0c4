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
