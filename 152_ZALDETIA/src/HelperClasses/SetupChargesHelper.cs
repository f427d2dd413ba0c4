/*
 * Prepares a setup charge after it is added to or edited on a quote. The preparation covers margin
 * limits, taxes, pricing, margin and surtax, and ends by calling the matching programming point.
 * When a charge is added, its margin preferences are applied first, then its taxes come from the
 * client tax code. It is then repriced and appended to the quote's SetupCharges. An edit resets
 * dealer tax rates only when the taxable setting changed, then reprices. Both paths share
 * RunPricingMarginUpdates.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;
using System;

namespace ZALDETIA.HelperClasses
{
  public class SetupChargesHelper
  {
    public static void AfterAddSetupCharge(SetupCharge sc, clsQuotation quote, clsApplicationObject appObject, AProgrammingPoints progPoints, ClientTaxCode ctc, float customerDiscount = -1)
    {
      // Taxes are set before pricing runs, and the charge is appended to quote.SetupCharges before
      // AfterNewSetupCharge is called.
      SetMarginPreferences(sc, quote, appObject);

      //Set the taxes based on the client tax code
      if (appObject.AppConfig.DealerSystem || appObject.AppConfig.UseCustomerPriceForTaxCodes)
      {
        sc.SetCustomerPricingInfoFromTaxCode(ctc);
      }
      else
      {
        sc.SetDealerTax1(quote.Tax3);
        sc.SetDealerTax2(quote.Tax4);
        sc.SetDealerPricingInfoFromTaxCode(ctc);
      }

      RunPricingMarginUpdates(sc, quote, appObject, customerDiscount);
      
      //Add the setupCharge to the quote
      ((System.Collections.ArrayList)quote.SetupCharges).Add(sc);
      progPoints.AfterNewSetupCharge(new AfterSetupChargeParams(appObject, quote, sc));
    }

    public static void AfterEditSetupCharge(SetupCharge sc, clsQuotation quote, clsApplicationObject appObject, AProgrammingPoints progPoints, float customerDiscount = -1, bool dealerTaxableEdited = false)
    {
      // When the flag is false, the existing dealer tax rates are kept. A DealerTaxable value
      // outside the four cases also leaves both rates unchanged.
      if (dealerTaxableEdited)
      {
        switch (sc.DealerTaxable)
        {
          case TaxCalculationTypes.No:
            sc.SetDealerTax1(0.0);
            sc.SetDealerTax2(0.0);
            break;

          case TaxCalculationTypes.Yes:
            sc.SetDealerTax1(quote.Tax3);
            sc.SetDealerTax2(quote.Tax4);
            break;

          case TaxCalculationTypes.Tax1Only:
            sc.SetDealerTax1(quote.Tax3);
            sc.SetDealerTax2(0.0);
            break;

          case TaxCalculationTypes.Tax2Only:
            sc.SetDealerTax1(0.0);
            sc.SetDealerTax2(quote.Tax4);
            break;
        }
      }

      RunPricingMarginUpdates(sc, quote, appObject, customerDiscount);

      progPoints.AfterEditSetupCharge(new AfterSetupChargeParams(appObject, quote, sc));
    }

    public static void RunPricingMarginUpdates(SetupCharge sc, clsQuotation quote, clsApplicationObject appObject, float customerDiscount = -1)
    {
      // Either security right is enough, and the result is passed as two separate arguments to
      // UpdateMargin.
      bool twoStepAccess = appObject.User.ValidateSecurity("TwoStepUser") || appObject.User.ValidateSecurity("TwoStep");

      //Find the customer price for this setup charge
      Pricing.UpdatePricing(sc, customerDiscount, appObject.AppConfig.DiscountUserEnteredParts);

      //Update the margin
      Pricing.UpdateMargin(sc, 
        quote.CustomerPriceItems, 
        twoStepAccess, 
        twoStepAccess, 
        quote.MarkupType, 
        quote.QuoteType, 
        appObject.AppConfig.UseCustomerListPrice, 
        true,
        false, 
        false, 
        null, 
        null, 
        false, 
        UserContexts.ManualItem,
        -1,
        appObject.AppConfig.CopyDealerPriceToCustomerPriceForManualLines, 
        quote.TwoStepCompanyMarkupPriceType, 
        quote.TwoStepCompanyDiscounts);

      // The surtax base is capped at the quote's limit. With rate 5 and limit 1000, a dealer price
      // of 1500 gives 5 × 1000 / 100 = 50, and a price of 400 gives 20.
      if (Convert.ToDecimal(sc.DealerPrice) >= quote.TotalSurtaxLimit)
      {
        sc.TotalSurtaxAmt = quote.TotalSurtaxRate * quote.TotalSurtaxLimit / 100;
      }
      else
      {
        sc.TotalSurtaxAmt = quote.TotalSurtaxRate * Convert.ToDecimal(sc.DealerPrice) / 100;
      }
    }

    /// <summary>
    /// The range checks return the allowed min and max for markup amount and percent through out
    /// parameters, along with whether each value falls within its range. These results and the
    /// quote's preferences are then applied by Pricing.SetMarginPreferences.
    /// </summary>
    private static void SetMarginPreferences(SetupCharge sc, clsQuotation quote, clsApplicationObject appObject)
    {
      //preferences
      float markupAmtMinPref = 0, markupAmtMaxPref = 0, markupPctMinPref = 0, markupPctMaxPref = 0;
      bool allowMarginPct = true, allowMarginAmt = true;

      //Get Preferences
      ZALDETIA.CommonLibrary.Preferences.clsPreferencesList prefList = appObject.DataAccess.GetQuotePreferences(quote.QuotationID, true);

      //Check the Markup Amt and Markup% Ranges
      allowMarginAmt = WeltaRia.PricingShared.CheckMarginAmtRange(quote.ClientID, quote.TwoStepCompanyID, Convert.ToSingle(sc.MarkupAmt), out markupAmtMinPref, out markupAmtMaxPref, appObject.DataAccess);
      allowMarginPct = WeltaRia.PricingShared.CheckMarginPctRange(quote.ClientID, quote.TwoStepCompanyID, Convert.ToSingle(sc.MarkupPct), out markupPctMinPref, out markupPctMaxPref, appObject.DataAccess);

      Pricing.SetMarginPreferences(quote, sc, markupAmtMinPref, markupAmtMaxPref, markupPctMinPref, markupPctMaxPref, allowMarginPct, allowMarginAmt, prefList);
    }
  }
}
