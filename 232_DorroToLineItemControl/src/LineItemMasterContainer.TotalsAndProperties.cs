/*
 * Fills and manages the totals panel of LineItemMasterContainer. Stored totals live in fields
 * exposed through properties, and UpdateTotalPrices turns them into currency strings with
 * ToString("C") and writes them to the totals text boxes. Each displayed value is first offered to
 * the optional m_oProgrammingPoints hooks: once for the whole panel through
 * TotalPanelPriceDisplayOverride, then one field at a time through OverridePricingDisplay, which
 * may substitute its own text. When any line shows T.B.D., most totals show that placeholder
 * instead of numbers. ClearAllItems zeroes the stored totals and flags but not the text boxes, so
 * UpdateTotalPrices must run afterwards for the screen to match. The Show* and Edit* properties
 * toggle visibility and read-only state of the panel's controls, partly driven by AppConfig
 * settings.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.ComponentModel;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using WeltaRia.ProgrammingPoints;
using System.Windows.Media;
using DorroTo.LineItemControl.CustomUI;

namespace DorroTo.LineItemControl
{
    public partial class LineItemMasterContainer : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Rebuilds every total text box from the stored totals, then recalculates subtotals and
        /// notifies the custom region. Each field uses one pattern on a single reused
        /// PricingDisplayControlParameters: set IntendedPriceToDisplay and PricingDisplayType, call
        /// OverridePricingDisplay, and show OveriddenPriceToDisplay only when the hook returned
        /// true. The local overridden keeps only the result of the most recent call, and the three
        /// !overridden blocks below depend on exactly which call came last.
        /// </summary>
        public void UpdateTotalPrices()
        {
            // Raised before any text box is written and lowered only after
            // CalculateAndDisplaySubTotals, so code that checks it during these writes sees a
            // price load in progress.
            bLoadingPrices = true;

            // Snapshot of all totals as currency strings in the current culture. The hook below
            // receives this object and may change its strings; those strings, not the per-field
            // hook results, are what the !overridden blocks later write back into the boxes.
            var parameters = new TotalPanelPriceDisplayOverrideParameters(m_oAppObject, m_oQuote);
            parameters.CustomerTotalFreight = m_dTotalFreight.ToString("C");
            parameters.CustomerTotalLabor = m_dTotalLabor.ToString("C");
            parameters.CustomerTotalTax = m_dTotalSalesTax.ToString("C");
            parameters.CustomerSubTotalPrice = m_dSubTotalCustomerPrice.ToString("C");
            parameters.CustomerQuoteDiscounts = TotalCustomerQuoteDiscount.ToString("C");
            parameters.CustomerTotalPrice         = m_dTotalCustomerPrice.ToString("C");
            parameters.DealerTotalFreight         = m_dTotalDlrSH.ToString("C");
            parameters.DealerTotalHandling        = m_dTotalDlrH.ToString("C");
            parameters.DealerTotalMisc            = m_dTotalDlrMiscl.ToString("C");
            parameters.DealerTotalTax1            = m_dTotalDlrTax1.ToString("C");
            parameters.DealerTotalTax2            = m_dTotalDlrTax2.ToString("C");
            parameters.DealerQuoteDiscounts       = TotalDealerQuoteDiscount.ToString("C");
            parameters.DealerSubTotalPrice        = m_dSubTotalDealerPrice.ToString("C");
            parameters.DealerTotalPrice = m_dTotalDealerPrice.ToString("C");
            
            // The whole-panel hook runs only when a programming points object exists; otherwise
            // parameters keeps the plain formatted totals.
            if (m_oProgrammingPoints != null)
            {
                m_oProgrammingPoints.TotalPanelPriceDisplayOverride(parameters);
            }

            // Shared by every field below. LineItem and LineItemMaster stay null because these
            // values are totals for the quote rather than for one line.
            var pricingDisplayControlParameters = new PricingDisplayControlParameters(m_oAppObject, m_oQuote);
            pricingDisplayControlParameters.LineItem                = null;
            pricingDisplayControlParameters.LineItemMaster          = null;
            pricingDisplayControlParameters.PricingDisplayLocation  = PricingDisplayLocations.LineItemControl;

            pricingDisplayControlParameters.IntendedPriceToDisplay  = m_dTotalLabor.ToString("C");
            pricingDisplayControlParameters.PricingDisplayType      = PricingDisplayTypes.TotalLabor;
            // The && short-circuits, so with no hook object OverridePricingDisplay is never called
            // and overridden is false, leaving the intended text in the box.
            var overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
            txtTotalLabor.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

            pricingDisplayControlParameters.IntendedPriceToDisplay  = m_dTotalFreight.ToString("C");
            pricingDisplayControlParameters.PricingDisplayType      = PricingDisplayTypes.TotalFreight;
            overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
            txtTotalFreight.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

            pricingDisplayControlParameters.IntendedPriceToDisplay  = m_dTotalSalesTax.ToString("C");
            pricingDisplayControlParameters.PricingDisplayType      = PricingDisplayTypes.TotalSalesTax;
            overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
            txtTotalSalesTax.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

            // TotalPayments is a decimal but is formatted with the same currency format as the
            // double totals.
            pricingDisplayControlParameters.IntendedPriceToDisplay  = m_dTotalPayments.ToString("C");
            pricingDisplayControlParameters.PricingDisplayType      = PricingDisplayTypes.TotalPayments;
            overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
            txtTotalPayments.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

            // overridden here is the TotalPayments result only. When that hook declined, labor,
            // freight and tax are rewritten from parameters, replacing whatever their own
            // per-field calls returned; when it accepted, their per-field results stay.
            if (!overridden)
            {
                txtTotalLabor.Text = parameters.CustomerTotalLabor;
                txtTotalFreight.Text = parameters.CustomerTotalFreight;
                txtTotalSalesTax.Text = parameters.CustomerTotalTax;
            }

            // Placeholder branch for when any line has no price yet: each total shows T.B.D.,
            // still passed through its field hook. The promotional discount, guest price and both
            // quote discount boxes are not written here and keep their previous text.
            if (AnyLinesDisplayTBD)
            {
                pricingDisplayControlParameters.IntendedPriceToDisplay = "T.B.D.";
                pricingDisplayControlParameters.PricingDisplayType = PricingDisplayTypes.TotalListPrice;
                overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
                txtTotalListPrice.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

                pricingDisplayControlParameters.IntendedPriceToDisplay = "T.B.D.";
                pricingDisplayControlParameters.PricingDisplayType = PricingDisplayTypes.TotalDealerPrice;
                overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
                txtTotalDealerPrice.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

                // The customer total shows T.B.D. only when SpecialOrderBeforePricingSetDisplayTBD
                // is On; otherwise the real customer total is shown. The box text then becomes the
                // intended value, so the hook sees whichever one was chosen.
                txtTotalCustomerPrice.Text = (m_oAppObject.AppConfig.SpecialOrderBeforePricingSetDisplayTBD == SpecialOrderBeforePricingSetDisplayTBD.On) ? "T.B.D." : m_dTotalCustomerPrice.ToString("C");

                pricingDisplayControlParameters.IntendedPriceToDisplay = txtTotalCustomerPrice.Text;
                pricingDisplayControlParameters.PricingDisplayType = PricingDisplayTypes.TotalCustomerPrice;
                overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
                txtTotalCustomerPrice.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

                pricingDisplayControlParameters.IntendedPriceToDisplay = "T.B.D.";
                pricingDisplayControlParameters.PricingDisplayType = PricingDisplayTypes.SubTotalDealerPrice;
                overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
                txtSubTotalDealerPrice.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

                // Same rule as the customer total, applied to the customer subtotal.
                txtSubTotalCustomerPrice.Text = (m_oAppObject.AppConfig.SpecialOrderBeforePricingSetDisplayTBD == SpecialOrderBeforePricingSetDisplayTBD.On) ? "T.B.D." : m_dSubTotalCustomerPrice.ToString("C");

                pricingDisplayControlParameters.IntendedPriceToDisplay = txtSubTotalCustomerPrice.Text;
                pricingDisplayControlParameters.PricingDisplayType = PricingDisplayTypes.SubTotalCustomerPrice;
                overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
                txtSubTotalCustomerPrice.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;
                
                pricingDisplayControlParameters.IntendedPriceToDisplay = "T.B.D.";
                pricingDisplayControlParameters.PricingDisplayType = PricingDisplayTypes.TotalManufacturerPrice;
                overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
                txtTotalManufacturerPrice.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

                pricingDisplayControlParameters.IntendedPriceToDisplay = "T.B.D.";
                pricingDisplayControlParameters.PricingDisplayType = PricingDisplayTypes.TotalDealerTax1;
                overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
                txtTotalDlrTax1.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

                pricingDisplayControlParameters.IntendedPriceToDisplay = "T.B.D.";
                pricingDisplayControlParameters.PricingDisplayType = PricingDisplayTypes.TotalDealerTax2;
                overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
                txtTotalDlrTax2.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

                pricingDisplayControlParameters.IntendedPriceToDisplay = "T.B.D.";
                pricingDisplayControlParameters.PricingDisplayType = PricingDisplayTypes.TotalSurTax;
                overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
                textBoxSurtaxAmt.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

                pricingDisplayControlParameters.IntendedPriceToDisplay = "T.B.D.";
                pricingDisplayControlParameters.PricingDisplayType = PricingDisplayTypes.TotalPricePayments;
                overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
                txtTotalPricePayments.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

                pricingDisplayControlParameters.IntendedPriceToDisplay = "T.B.D.";
                pricingDisplayControlParameters.PricingDisplayType = PricingDisplayTypes.TotalBalanceDue;
                overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
                txtBalanceDue.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;
            }
            else
            {
                // Two-step users see TotalCustomerListPrice, other users the plain list price
                // total. The chosen text becomes the intended value for the hook.
                if (!m_bTwoStepUser)
                {
                    txtTotalListPrice.Text = m_dTotalListPrice.ToString("C");
                }
                else
                {
                    txtTotalListPrice.Text = TotalCustomerListPrice.ToString("C");
                }

                pricingDisplayControlParameters.IntendedPriceToDisplay = txtTotalListPrice.Text;
                pricingDisplayControlParameters.PricingDisplayType = PricingDisplayTypes.TotalListPrice;
                overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
                txtTotalListPrice.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

                pricingDisplayControlParameters.IntendedPriceToDisplay = m_dTotalDealerPrice.ToString("C");
                pricingDisplayControlParameters.PricingDisplayType     = PricingDisplayTypes.TotalDealerPrice;
                overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
                txtTotalDealerPrice.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

                pricingDisplayControlParameters.IntendedPriceToDisplay = m_dTotalCustomerPrice.ToString("C");
                pricingDisplayControlParameters.PricingDisplayType     = PricingDisplayTypes.TotalCustomerPrice;
                overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
                txtTotalCustomerPrice.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

                // Promotional discount and guest price are filled only outside the placeholder
                // branch.
                pricingDisplayControlParameters.IntendedPriceToDisplay = m_dPromotionalDiscountAmount.ToString("C");
                pricingDisplayControlParameters.PricingDisplayType     = PricingDisplayTypes.PromoDiscountAmt;
                overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
                txtPromotionalDiscountAmount.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

                // The guest price box is fed from the customer total but under its own display
                // type, so a hook can show different text here than in the customer total box.
                pricingDisplayControlParameters.IntendedPriceToDisplay = m_dTotalCustomerPrice.ToString("C");
                pricingDisplayControlParameters.PricingDisplayType     = PricingDisplayTypes.TotalGuestPrice;
                overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
                txtTotalGuestPrice.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

                pricingDisplayControlParameters.IntendedPriceToDisplay = m_dSubTotalDealerPrice.ToString("C");
                pricingDisplayControlParameters.PricingDisplayType     = PricingDisplayTypes.SubTotalDealerPrice;
                overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
                txtSubTotalDealerPrice.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

                pricingDisplayControlParameters.IntendedPriceToDisplay = m_dSubTotalCustomerPrice.ToString("C");
                pricingDisplayControlParameters.PricingDisplayType     = PricingDisplayTypes.SubTotalCustomerPrice;
                overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
                txtSubTotalCustomerPrice.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

                pricingDisplayControlParameters.IntendedPriceToDisplay = m_dTotalManufacturerPrice.ToString("C");
                pricingDisplayControlParameters.PricingDisplayType     = PricingDisplayTypes.TotalManufacturerPrice;
                overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
                txtTotalManufacturerPrice.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

                pricingDisplayControlParameters.IntendedPriceToDisplay = m_dTotalDlrTax1.ToString("C");
                pricingDisplayControlParameters.PricingDisplayType     = PricingDisplayTypes.TotalDealerTax1;
                overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
                txtTotalDlrTax1.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

                pricingDisplayControlParameters.IntendedPriceToDisplay = m_dTotalDlrTax2.ToString("C");
                pricingDisplayControlParameters.PricingDisplayType     = PricingDisplayTypes.TotalDealerTax2;
                overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
                txtTotalDlrTax2.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

                pricingDisplayControlParameters.IntendedPriceToDisplay = TotalCustomerQuoteDiscount.ToString("C");
                pricingDisplayControlParameters.PricingDisplayType     = PricingDisplayTypes.CustomerQuoteDiscount;
                overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
                textBoxCustomerQuoteDiscounts.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

                pricingDisplayControlParameters.IntendedPriceToDisplay = TotalDealerQuoteDiscount.ToString("C");
                pricingDisplayControlParameters.PricingDisplayType     = PricingDisplayTypes.DealerQuoteDiscount;
                overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
                textBoxDealerQuoteDiscounts.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

                pricingDisplayControlParameters.IntendedPriceToDisplay = m_mTotalSurTaxAmt.ToString("C");
                pricingDisplayControlParameters.PricingDisplayType = PricingDisplayTypes.TotalSurTax;
                overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
                textBoxSurtaxAmt.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

                // Payments and balance are based on the customer total when the app object exists
                // and is a dealer system or uses customer price for cash deposits; otherwise,
                // including when m_oAppObject is null, on the dealer total. Payments are decimal
                // and converted to double for the subtraction, e.g. a total of 1250.00 with 250.00
                // paid gives a balance of 1000.00, then formatted as currency.
                if ((m_oAppObject != null) && (m_oAppObject.AppConfig.DealerSystem || m_oAppObject.AppConfig.UseCustomerPriceForCashDeposits))
                {
                    txtTotalPricePayments.Text = m_dTotalCustomerPrice.ToString("C");
                    txtBalanceDue.Text = (m_dTotalCustomerPrice - Convert.ToDouble(m_dTotalPayments)).ToString("C");
                }
                else
                {
                    txtTotalPricePayments.Text = m_dTotalDealerPrice.ToString("C"); // 4821459 Total does not add up to 0.00
                    txtBalanceDue.Text = (m_dTotalDealerPrice - Convert.ToDouble(m_dTotalPayments)).ToString("C");
                }

                // The computed box texts become the intended values, so the hooks can replace the
                // payment total and balance after they are derived.
                pricingDisplayControlParameters.IntendedPriceToDisplay = txtTotalPricePayments.Text;
                pricingDisplayControlParameters.PricingDisplayType = PricingDisplayTypes.TotalPricePayments;
                overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
                txtTotalPricePayments.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

                pricingDisplayControlParameters.IntendedPriceToDisplay = txtBalanceDue.Text;
                pricingDisplayControlParameters.PricingDisplayType = PricingDisplayTypes.TotalBalanceDue;
                overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
                txtBalanceDue.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

                // overridden now holds the TotalBalanceDue result. When that hook declined, dealer
                // and customer totals, subtotals, dealer taxes and quote discounts are rewritten
                // from parameters, and the guest price box takes the customer total string. List,
                // promotional, manufacturer, surtax and payment boxes are not reset.
                if (!overridden)
                {
                    txtTotalDealerPrice.Text = parameters.DealerTotalPrice;
                    txtTotalCustomerPrice.Text = parameters.CustomerTotalPrice;
                    txtTotalGuestPrice.Text = parameters.CustomerTotalPrice;
                    txtSubTotalDealerPrice.Text = parameters.DealerSubTotalPrice;
                    txtSubTotalCustomerPrice.Text = parameters.CustomerSubTotalPrice;
                    txtTotalDlrTax1.Text = parameters.DealerTotalTax1;
                    txtTotalDlrTax2.Text = parameters.DealerTotalTax2;
                    textBoxCustomerQuoteDiscounts.Text = parameters.CustomerQuoteDiscounts;
                    textBoxDealerQuoteDiscounts.Text = parameters.DealerQuoteDiscounts;
                }
            }

            // These four fields are written in both branches, so dealer shipping, misc, handling
            // and the surtax limit show numbers even when other totals show T.B.D.
            pricingDisplayControlParameters.IntendedPriceToDisplay = m_dTotalDlrSH.ToString("C");
            pricingDisplayControlParameters.PricingDisplayType = PricingDisplayTypes.TotalDealerSH;
            overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
            txtTotalDlrSH.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

            pricingDisplayControlParameters.IntendedPriceToDisplay = m_dTotalDlrMiscl.ToString("C");
            pricingDisplayControlParameters.PricingDisplayType = PricingDisplayTypes.TotalDealerMisc1;
            overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
            txtTotalDlrMiscl.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

            pricingDisplayControlParameters.IntendedPriceToDisplay = m_dTotalDlrH.ToString("C");
            pricingDisplayControlParameters.PricingDisplayType = PricingDisplayTypes.TotalDealerHandling;
            overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
            txtTotalDlrH.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

            pricingDisplayControlParameters.IntendedPriceToDisplay = m_mTotalSurTaxLimit.ToString("C");
            pricingDisplayControlParameters.PricingDisplayType = PricingDisplayTypes.SurTaxLimit;
            overridden = (m_oProgrammingPoints != null && m_oProgrammingPoints.OverridePricingDisplay(pricingDisplayControlParameters));
            textBoxSurtaxLimit.Text = overridden ? pricingDisplayControlParameters.OveriddenPriceToDisplay : pricingDisplayControlParameters.IntendedPriceToDisplay;

            // Depends only on the SurTaxLimit hook result. When it declined, shipping, misc and
            // handling are rewritten from parameters, dropping their own per-field results.
            if (!overridden)
            {
                txtTotalDlrSH.Text      = parameters.DealerTotalFreight;
                txtTotalDlrMiscl.Text   = parameters.DealerTotalMisc;
                txtTotalDlrH.Text       = parameters.DealerTotalHandling;
            }

            // Runs while bLoadingPrices is still true; the flag is lowered right after.
            CalculateAndDisplaySubTotals();
            bLoadingPrices = false;
            //Notify custom region that prices are updated
            if (m_oCustomRegion != null)
                m_oCustomRegion.RegionEventAggregator.GetEvent<RefreshTotalPricesCustomRegionEvent>().Publish(null);
        }

        /// <summary>
        /// Resets the totals state for an emptied quote. It forwards to the PO interface when one
        /// is attached, then zeroes every stored total and clears every dirty and override flag.
        /// The text boxes are not touched and keep their old amounts until UpdateTotalPrices runs.
        /// </summary>
        public void ClearAllItems()
        {
            if (lineItemControlPOInterface != null)
            {
                lineItemControlPOInterface.ClearAllItems();
            }

            m_dTotalLabor = 0;
            m_dTotalFreight = 0;
            m_dTotalSalesTax = 0;
            m_dTotalListPrice = 0;
            m_dSubTotalDealerPrice = 0;
            m_dSubTotalCustomerPrice = 0;
            m_dTotalDealerPrice = 0;
            m_dTotalCustomerPrice = 0;
            m_dPromotionalDiscountAmount = 0;
            // Auto-properties are reset through their setters together with the backing fields.
            TotalCustomerListPrice = 0;
            m_dTotalManufacturerPrice = 0;
            m_dTotalDlrSH = 0;
            m_dTotalDlrH = 0;
            m_dTotalDlrTax1 = 0;
            m_dTotalDlrTax2 = 0;
            m_dTotalDlrMiscl = 0;
            m_dTotalPayments = 0;
            TotalDealerQuoteDiscount = 0;
            TotalCustomerQuoteDiscount = 0;

            // Each dirty and override flag exposed below is cleared here; nothing else in this
            // file resets them.
            m_bTotalLaborDirty = false;
            m_bTotalFreightDirty = false;
            m_bTotalSalesTaxDirty = false;
            m_bTotalDlrSHDirty = false;
            m_bTotalDlrHDirty = false;
            m_bTotalDlrMiscDirty = false;
            m_bTotalDlrTaxDirty1 = false;
            m_bTotalDlrTaxDirty2 = false;
            m_bTotalDlrSHOverRide = false;
            m_bTotalDlrHOverRide = false;
            m_bTotalDlrMiscOverRide = false;
            m_bTotalDlrTaxOverRide1 = false;
            m_bTotalDlrTaxOverRide2 = false;
            // The surtax amount and limit are decimals, so they are cleared with a decimal zero.
            m_mTotalSurTaxAmt = (decimal)0.0;
            m_mTotalSurTaxLimit = (decimal)0.0;
        }

        /// <summary>
        /// Only forwards to the pricing worksheet control; no totals or text boxes here change.
        /// </summary>
        public void UpdatePricingWorksheet(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lineItemMaster)
        {
            pricingWorksheetControl.UpdatePricingWorksheet(lineItemMaster);
        }

        #region Private Functions

        /// <summary>
        /// Marks a price box whose underlying values disagree with gray italic text showing the
        /// Differ resource string followed by a space. When the values agree, the box gets black
        /// regular text and is emptied. Each call builds a new Font from the box's current font
        /// with only the style changed, so family and size carry over.
        /// </summary>
        private void SetPricingTextDiffer(TextBox txtBox, bool valuesDiffer)
        {
            if (valuesDiffer)
            {
                txtBox.ForeColor  = System.Drawing.Color.Gray;
                txtBox.Font       = new Font(txtBox.Font, FontStyle.Italic);
                txtBox.Text       = LineItemControlResources.Strings.Differ + " ";
            }
            else
            {
                txtBox.ForeColor  = System.Drawing.Color.Black;
                txtBox.Font       = new Font(txtBox.Font, FontStyle.Regular);
                txtBox.Text       = string.Empty;
            }
        }

        #endregion // Private Functions

        #region Public Properties

        /// <summary>
        /// The freight, labor and sales tax setters round to two decimals with Math.Round's default
        /// round-half-to-even, e.g. 10.125 is stored as 10.12. The other totals below store the
        /// value as given and are rounded only by the currency formatting in UpdateTotalPrices.
        /// </summary>
        public double TotalFreight
        {
            get { return m_dTotalFreight; }
            set { m_dTotalFreight = Math.Round(value, 2); }
        }

        public double TotalLabor
        {
            get { return m_dTotalLabor; }
            set { m_dTotalLabor = Math.Round(value, 2); }
        }

        public double TotalSalesTax
        {
            get { return m_dTotalSalesTax; }
            set { m_dTotalSalesTax = Math.Round(value, 2); }
        }

        public double TotalListPrice
        {
            get { return m_dTotalListPrice; }
            set { m_dTotalListPrice = value; }
        }

        public double SubTotalCustomerPrice
        {
            get { return m_dSubTotalCustomerPrice; }
            set { m_dSubTotalCustomerPrice = value; }
        }

        public double SubTotalDealerPrice
        {
            get { return m_dSubTotalDealerPrice; }
            set { m_dSubTotalDealerPrice = value; }
        }

        public double TotalCustomerPrice
        {
            get { return m_dTotalCustomerPrice; }
            set { m_dTotalCustomerPrice = value; }
        }

        public double PromotionalDiscountAmount
        {
            get { return m_dPromotionalDiscountAmount; }
            set { m_dPromotionalDiscountAmount = value; }
        }

        /// <summary>
        /// Shown as the total list price for two-step users instead of TotalListPrice.
        /// </summary>
        public double TotalCustomerListPrice { get; set; }

        /// <summary>
        /// Decimal, unlike most totals here; formatted straight into the customer quote discount
        /// box and the parameters snapshot.
        /// </summary>
        public decimal TotalCustomerQuoteDiscount { get; set; }

        public decimal TotalDealerQuoteDiscount { get; set; }

        public double TotalDealerPrice
        {
            get { return m_dTotalDealerPrice; }
            set { m_dTotalDealerPrice = value; }
        }

        public double TotalManufacturerPrice
        {
            get { return m_dTotalManufacturerPrice; }
            set { m_dTotalManufacturerPrice = value; }
        }

        public double TotalDealerSH
        {
            get { return m_dTotalDlrSH; }
            set { m_dTotalDlrSH = value; }
        }

        public double TotalDealerH
        {
            get { return m_dTotalDlrH; }
            set { m_dTotalDlrH = value; }
        }

        public double TotalDealerTax1
        {
            get { return m_dTotalDlrTax1; }
            set { m_dTotalDlrTax1 = value; }
        }

        public double TotalDealerTax2
        {
            get { return m_dTotalDlrTax2; }
            set { m_dTotalDlrTax2 = value; }
        }

        public double TotalDealerMiscl
        {
            get
            {
                return m_dTotalDlrMiscl;
            }
            set
            {
                m_dTotalDlrMiscl = value;
            }
        }

        /// <summary>
        /// Decimal. UpdateTotalPrices converts it to double before subtracting it from the customer
        /// or dealer total to get the balance due.
        /// </summary>
        public decimal TotalPayments
        {
            get { return m_dTotalPayments; }
            set { m_dTotalPayments = value; }
        }

        /// <summary>
        /// The dirty and override flags are plain stored booleans. No code in this file reads them,
        /// and ClearAllItems sets all of them back to false.
        /// </summary>
        public bool TotalFreightDirty
        {
            get { return m_bTotalFreightDirty; }
            set { m_bTotalFreightDirty = value; }
        }

        public bool TotalLaborDirty
        {
            get { return m_bTotalLaborDirty; }
            set { m_bTotalLaborDirty = value; }
        }

        public bool TotalSalesTaxDirty
        {
            get { return m_bTotalSalesTaxDirty; }
            set { m_bTotalSalesTaxDirty = value; }
        }

        public bool TotalDlrSHDirty
        {
            get { return m_bTotalDlrSHDirty; }
            set { m_bTotalDlrSHDirty = value; }
        }

        public bool TotalDlrHDirty
        {
            get { return m_bTotalDlrHDirty; }
            set { m_bTotalDlrHDirty = value; }
        }

        public bool TotalDlrMiscDirty
        {
            get { return m_bTotalDlrMiscDirty; }
            set { m_bTotalDlrMiscDirty = value; }
        }

        public bool TotalDlrTaxDirty1
        {
            get { return m_bTotalDlrTaxDirty1; }
            set { m_bTotalDlrTaxDirty1 = value; }
        }

        public bool TotalDlrTaxDirty2
        {
            get { return m_bTotalDlrTaxDirty2; }
            set { m_bTotalDlrTaxDirty2 = value; }
        }

        public bool TotalDlrSHOverRide
        {
            get { return m_bTotalDlrSHOverRide; }
            set { m_bTotalDlrSHOverRide = value; }
        }

        public bool TotalDlrHOverRide
        {
            get { return m_bTotalDlrHOverRide; }
            set { m_bTotalDlrHOverRide = value; }
        }

        public bool TotalDlrMiscOverRide
        {
            get { return m_bTotalDlrMiscOverRide; }
            set { m_bTotalDlrMiscOverRide = value; }
        }

        public bool TotalDlrTaxOverRide1
        {
            get { return m_bTotalDlrTaxOverRide1; }
            set { m_bTotalDlrTaxOverRide1 = value; }
        }

        public bool TotalDlrTaxOverRide2
        {
            get { return m_bTotalDlrTaxOverRide2; }
            set { m_bTotalDlrTaxOverRide2 = value; }
        }

        /// <summary>
        /// Shown in the surtax box only outside the T.B.D. case; the limit below is shown in every
        /// case.
        /// </summary>
        public decimal TotalSurTaxAmt
        {
            get { return m_mTotalSurTaxAmt; }
            set { m_mTotalSurTaxAmt = value; }
        }

        public decimal TotalSurTaxLimit
        {
            get { return m_mTotalSurTaxLimit; }
            set { m_mTotalSurTaxLimit = value; }
        }

        /// <summary>
        /// The getter is true only when the subtotal label, subtotal box and custom price button
        /// are all visible. The button is shown only when m_bShowCustomCustomerPrice is set, so
        /// setting true can still read back false; WinForms Visible also reads false while a parent
        /// is hidden.
        /// </summary>
        public bool ShowTotalCustomerPrice
        {
            get
            {
                return (lblSubTotalCustomerPrice.Visible && txtSubTotalCustomerPrice.Visible && btnTotalCustomerPrice.Visible);
            }
            set
            {
                lblSubTotalCustomerPrice.Visible = value;
                txtSubTotalCustomerPrice.Visible = value;
                btnTotalCustomerPrice.Visible = value && m_bShowCustomCustomerPrice;
                // The quote discount panel needs both value and AllowQuoteDiscounts. With no app
                // object or config, the panel is left as it was.
                if (m_oAppObject != null && m_oAppObject.AppConfig != null)
                    panelCustomerQuoteDiscounts.Visible = (value && m_oAppObject.AppConfig.AllowQuoteDiscounts);

                pnlSubSubTotalCustomerPrice.Visible = value;
                lblTotalCustomerPrice.Visible = value;
                txtTotalCustomerPrice.Visible = value;

                // The guest price panel appears only when value is true and config asks either to
                // always show the total price or to show the promotional discount amount.
                if (m_oAppObject != null && m_oAppObject.AppConfig != null)
                    pnlTotalGuestPrice.Visible = (value && (m_oAppObject.AppConfig.AlwaysShowTotalPrice || m_oAppObject.AppConfig.ShowPromotionalDiscountAmount));
            }
        }

        /// <summary>
        /// The getter checks only the dealer subtotal label and box, not the panels or button the
        /// setter also changes.
        /// </summary>
        public bool ShowTotalDealerPrice
        {
            get
            {
                return (lblSubTotalDealerPrice.Visible && txtSubTotalDealerPrice.Visible);
            }
            set
            {
                lblSubTotalDealerPrice.Visible = value;
                txtSubTotalDealerPrice.Visible = value;

                // The dealer quote discount panel follows value only when quote discounts are
                // allowed and this is not a customer quote opened by a two-step user. In every
                // other case, including a missing app object or config, it is hidden.
                if (m_oAppObject != null && m_oAppObject.AppConfig != null && m_oAppObject.AppConfig.AllowQuoteDiscounts)
                {
                    // 5757150
                    // Cannot edit quote discount for 2 step quotes
                    if (m_oQuote != null && m_oQuote.QuoteType == ZALDETIA.CommonLibrary.Quotation.QuoteTypes.CustomerQuote && m_bTwoStepUser)
                        panelDealerQuoteDiscounts.Visible = false;
                    else
                        panelDealerQuoteDiscounts.Visible = value;
                }
                else
                    panelDealerQuoteDiscounts.Visible = false;

                lblTotalDealerPrice.Visible = value;
                txtTotalDealerPrice.Visible = value;
                // The button changes only when custom dealer price is enabled; otherwise its
                // visibility is left as it was.
                if (m_bShowCustomDealerPrice)
                {
                    btnTotalDealerPrice.Visible = value;
                }
                pnlSubSubTotalDealerPrice.Visible = value;
                // Stored before DrawPictures is called, so any read of the flag during that call
                // sees the new value.
                m_bShowHideTotalDlrPrice = value;
                DrawPictures();
            }
        }

        /// <summary>
        /// ShowTotalManufacturerPrice also reads this flag to decide whether list price and
        /// manufacturer price swap places.
        /// </summary>
        public bool ShowListPriceColumns
        {
            get { return m_bShowListPriceColumns; }
            set
            {
                m_bShowListPriceColumns = value;
                
                lblTotalListPrice.Visible = value;
                txtTotalListPrice.Visible = value;
            }
         }

        /// <summary>
        /// With list price columns on, list price and manufacturer price are exclusive: showing one
        /// hides the other. Setting ShowListPriceColumns afterwards shows or hides the list price
        /// on its own terms, so set this property after it.
        /// </summary>
        public bool ShowTotalManufacturerPrice
        {
            get
            {
                return (lblTotalManufacturerPrice.Visible && txtTotalManufacturerPrice.Visible);
            }
            set
            {
                if (m_bShowListPriceColumns)
                {
                    lblTotalListPrice.Visible = !value;
                    txtTotalListPrice.Visible = !value;
                }

                lblTotalManufacturerPrice.Visible = value;
                txtTotalManufacturerPrice.Visible = value;
                pnlSubTotalPrice.Visible = value;
            }
        }

        /// <summary>
        /// The getter needs the stored flag and at least one of the two buttons to be visible.
        /// </summary>
        public bool ShowCashDeposit
        {
            get
            {
                return (m_bShowCashDeposit && (btnCashDeposit.Visible || btnPayments.Visible));
            }
            set
            {
                m_bShowCashDeposit = value;
                btnCashDeposit.Visible = value;
                btnPayments.Visible = value;
            }
        }

        /// <summary>
        /// The getter needs both the stored flag and a visible button, so a hidden parent makes it
        /// read false.
        /// </summary>
        public bool ShowCalculateCost
        {
            get
            {
                return (m_bShowCalculateCost && btnCalculateCost.Visible);
            }
            set
            {
                m_bShowCalculateCost = value;
                btnCalculateCost.Visible = value;
            }
        }

        /// <summary>
        /// Each Edit property is the inverse of its text box's ReadOnly flag.
        /// </summary>
        public bool EditTotalSalesTax
        {
            get { return !txtTotalSalesTax.ReadOnly; }
            set { txtTotalSalesTax.ReadOnly = !value; }
        }

        public bool EditTotalFreightCharges
        {
            get { return !txtTotalFreight.ReadOnly; }
            set { txtTotalFreight.ReadOnly = !value; }
        }

        public bool EditTotalLaborCost
        {
            get { return !txtTotalLabor.ReadOnly; }
            set { txtTotalLabor.ReadOnly = !value; }
        }

        /// <summary>
        /// Write-only; the stored value is not read in this file.
        /// </summary>
        public CtrCustomPrice CtrCustomPricing
        {
            set { m_stCtrCustomPrice = value; }
        }

        /// <summary>
        /// Text of the first dealer tax label. Setting it also sends the label to the back of the
        /// z-order, so overlapping controls draw above it. DebuggerStepThrough makes the debugger
        /// step over the getter.
        /// </summary>
        public string GroupOneLabel
        {
            [DebuggerStepThrough]
            get { return this.lblTotalDlrTax.Text; }
            set 
            { 
                this.lblTotalDlrTax.Text = value;
                this.lblTotalDlrTax.SendToBack();
            }
        }

        /// <summary>
        /// Same behaviour as GroupOneLabel, applied to the second dealer tax label.
        /// </summary>
        public string GroupTwoLabel
        {
            [DebuggerStepThrough]
            get { return this.lblTotalDlrTax2.Text; }
            set 
            { 
                this.lblTotalDlrTax2.Text = value;
                this.lblTotalDlrTax2.SendToBack();
            }
        }

        #endregion // Public Properties
    }
}
