/*
 * Opens a modal dialog to edit a line item's price modifiers, discounts and customer price
 * modifiers, then reprices the line from what changed. Configuration picks one of three forms:
 * grouped, table or plain discount. After the dialog closes, the out flags record what was edited,
 * and they drive the later steps in order. Changed mods recompute the list price against a
 * snapshot taken before the dialog opened. Changed mods or discounts recompute the dealer price.
 * Any change then updates margin, either for this line item alone with hooks around it, or through
 * tiered promotion across the brand's line item masters.
 */
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.User;

namespace ZALDETIA.PriceMods;

public class LineItemDiscountsShared
{
    public static void DisplayLineItemDiscountsForm(
        clsLineItemMaster LIM,
        clsLineItem LineItem,
        clsQuotation Quote,
        float QuoteDiscount,
        clsApplicationObject AppObject,
        AProgrammingPoints programmingPoints,  
        Icon Icon,
        IWin32Window DialogOwner,
        bool UseCustomerListPriceCodes,
        LineItemDiscountsFormContext Context,
        out bool EditedMods,
        out bool EditedDiscounts,
        out bool EditedCustomerMods,
        out bool UpdatedDealerPrice)
    {
        clsApplicationConfiguration AppConfig = AppObject.AppConfig;
        clsUser User = AppObject.User;

        // when the form is opened in espanel we want to lock the controls if 
        // the pricing is locked 
        bool DisableFields = (Context != LineItemDiscountsFormContext.Quotation &
            LineItem.ManufacturerPricingLocked) | LIM.PreventPricingChanges;

        // Remember the original price mods so that we can see if they have been updated
        clsNameValueVisibleList OriginalPriceMods = new clsNameValueVisibleList(LineItem.PricingModifiers);
        // The clone is the baseline later handed to Pricing.UpdateListPrice, so it is taken before
        // any form can replace LineItem.PricingModifiers.
        OriginalPriceMods = (clsNameValueVisibleList)OriginalPriceMods.Clone();

        // All four out flags start false, so a cancelled dialog skips every repricing step below.
        EditedDiscounts = false;
        EditedMods = false;
        EditedCustomerMods = false;
        UpdatedDealerPrice = false;

        // Now launch the form
        bool RecalcPriceMods = AppConfig.RecalculateDiscounts;

        // Grouped editing wins when both GroupPriceModsDiscounts and EditDiscountsAsTable are set.
        if (AppConfig.GroupPriceModsDiscounts == true)
        {
            // This form receives no customer mods, so EditedCustomerMods stays false on this path.
            FormGroupedMods frmGroupedMods = new(LineItem.PricingModifiers, LineItem.Discounts, LineItem.ListPrice, User, AppConfig, DisableFields);
            frmGroupedMods.Icon = Icon;
            frmGroupedMods.StartPosition = FormStartPosition.CenterParent;

            if (frmGroupedMods.ShowDialog(DialogOwner) == DialogResult.OK)
            {
                if (frmGroupedMods.UpdatedPriceMods)
                {
                    EditedMods = true;
                    // The form's lists are copied into new lists before being assigned to the line
                    // item.
                    LineItem.PricingModifiers = new clsNameValueVisibleList(frmGroupedMods.PriceMods);
                }

                if (frmGroupedMods.UpdatedDiscounts)
                {
                    EditedDiscounts = true;
                    LineItem.Discounts = new clsNameValueVisibleList(frmGroupedMods.Discounts);
                }
            }

            // We won't recalcuate the PriceMods (lower grid) when updating using this form.
            // Rows will either be updated one by one, or all at
            // once when Done button is selected.
            RecalcPriceMods = false;
        }
        else if (AppConfig.EditDiscountsAsTable == true)
        {
            FormPriceModsDiscounts frmPriceModsDiscounts
                = new(
                LineItem.PricingModifiers,
                LineItem.Discounts,
                LineItem.PricingModifiersCustomer,
                LineItem.ListPrice,
                User,
                AppConfig,
                DisableFields,
                LineItem.CostMods,
                UseCustomerListPriceCodes);

            frmPriceModsDiscounts.Icon = Icon;
            // Unlike the grouped path, RecalcPriceMods keeps its configured value here and in the
            // plain form path.
            if (frmPriceModsDiscounts.ShowDialog(DialogOwner) == DialogResult.OK)
            {
                if (frmPriceModsDiscounts.UpdatedPriceMods)
                {
                    EditedMods = true;
                    LineItem.PricingModifiers = frmPriceModsDiscounts.GetUpdatedPriceMods();
                }

                if (frmPriceModsDiscounts.UpdatedDiscounts)
                {
                    EditedDiscounts = true;
                    LineItem.Discounts = frmPriceModsDiscounts.GetUpdatedDiscounts();
                }

                if (frmPriceModsDiscounts.UpdatedCustomerPriceMods)
                {
                    EditedCustomerMods = true;
                    // Only this form can write customer price mods back to the line item.
                    LineItem.PricingModifiersCustomer = frmPriceModsDiscounts.GetUpdatedCustomerPriceMods();
                }
            }
        }
        else
        {
            FormDiscount frmDiscount = new(
                LineItem.PricingModifiers,
                LineItem.Discounts,
                LineItem.PricingModifiersCustomer,
                LineItem.ListPrice,
                User,
                AppConfig,
                DisableFields,
                LineItem.CostMods);

            // Shows the quote's markup type with the line's markup percent and customer price
            // alongside the editable grids.
            frmDiscount.ShowCustomerNetPriceAndDiscountPercent(
                Quote.MarkupType,
                LineItem.MarkupPct,
                LineItem.CustomerPrice);

            if (frmDiscount.ShowDialog(DialogOwner) == DialogResult.OK)
            {
                // Only the flags are copied here; the line item's lists are not reassigned in this
                // method after this dialog.
                EditedCustomerMods = frmDiscount.UpdatedCustomerPriceMods;
                EditedDiscounts = frmDiscount.UpdatedDiscounts;
                EditedMods = frmDiscount.UpdatedPriceMods;
            }
        }

        // Update PriceMods
        if (EditedMods == true)
        {
            // Compares the edited mods against OriginalPriceMods. RecalcPriceMods is false after
            // the grouped form, so that path skips recalculation.
            Pricing.UpdateListPrice(LineItem, OriginalPriceMods, RecalcPriceMods);
        }

        //Update Discounts / Dealer Price
        if (EditedMods == true || EditedDiscounts == true)
        {
            // A discount-only edit still refreshes the dealer price, and its result decides
            // whether the margin step below runs.
            UpdatedDealerPrice = PricingHelper.UpdateDealerPriceAfterEditingPriceMods(LineItem, Quote, AppObject, QuoteDiscount);
        }

        // Update everything based on any changes
        if (EditedMods == true | UpdatedDealerPrice == true | EditedCustomerMods == true)
        {
            DoesTieredPricingExistForBrandParameters reprice = new DoesTieredPricingExistForBrandParameters(Quote, LIM.BrandID);

            // Tiered pricing at either the brand level (from the programming point) or the line
            // item level sends repricing down the brand-wide branch.
            if (!programmingPoints.DoesTieredPricingExistForBrand(reprice) && !LineItem.DoesTieredPricingExist())
            {
                var updatePrices = new BeforeUpdateMarginParameters(BeforeUpdateMarginParametersTypes.LineItem, Quote, LIM, LineItem, AppObject);
                // The before-hook runs before UpdateMarginFromQuote and the after-hook after it,
                // so both hooks see the line item around the margin update.
                programmingPoints.BeforeUpdateMargin(updatePrices);

                AppObject.UpdateMarginFromQuote(LIM, LineItem, Quote, true, false, UseCustomerListPriceCodes);

                var afterUpdatePrices = new AfterUpdateMarginParameters(AfterUpdateMarginParametersTypes.LineItem, Quote, LIM, LineItem, AppObject);
                programmingPoints.AfterUpdateMargin(afterUpdatePrices);
            }
            else
            {
                // Tiered pricing can depend on other lines of the same brand, so every line item
                // master the quote returns for this brand is repriced together instead of this
                // line alone.
                LineItemMasterList limsToReprice = Quote.GetLineItemMastersToReprice(LIM.BrandID);
                PricingHelper.UpdateMarginWithTieredPromotion(programmingPoints, Quote, AppObject, UseCustomerListPriceCodes, limsToReprice, LIM.BrandID);
            }
        }
    }
}
