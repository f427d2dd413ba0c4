/*
 * Turns one quotation line item into the string fields that the rest of this creator reports from.
 * Nearly every field is a display string. The method first resets the pricing fields to zero and
 * fills them only when line item prices are enabled. Special-order lines whose pricing is not yet
 * set can show "T.B.D." instead of amounts. It then builds a picture as Base64 PNG text, from a
 * stored image or by rendering drawing primes, and builds a per-modifier price breakdown. Each
 * call overwrites shared instance fields, which is why many are explicitly reset so no value
 * carries over from the previous line item.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using static DorroTo.RenderControl.Primes.DrawRegion;

namespace WeltaRia
{
    public partial class BaseInvoiceCreator : ZALDETIA.IInvoiceCreator.IInvoiceCreator
    {
        /// <summary>
        /// QuoteData is read only by the touch time calculation at the end. oLIM supplies the
        /// dealer vendor used for the image path and the product knowledge version, and oLI
        /// supplies everything else.
        /// </summary>
        protected virtual void SetupLineItem(CommonLibrary.Quotation.clsQuotation QuoteData, CommonLibrary.Quotation.clsLineItemMaster oLIM, CommonLibrary.Quotation.clsLineItem oLI)
        {
            // The "c" format uses the current culture's currency format, so zero becomes "$0.00"
            // in en-US. The real line price is written only inside the line item prices block.
            LinePrice = 0d.ToString("c");
            LineItemNumber = oLI.Number.ToString();
            LineItemName = oLI.LineItemName;
            LeadTime = oLI.LeadTime.ToString();
            Description = oLI.Description;
            Room = oLI.Room;
            Quantity = oLI.Quantity.ToString();
            ProductCode = oLI.ProductCode;
            Comment = oLI.Comment;
            SequenceID = oLI.SeqID.ToString();
            sLIDescriptionXML = oLI.DescriptionXML;
            LINotes = oLI.LINotes;
            // The weight is extended by quantity before formatting. A unit weight of 12.5 with
            // quantity 4 gives "50".
            LIWeight = Convert.ToString(oLI.Weight * oLI.Quantity);
            // The flag is true only when the setting is not None, the line is a special-order
            // unit, and its pricing has not been set. Every later "T.B.D." choice depends on this
            // flag.
            if ((m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != CommonLibrary.SpecialOrderBeforePricingSetDisplayTBD.None) && oLI.SpecialOrderUnit && !oLI.SpecialUnitPricingSet)
            {
                LineHasAnyTBDLines = true;
            }
            else
            {
                LineHasAnyTBDLines = false;
            }

            if (m_bShowCost)
            {
                // Because the flag can only be true when the setting is not None, the ternaries in
                // this branch resolve to "T.B.D." for both cost fields.
                if (LineHasAnyTBDLines)
                {
                    Cost = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != CommonLibrary.SpecialOrderBeforePricingSetDisplayTBD.None ? "T.B.D." : oLI.ManufacturerCost.ToString("c"));
                    ExtendedCost = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != CommonLibrary.SpecialOrderBeforePricingSetDisplayTBD.None ? "T.B.D." : oLI.ManufacturerExtendedCost.ToString("c"));
                }
                else
                {
                    Cost = oLI.ManufacturerCost.ToString("c");
                    ExtendedCost = oLI.ManufacturerExtendedCost.ToString("c");
                }
            }
            else if (LineHasAnyTBDLines)
            {
                Cost = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != CommonLibrary.SpecialOrderBeforePricingSetDisplayTBD.None ? "T.B.D." : 0d.ToString("c"));
                ExtendedCost = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != CommonLibrary.SpecialOrderBeforePricingSetDisplayTBD.None ? "T.B.D." : 0d.ToString("c"));
            }
            else
            {
                Cost = 0d.ToString("c");
                ExtendedCost = 0d.ToString("c");
            }

            // A missing project name, PO number or special-order document becomes an empty string,
            // so these fields never hold null.
            if (oLI == null || oLI.ProjectName == null)
            {
                sLIProjectName = "";
            }
            else
            {
                sLIProjectName = oLI.ProjectName;
            }

            if (oLI == null || oLI.PONumber == null)
            {
                sLIPONumber = "";
            }
            else
            {
                sLIPONumber = oLI.PONumber;
            }

            if (oLI == null || oLI.SpecialOrderChangesDocument == null)
            {
                sSpecialOrderInstructions = "";
            }
            else
            {
                sSpecialOrderInstructions = oLI.SpecialOrderChangesDocument;
            }

            // Zero maps to "Not Tested", and both values at -1 maps to "Not Calculated". Each side
            // is checked on its own. With DPPositive 0 and DPNegative -1, positive becomes "Not
            // Tested" and negative becomes "-1", because the "Not Calculated" case needs both
            // values at -1.
            if (oLI.DPPositive == 0.0f)
            {
                DPPositive = "Not Tested";
            }
            else if (oLI.DPNegative == -1 && oLI.DPPositive == -1)
            {
                DPPositive = "Not Calculated";
            }
            else
            {
                DPPositive = oLI.DPPositive.ToString();
            }

            if (oLI.DPNegative == 0.0f)
            {
                DPNegative = "Not Tested";
            }
            else if (oLI.DPNegative == -1 && oLI.DPPositive == -1)
            {
                DPNegative = "Not Calculated";
            }
            else
            {
                DPNegative = oLI.DPNegative.ToString();
            }

            // Without a client SKU, both SKU fields become empty strings rather than keeping the
            // previous line's values.
            if (oLI.ClientSKU != null)
            {
                LIClientSKUNumber = oLI.ClientSKU.SKUNumber;
                LIClientSKUOverrideDescription = oLI.ClientSKU.OverrideDescription;
            }
            else
            {
                LIClientSKUNumber = string.Empty;
                LIClientSKUOverrideDescription = string.Empty;
            }

            // Pricing fields are reset to zero first. When line item prices are turned off, the
            // report shows these zeros. Some use currency format and others plain "0", and the
            // block below keeps the same format for each field.
            MarkupPct = 0d.ToString();
            MarkupAmt = 0d.ToString();
            FreightCharge = 0d.ToString("c");
            ExtendedPrice = 0d.ToString("c");
            DealerExtendedPrice = 0d.ToString("c");
            CustomerPrice = 0d.ToString("c");
            CustomerListPrice = 0d.ToString("c");
            ExtendedPromoSavings = 0d.ToString("c");
            SavingsPercentage = 0d.ToString();
            CustomerPromoText = string.Empty;
            DiscountPrice = 0d.ToString("c");
            TwoStepPrice = 0d.ToString("c");
            TwoStepExtendedPrice = 0d.ToString("c");
            DealerFreight = 0d.ToString("c");
            DealerHandling = 0d.ToString("c");
            DealerPackingCharge = 0d.ToString("c");
            DealerMisc = 0d.ToString("c");
            sLIFreightPct = 0d.ToString();
            sLILaborAmount = 0d.ToString();
            sLILaborPct = 0d.ToString();
            CustomerInstallPrice = 0d.ToString();
            DealerMarkupAmt = 0d.ToString("c");
            DealerMarkupPct = 0d.ToString();
            GrossMargin = 0d.ToString();
            Multiplier = 0d.ToString();
            OverrideDealerPrice = bool.FalseString;
            OverrideCustomerPrice = bool.FalseString;
            UValue = string.Empty;
            DPRating = string.Empty;
            PackageName = string.Empty;
            PackageNumber = string.Empty;
            // These values are copied whether or not prices are shown. The modifier lists assigned
            // here feed the price breakdown further down.
            ShippingVolume = oLI.ShippingVolume.ToString();
            PriceMods = oLI.PricingModifiers;
            CostMods = oLI.CostMods;
            DiscountMods = oLI.Discounts;
            Limitations = oLI.Limitations;
            LineItemWarranties = oLI.Warranties;
            // DateTime.MinValue is treated as "no ship date", and it is replaced with a readable
            // message.
            if (oLI.ShipDate != DateTime.MinValue)
            {
                PlannedShipDate = oLI.ShipDate.ToShortDateString();
            }
            else
            {
                PlannedShipDate = "Planned Ship Date Not Set";
            }

            // Configured products take their unit of measure from the first extra field,
            // upper-cased. This assumes ExtraFields is not null and has at least one entry
            // whenever ConfiguratorType is not NoConfigurator.
            if (oLI.ConfiguratorType == CommonLibrary.ConfiguratorTypes.NoConfigurator)
            {
                UOM = "EA";
            }
            else
            {
                UOM = Convert.ToString(oLI.ExtraFields[0]).ToUpper();
            }

            // PKNotes starts empty and is filled by GeneratePKNotes through the ref parameter.
            PKNotes = "";
            GeneratePKNotes(oLI, ref PKNotes);

            m_bSpecialOrderUnit = oLI.SpecialOrderUnit;

            // LIField1 to LIField3 and LIField9 are zero currency placeholders that the prices
            // block overwrites. The rest stay empty in this method.
            LIField1 = 0d.ToString("c");
            LIField2 = 0d.ToString("c");
            LIField3 = 0d.ToString("c");
            LIField4 = String.Empty;
            LIField5 = String.Empty;
            LIField6 = String.Empty;
            LIField7 = String.Empty;
            LIField8 = String.Empty;
            LIField9 = 0d.ToString("c");
            LIField10 = String.Empty;
            LIField11 = String.Empty;
            LIField12 = String.Empty;
            LIField13 = String.Empty;
            LIField14 = String.Empty;
            LIField15 = String.Empty;
            LIField16 = String.Empty;
            LIField17 = String.Empty;
            LIField18 = String.Empty;
            LIField19 = String.Empty;
            LIField20 = String.Empty;
            LIFieldXML = String.Empty;

            // This is a reset only, because sLIBackorder is overwritten again after the prices
            // block. The manufacturing branch stays empty if the branch lookup finds no match.
            sLIBackorder = String.Empty;

            sLIManufacturingBranch = String.Empty;

            AppliedCustomerPromotionsList = oLI.AppliedCustomerPromotions;

            // The list is cleared so extra fields from the previous line item don't accumulate. A
            // null ExtraFields list leaves it empty.
            LIExtraFields.Clear();

            if (oLI != null && oLI.ExtraFields != null)
            {
                foreach (string sExtraField in oLI.ExtraFields)
                {
                    LIExtraFields.Add(sExtraField);
                }
            }

            m_sLICustomTextField1 = oLI.CustomTextField1;

            // Everything in this block depends on the report option. Without it, the zero values
            // set above remain.
            if (m_oReportOptions.LineItemPrices)
            {
                // The six values start at zero and are filled by GetLineItemValueAddAmounts
                // through ref parameters. Later fields use them as follows: newPrice for the line
                // price, quotePriceExt for the extended price, oLIAddCharge for the dealer
                // extended price, oLIAddChargePrice and oLIAddChargeExtPrice for the customer
                // prices, and discount for DiscountPrice.
                var oLIAddCharge = default(double);
                var quotePriceExt = default(double);
                var discount = default(double);
                var oLIAddChargePrice = default(double);
                var oLIAddChargeExtPrice = default(double);
                var newPrice = default(double);
                GetLineItemValueAddAmounts(oLI, ref newPrice, ref discount, ref oLIAddCharge, ref oLIAddChargeExtPrice, ref oLIAddChargePrice, ref quotePriceExt);
                double finalPrice;
                if (LineHasAnyTBDLines)
                {
                    // LinePrice and ExtendedPrice use "!= None", so a flagged line always shows
                    // "T.B.D." here. The customer, two-step and dealer extended fields show
                    // "T.B.D." only when the setting is All, and show real amounts otherwise.
                    // Promo savings and savings percentage keep their zero reset on this path.
                    LinePrice = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != CommonLibrary.SpecialOrderBeforePricingSetDisplayTBD.None ? "T.B.D." : newPrice.ToString("c"));
                    ExtendedPrice = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != CommonLibrary.SpecialOrderBeforePricingSetDisplayTBD.None ? "T.B.D." : quotePriceExt.ToString("c"));
                    CustomerPrice = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD == CommonLibrary.SpecialOrderBeforePricingSetDisplayTBD.All ? "T.B.D." : oLIAddChargePrice.ToString("c"));
                    CustomerListPrice = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD == CommonLibrary.SpecialOrderBeforePricingSetDisplayTBD.All ? "T.B.D." : oLIAddChargeExtPrice.ToString("c"));
                    TwoStepPrice = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD == CommonLibrary.SpecialOrderBeforePricingSetDisplayTBD.All ? "T.B.D." : oLI.TwoStepPrice.ToString("c"));
                    TwoStepExtendedPrice = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD == CommonLibrary.SpecialOrderBeforePricingSetDisplayTBD.All ? "T.B.D." : oLI.TwoStepExtendedPrice.ToString("c"));
                    DealerExtendedPrice = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD == CommonLibrary.SpecialOrderBeforePricingSetDisplayTBD.All ? "T.B.D." : oLIAddCharge.ToString("c"));
                }
                else
                {
                    LinePrice = newPrice.ToString("c");
                    // Savings per unit is the customer list price minus the customer price,
                    // extended by quantity. A list price of 120 and a price of 100 at quantity 3
                    // give (120 - 100) × 3 = 60, shown as "$60.00".
                    ExtendedPromoSavings = ((oLIAddChargeExtPrice - oLIAddChargePrice) * oLI.Quantity).ToString("c");
                    var totalPromoSavings = default(double);
                    // Adds the savings of every applied customer promotion. The total drives the
                    // savings percentage, not ExtendedPromoSavings.
                    foreach (CommonLibrary.AppliedCustomerPromotion aPromo in oLI.AppliedCustomerPromotions)
                    {
                        totalPromoSavings += aPromo.Savings;
                    }

                    // For list prices below 10, the summed savings are rounded to three decimals
                    // before the ratio is taken.
                    if (oLIAddChargeExtPrice < 10d)
                    {
                        totalPromoSavings = System.Math.Round(totalPromoSavings, 3);
                    }

                    // The ratio is total savings over the customer list price, so 15 of savings on
                    // 120 gives 0.125.
                    double percSavings = totalPromoSavings / oLIAddChargeExtPrice;

                    // The percentage is written only when the savings are positive. Otherwise
                    // SavingsPercentage keeps its "0" reset.
                    if (percSavings > 0.0)
                    {
                        // The digit count follows trailing zeros of the ratio at four decimals
                        // times 10000. For 0.125 this gives "1250", which ends in one zero, so
                        // "p1" gives "12.5%". For 0.25 it gives "2500", so "p0" gives "25%". Any
                        // other value keeps two decimals.
                        string sSavingsPct = (System.Math.Round(percSavings, 4) * 10000.0).ToString();
                        var decimalPrecision = 2;
                        if (sSavingsPct.EndsWith("00"))
                        {
                            decimalPrecision = 0;
                        }
                        else if (sSavingsPct.EndsWith("0"))
                        {
                            decimalPrecision = 1;
                        }

                        // Some cultures put a space before the percent sign, and Replace removes
                        // it so the output reads "12.5%".
                        SavingsPercentage = percSavings.ToString("p" + decimalPrecision).Replace(" %", "%");
                    }

                    ExtendedPrice = quotePriceExt.ToString("c");
                    DealerExtendedPrice = oLIAddCharge.ToString("c");

                    var currCustomerInfo = new CustomerPromotionsInfoParam();
                    currCustomerInfo.CustomerListPriceExt = oLIAddChargeExtPrice * oLI.Quantity; // Customer Friendly - use for Total Savings so price*qty jives with the total
                    currCustomerInfo.CalcListPrice = oLIAddChargeExtPrice; // Actual price - use for Savings % and such
                    currCustomerInfo.CustomerPriceExt = quotePriceExt.ToString("c");
                    currCustomerInfo.Promotions = AppliedCustomerPromotionsList;
                    currCustomerInfo.Quantity = Convert.ToDouble(oLI.Quantity);

                    // The promotion description is used only when translation reports success.
                    // Otherwise CustomerPromoText stays the empty string set earlier.
                    if (TranslateCustomerPromotionText(currCustomerInfo))
                    {
                        CustomerPromoText = currCustomerInfo.PromotionDescription;
                    }

                    CustomerPrice = oLIAddChargePrice.ToString("c");
                    CustomerListPrice = oLIAddChargeExtPrice.ToString("c");
                    TwoStepPrice = oLI.TwoStepPrice.ToString("c");
                    TwoStepExtendedPrice = oLI.TwoStepExtendedPrice.ToString("c");
                }

                // These fields are set for both flagged and unflagged lines. Markup, freight,
                // labor and dealer charges are therefore never masked as "T.B.D.".
                MarkupPct = oLI.MarkupPct.ToString();
                MarkupAmt = oLI.MarkupAmt.ToString();
                FreightCharge = oLI.FreightCharge.ToString("c");
                sLIFreightPct = oLI.FreightPct.ToString();
                sLILaborPct = oLI.LaborBucketPct.ToString();
                sLILaborAmount = oLI.LaborBucketAmt.ToString("C");
                DiscountPrice = discount.ToString("c");
                DealerFreight = oLI.DealerFreight.ToString("c");
                DealerHandling = oLI.DealerHandling.ToString("c");
                DealerMarkupPct = oLI.DealerMarkupPct.ToString();
                DealerMarkupAmt = oLI.DealerMarkupAmt.ToString("c");
                // Gross margin is derived from the markup by a library routine. The multiplier is
                // 1 minus the markup, so a markup of 0.3 gives "0.7".
                GrossMargin = (CommonLibrary.Pricing.MarkupPctToGrossMargin(oLI.MarkupPct.ToString()));
                Multiplier = (1 - oLI.MarkupPct).ToString();
                OverrideDealerPrice = oLI.OverrideDealerPrice.ToString();
                OverrideCustomerPrice = oLI.OverrideCustomerPrice.ToString();

                PackageNumber = oLI.PackageNumber;
                PackageName = oLI.PackageName;

                // With no installation charges, CustomerInstallPrice keeps its plain "0" reset
                // rather than a currency string.
                if (oLI.InstallationCharges.HasCharges())
                {
                    CustomerInstallPrice = oLI.InstallationCharges.CustomerExtendedPrice(oLI, false).ToString("c");
                }

                // A negative packing charge is shown as zero. When the setting includes quantity,
                // the charge is rounded to cents and then extended. A charge of 10.004 at quantity
                // 3 gives 10.00 × 3 = "$30.00".
                if (oLI.PackingCharge < 0d)
                {
                    DealerPackingCharge = (0).ToString("c");
                }
                else if ((m_oAppConfig != null) && m_oAppConfig.PackingChargeIncludeQuantity)
                {
                    DealerPackingCharge = ((oLI.Quantity * System.Math.Round(oLI.PackingCharge, 2)).ToString("c"));
                }
                else
                {
                    DealerPackingCharge = oLI.PackingCharge.ToString("c");
                }

                DealerMisc = (oLI.DealerMisc.ToString("c"));
                // LIField1 is the extended quote price minus the dealer add charge. For example
                // 500 - 50 gives "$450.00", while LIField2 and LIField3 hold the two inputs.
                finalPrice = quotePriceExt - oLIAddCharge;
                LIField1 = finalPrice.ToString("c");
                LIField2 = oLIAddCharge.ToString("c");
                LIField3 = quotePriceExt.ToString("c");
                LIField9 = oLI.ManufacturerPrice.ToString("c");
            }

            // These are placeholders. Both are overwritten after the picture is built, with the
            // line's configurator type and oLIM's knowledge version.
            ConfiguratorType = string.Empty;
            LIConfiguratorPKVersion = "0";
            sLIBackorder = oLI.Backordered.ToString();

            // Scans the shipping branches for the line's manufacturing branch ID and keeps the
            // first match's name. With no match, the empty value set earlier remains.
            foreach (CommonLibrary.ShippingBranch oShippingBranch in m_oDataAccess.GetShippingBranches())
            {
                if (oShippingBranch.ShippingBranchID == oLI.ManufacturingBranchID)
                {
                    sLIManufacturingBranch = oShippingBranch.Name;
                    break;
                }
            }

            LineItemExtraData oLineItemExtraData;

            // The extra data supplies the configured dimensions, descriptions, U-value and DP
            // rating. UValue and DPRating here replace the empty values reset earlier.
            oLineItemExtraData = GetLineItemExtraData(oLI);
            ExtraFields = oLineItemExtraData.ExtraFields;
            CustomFields = oLineItemExtraData.CustomFieldCollection;
            ShortConfigDesc = oLineItemExtraData.ShortConfigDesc;
            LongConfigDesc = oLineItemExtraData.LongConfigDesc;
            UValue = oLineItemExtraData.UValue;
            DPRating = oLineItemExtraData.DPRating;


            sLongDescription = oLineItemExtraData.LongDescription;
            // Each call writes a converted display string and a raw string through its two ref
            // parameters, pairing a width with a height.
            PerformMeasurementConversionForDimension(oLineItemExtraData.RoughOpeningWidth, oLineItemExtraData.RoughOpeningHeight, ref RoughOpening, ref RoughOpeningRaw);
            PerformMeasurementConversionForDimension(oLineItemExtraData.FrameWidth, oLineItemExtraData.FrameHeight, ref FrameSize, ref FrameSizeRaw);
            PerformMeasurementConversionForDimension(oLineItemExtraData.BrickmouldWidth, oLineItemExtraData.BrickmouldHeight, ref BrickmouldSize, ref BrickmouldSizeRaw);

            // If conversion throws, the raw overall rough opening is shown unconverted instead of
            // failing the whole line.
            try
            {
                OverallRORaw = oLineItemExtraData.OverallRO;
                OverallRO = MeasurementConversion(OverallRORaw);
            }
            catch
            {
                OverallRO = OverallRORaw;
            }

            OverallUnitSizeRaw = oLineItemExtraData.OverAllUnitSize;
            // An empty or null overall unit size leaves both fields empty and skips conversion.
            if (string.IsNullOrEmpty(OverallUnitSizeRaw))
            {
                OverallUnitSize = string.Empty;
                OverallUnitSizeRaw = string.Empty;
            }
            else
            {
                OverallUnitSize = MeasurementConversion(OverallUnitSizeRaw);
            }

            TipToTiptype = oLineItemExtraData.DecTipToTiptype;


            // Each dimension is converted in its own try block. One value that can't be converted
            // falls back to its raw text without affecting the others.
            try
            {
                BrickmouldHeight = MeasurementConversion(oLineItemExtraData.DecBrickmouldHeight);
            }
            catch
            {
                BrickmouldHeight = oLineItemExtraData.DecBrickmouldHeight;
            }

            try
            {
                BrickmouldWidth = MeasurementConversion(oLineItemExtraData.DecBrickmouldWidth);
            }
            catch
            {
                BrickmouldWidth = oLineItemExtraData.DecBrickmouldWidth;
            }

            try
            {
                MasonryHeight = MeasurementConversion(oLineItemExtraData.DecMasonryHeight);
            }
            catch
            {
                MasonryHeight = oLineItemExtraData.DecMasonryHeight;
            }

            try
            {
                MasonryWidth = MeasurementConversion(oLineItemExtraData.DecMasonryWidth);
            }
            catch
            {
                MasonryWidth = oLineItemExtraData.DecMasonryWidth;
            }

            try
            {
                RoughOpeningHeight = MeasurementConversion(oLineItemExtraData.DecRoughOpeningHeight);
            }
            catch
            {
                RoughOpeningHeight = oLineItemExtraData.DecRoughOpeningHeight;
            }

            try
            {
                RoughOpeningWidth = MeasurementConversion(oLineItemExtraData.DecRoughOpeningWidth);
            }
            catch
            {
                RoughOpeningWidth = oLineItemExtraData.DecRoughOpeningWidth;
            }

            // The picture source is chosen in this order. First comes the stored image when saving
            // line item images is enabled. Next are rendered primes when the native prime data
            // exists. Then comes any stored image, and finally no picture. The picture graphic
            // report option is required for every source.
            bool bSaveImage = false;

            if (m_oAppConfig != null && m_oAppConfig.SaveLineItemImage && (oLI.Image != null) && m_oReportOptions.PictureGraphic)
            {
                bSaveImage = true;
            }
            else if ((m_oReportOptions.PictureGraphic) && (oLI.SerializedDrawingPrimesNative != null))
            {
                StreamWriter openFieldStream;
                //Use alternative configurator renderedImages Override
                string imageOverride = RegionImage.ImageOverRidePath;
                try
                {
                    // The override is applied only when dealer vendors are loaded, the line master
                    // has a positive vendor ID, the vendor is found, and it returns a non-null
                    // path.
                    if (m_lDealerVendors != null && m_lDealerVendors.Count > 0 && oLIM.DealerVendor.VendorID > 0)
                    {
                        CommonLibrary.DealerVendor.DealerVendorDefinition vendor = m_lDealerVendors.GetVendor(oLIM.DealerVendor.VendorID);
                        if (vendor != null)
                        {
                            string windowAndDoorConfPath = vendor.GetWindowAndDoorConfiguratorImagesPath();
                            if (windowAndDoorConfPath != null)
                            {
                                RegionImage.ImageOverRidePath = windowAndDoorConfPath;
                            }
                        }
                    }

                    //*** Primes in Image
                    var renderer = new DorroTo.RenderControl.RenderDrawing();
                    // The renderer takes this creator's line-level display flags and shares its
                    // Direct3D cache by reference with the additional drawings.
                    renderer.HideTextPrimes = LIHideTextPrimes;
                    renderer.WireOnly = LIWireOnly;
                    renderer.BlackOnWhite = LIBlackOnWhite;
                    renderer.UseDirect3DCache(ref m_oDirect3DCache);
                    try
                    {
                        // If the primes can't be deserialized, the exception is written to
                        // error.log in the working directory. Rendering then continues without
                        // those containers assigned.
                        renderer.PrimeContainers = new Controls.RenderControl.Primes.PrimeConverter().ConvertStreamToPrimes(oLI.SerializedDrawingPrimes);
                    }
                    catch (Exception ex)
                    {
                        openFieldStream = new StreamWriter("error.log");
                        ((StreamWriter)openFieldStream).WriteLine(ex.Message + ex.StackTrace);
                        ((StreamWriter)openFieldStream).Close();
                    }

                    renderer.ImagePPI = ImagePPI;
                    if (bScaledThumbnails)
                    {
                        // Scaling starts both factors at Scale. ScaleImage then updates them and
                        // m_iResHeight/m_iResWidth by reference, and those resolutions set the
                        // bitmap size used below.
                        ImageScalingHeight = Scale;
                        ImageScalingWidth = Scale;
                        CommonLibrary.UI.ImageHelpers.ScaleImage(renderer, bNoScale, fPictureHeight, fPictureWidth, ImagePPI, m_oAppConfig.ResolutionHeight, m_oAppConfig.ResolutionWidth, ref ImageScalingHeight, ref ImageScalingWidth, ref m_iResHeight, ref m_iResWidth);
                    }
                    renderer.HideDimensions = LIHideDimensions;
                    //*** End primes in image

                    //Render Image
                    if (oLI.SpecialUnitDrawingSet)
                    {
                        try
                        {
                            // Special unit drawings are converted straight to Base64 at the
                            // current resolution, so the renderer configured above is not used on
                            // this path. On failure, the picture is empty.
                            System.Collections.ArrayList primeArray = new DorroTo.RenderControl.Primes.PrimeConverter().ConvertStreamToPrimes(oLI.SpecialUnitDrawing);
                            PictureFile = (new DorroTo.RenderControl.Primes.PrimeConverter().PrimesToBase64(primeArray, m_iResWidth, m_iResHeight));
                        }
                        catch (Exception smallEx)
                        {
                            openFieldStream = new StreamWriter("error.log");
                            ((StreamWriter)openFieldStream).WriteLine(smallEx.Message + smallEx.StackTrace);
                            ((StreamWriter)openFieldStream).Close();
                            PictureFile = "";
                        }
                    }
                    else
                    {
                        try
                        {
                            // The renderer draws into a bitmap of the current resolution. Both the
                            // bitmap and the Graphics are disposed by the using blocks after PNG
                            // encoding.
                            using (Image returnImage = new Bitmap(m_iResWidth, m_iResHeight))
                            {
                                using (Graphics g = Graphics.FromImage(returnImage))
                                {
                                    renderer.DrawOnMe(g, returnImage.Width, returnImage.Height, true, renderer.WireOnly);
                                    PictureFile = ToPngBase64(returnImage);
                                }
                            }
                        }
                        catch (Exception smallEx)
                        {
                            openFieldStream = new StreamWriter("error.log");
                            ((StreamWriter)openFieldStream).WriteLine(smallEx.Message + smallEx.StackTrace);
                            ((StreamWriter)openFieldStream).Close();
                        }
                    }
                }
                finally
                {
                    RegionImage.ImageOverRidePath = imageOverride;
                }
            }
            else if ((oLI.Image != null) && m_oReportOptions.PictureGraphic)
            {
                bSaveImage = true;
            }
            else
            {
                PictureFile = "";
            }

            if (bSaveImage)
            {
                // The stored image is fitted to the current resolution before encoding, so saved
                // and rendered pictures come out at the same size.
                using (var finalSizeBitmap = CommonLibrary.ImageHelpers.CreateFixedSizeImage(oLI.GetImage(), m_iResWidth, m_iResHeight))
                {
                    PictureFile = ToPngBase64(finalSizeBitmap);
                }
            }


            // The primary drawing reuses the line's main primes, and the others use their own. All
            // are sized by AdditionalDrawingWidth/Height. When drawings are absent or disabled,
            // the field becomes an empty array rather than null.
            if (oLI.AdditionalDrawings.Count > 0 && m_oReportOptions.RenderLIAdditionalDrawings)
            {
                var lInvoiceDrawings = new List<InvoiceDrawing>();
                foreach (CommonLibrary.Quotation.LineItemDrawing addDraw in oLI.AdditionalDrawings)
                {
                    lInvoiceDrawings.Add(
                    new InvoiceDrawing(addDraw.Primary ? oLI.SerializedDrawingPrimes : addDraw.SerializedDrawingPrimes,
                    addDraw.Name, addDraw.Windows, LIHideDimensions, LIHideTextPrimes, LIWireOnly, LIBlackOnWhite, AdditionalDrawingWidth, AdditionalDrawingHeight, ref m_oDirect3DCache));
                }

                LIAdditionalDrawings = lInvoiceDrawings.ToArray();
            }
            else
            {
                LIAdditionalDrawings = new InvoiceDrawing[0];
            }

            ConfiguratorType = oLI.ConfiguratorType.ToString();
            LIConfiguratorPKVersion = oLIM.ProductKnowledgeVer.ToString();
            // The text breakdown and calculated list are rebuilt from scratch on each call.
            PriceModParsable = "";
            PriceModsCalc = new List<PriceModCalculated>();

            // With no pricing modifiers, one "None" row carrying the list price in every price
            // column is added. The calculated list therefore has a row even then.
            if (oLI.PricingModifiers.Count <= 0)
            {
                var calcPriceMod = new PriceModCalculated();
                calcPriceMod.Name = "None";
                calcPriceMod.Price = oLI.ListPrice.ToString();
                calcPriceMod.DPrice = oLI.ListPrice.ToString();
                calcPriceMod.CPrice = oLI.ListPrice.ToString();
                calcPriceMod.Override = bool.FalseString;
                calcPriceMod.Custom = bool.FalseString;
                PriceModsCalc.Add(calcPriceMod);
            }

            // Dealer overrides turn grouping off. Otherwise the app config decides, and without a
            // config, grouping is on if any price modifier has a non-empty Grouper.
            bool bUseGrouping = false;
            if (oLI.OverrideDealerPrice || oLI.OverrideDealerDiscount)
            {
                bUseGrouping = false;
            }
            else if (m_oAppConfig != null)
            {
                bUseGrouping = m_oAppConfig.GroupPriceModsDiscounts;
            }
            else
            {
                for (int i = 0; bUseGrouping == false && i < this.PriceMods.Count; i++)
                {
                    CommonLibrary.NameValue.clsNameValueVisible priceMod = (CommonLibrary.NameValue.clsNameValueVisible)this.PriceMods[i];
                    if (priceMod.Grouper != null && priceMod.Grouper.Length > 0)
                    {
                        bUseGrouping = true;
                    }
                }
            }

            Dictionary<String, CommonLibrary.NameValue.ModGroup> dCustomCurvMods = null;

            if (bUseGrouping)
            {
                CommonLibrary.NameValue.clsNameValueVisible namevaluePlaceholder = null;
                // Split returns the modifier groups keyed by grouper name. Dealer prices below are
                // taken from the group matching each modifier, and the out placeholder is not
                // used.
                dCustomCurvMods = CommonLibrary.NameValue.ModGroup.Split(PriceMods, DiscountMods, out namevaluePlaceholder);
            }

            foreach (CommonLibrary.NameValue.clsNameValueVisible nValuePriceMods in PriceMods)
            {
                PriceModCalculated oPMC;
                oPMC = new PriceModCalculated();
                // Each modifier appends these parts to the text: the name padded to 30, then the
                // rounded list, customer and dealer prices separated by tabs and ended by a
                // newline. Next come override and custom on one line, then the padded display
                // name. For example, "Grille" becomes "Grille" plus 24 spaces.
                PriceModParsable += nValuePriceMods.Name.PadRight(30) + "\t";
                oPMC.Name = nValuePriceMods.Name;
                PriceModParsable += System.Math.Round(nValuePriceMods.ValueD, 2).ToString() + "\t";
                oPMC.Price = nValuePriceMods.ValueD.ToString();
                string cPrice = null;
                string dPrice;

                // The customer price comes from the first customer-base modifier with the same
                // SequenceID and a case-insensitively equal name.
                foreach (CommonLibrary.NameValue.clsNameValueVisible nvue in oLI.PricingModifiersCustomerBase)
                {
                    if (nvue.SequenceID == nValuePriceMods.SequenceID && nvue.Name.Equals(nValuePriceMods.Name, StringComparison.OrdinalIgnoreCase))
                    {
                        cPrice = nvue.ValueD.ToString();
                        break;
                    }
                }

                // Without a matching customer-base modifier, the customer price is the list amount
                // scaled by customer over list price. A modifier of 40 with a customer price of
                // 900 and a list price of 1000 gives 36. If the calculation throws, the raw value
                // is used.
                if (cPrice == null)
                {
                    try
                    {
                        cPrice = (nValuePriceMods.ValueD * oLI.CustomerPrice / oLI.ListPrice).ToString();
                    }
                    catch
                    {
                        cPrice = nValuePriceMods.ValueD.ToString();
                    }
                }

                PriceModParsable += System.Math.Round(System.Convert.ToDouble(cPrice), 2) + "\t";
                oPMC.CPrice = cPrice;
                double newPrice = System.Math.Round(nValuePriceMods.ValueD, 2);

                if (bUseGrouping)
                {
                    string grouper = nValuePriceMods.Grouper;
                    if (grouper == null)
                    {
                        grouper = string.Empty;
                    }

                    // A null grouper is looked up under the empty-string key, so ungrouped
                    // modifiers use that group. The key must exist in the Split result.
                    newPrice = dCustomCurvMods[grouper].GetDealerPrice(nValuePriceMods);

                    dPrice = (newPrice).ToString();
                }
                else
                {
                    try
                    {
                        // Without grouping, the dealer price is the list amount scaled by dealer
                        // over list price. 40 × 850 / 1000 gives 34.
                        newPrice = nValuePriceMods.ValueD * oLI.DealerPrice / oLI.ListPrice;
                        dPrice = newPrice.ToString();
                    }
                    catch
                    {
                        dPrice = nValuePriceMods.ValueD.ToString();
                    }
                }

                PriceModParsable += System.Math.Round(System.Convert.ToDouble(dPrice), 2) + "\n";
                oPMC.DPrice = dPrice;
                oPMC.SequenceID = nValuePriceMods.SequenceID;
                oPMC.Override = nValuePriceMods.Override.ToString();
                PriceModParsable += oPMC.Override + "\t";
                oPMC.Custom = nValuePriceMods.Custom.ToString();
                PriceModParsable += oPMC.Custom + "\n";
                oPMC.DisplayName = nValuePriceMods.DisplayName;
                PriceModParsable += nValuePriceMods.DisplayName.PadRight(30) + "\n";

                if (oLI.PricingModifiersCustomer != null)
                {
                    // The customer-side modifier is matched by exact display name, and only the
                    // first match is used. CustomerPrice stays unset when none matches.
                    var customerPricingModifier = oLI.PricingModifiersCustomer.Where(pmc => pmc.DisplayName.Equals(oPMC.DisplayName)).FirstOrDefault();
                    if (customerPricingModifier != null)
                    {
                        oPMC.CustomerPrice = customerPricingModifier.ValueD.ToString();
                    }
                }

                PriceModsCalc.Add(oPMC);
            }

            // Additional charges and install line modifications are loaded from the data layer by
            // LineItemID on each call, replacing the previous line's values.
            m_oLineItemAdditionalCharges = m_oDataAccess.GetLineItemAdditionalChargesByLineItemID(oLI.LineItemID);

            m_oLineItemInstallLineModifications = m_oDataAccess.GetLineItemInstallLineModification(oLI.LineItemID);

            // Empty retentions and held items become null rather than empty collections.
            if (oLI.Retentions.Count > 0)
            {
                LIRetentions = oLI.Retentions;
            }
            else
            {
                LIRetentions = null;
            }

            if (oLI.HeldItems.HasItems())
            {
                LIHeldItems = oLI.HeldItems;
            }
            else
            {
                LIHeldItems = null;
            }

            if (oLI.InstallationCharges != null && oLI.InstallationCharges.HasCharges())
            {
                LIInstallationCharges = oLI.InstallationCharges;

                // A NaN override means no override, and the line's rough opening dimension is used
                // instead.
                if (double.IsNaN(LIInstallationCharges.WidthOverride))
                {
                    InstallationChargeLineItemWidth = oLI.RoughOpeningWidth.ToString();
                }
                else
                {
                    InstallationChargeLineItemWidth = LIInstallationCharges.WidthOverride.ToString();
                }

                if (double.IsNaN(LIInstallationCharges.HeightOverride))
                {
                    InstallationChargeLineItemHeight = oLI.RoughOpeningHeight.ToString();
                }
                else
                {
                    InstallationChargeLineItemHeight = LIInstallationCharges.HeightOverride.ToString();
                }

                InstallChargesLIDealerLaborTotal = LIInstallationCharges.DealerLaborTotal.ToString("c");
                InstallChargesLIDealerMaterialTotal = LIInstallationCharges.DealerMaterialTotal.ToString("c");
                InstallChargesLIDealerLaborTaxTotal = LIInstallationCharges.DealerLaborTaxTotal.ToString("c");
                InstallChargesLIDealerMaterialTaxTotal = LIInstallationCharges.DealerMaterialTaxTotal.ToString("c");
                InstallChargesLIDealerTaxTotal = LIInstallationCharges.DealerTaxTotal.ToString("c");
                InstallChargesLIDealerPreTaxTotal = LIInstallationCharges.DealerPreTaxTotal.ToString("c");
                InstallChargesLIDealerTotal = LIInstallationCharges.DealerTotal.ToString("c");
                InstallChargesLICustomerLaborTotal = LIInstallationCharges.CustomerLaborTotal.ToString("c");
                InstallChargesLICustomerMaterialTotal = LIInstallationCharges.CustomerMaterialTotal.ToString("c");
                InstallChargesLICustomerLaborTaxTotal = LIInstallationCharges.CustomerLaborTaxTotal.ToString("c");
                InstallChargesLICustomerMaterialTaxTotal = LIInstallationCharges.CustomerMaterialTaxTotal.ToString("c");
                InstallChargesLICustomerTaxTotal = LIInstallationCharges.CustomerTaxTotal.ToString("c");
                InstallChargesLICustomerPreTaxTotal = LIInstallationCharges.CustomerPreTaxTotal.ToString("c");
                InstallChargesLICustomerTotal = LIInstallationCharges.CustomerTotal.ToString("c");
                InstallChargesLICustomerQuoteDiscountTotal = LIInstallationCharges.GetCustomerQuoteDiscountTotal().ToString("c");
                InstallChargesLIDealerQuoteDiscountTotal = LIInstallationCharges.GetDealerQuoteDiscountTotal().ToString("c");
            }
            else
            {
                // All of the total fields are reset here, so none keep values from the previous
                // line item.
                LIInstallationCharges = null;
                InstallationChargeLineItemWidth = string.Empty;
                InstallationChargeLineItemHeight = string.Empty;
                InstallChargesLIDealerLaborTotal = string.Empty;
                InstallChargesLIDealerMaterialTotal = string.Empty;
                InstallChargesLIDealerLaborTaxTotal = string.Empty;
                InstallChargesLIDealerMaterialTaxTotal = string.Empty;
                InstallChargesLIDealerTaxTotal = string.Empty;
                InstallChargesLIDealerPreTaxTotal = string.Empty;
                InstallChargesLIDealerTotal = string.Empty;
                InstallChargesLICustomerLaborTotal = string.Empty;
                InstallChargesLICustomerMaterialTotal = string.Empty;
                InstallChargesLICustomerLaborTaxTotal = string.Empty;
                InstallChargesLICustomerMaterialTaxTotal = string.Empty;
                InstallChargesLICustomerTaxTotal = string.Empty;
                InstallChargesLICustomerPreTaxTotal = string.Empty;
                InstallChargesLICustomerTotal = string.Empty;
                InstallChargesLICustomerQuoteDiscountTotal = string.Empty;
                InstallChargesLIDealerQuoteDiscountTotal = string.Empty;
            }

            LineItemCancelled = oLI.Canceled;
            LIEligibleForExtendedWarranty = oLI.ExtendedInstallWarranty.ToString();
            LISpecialOrderCustomField1 = string.IsNullOrEmpty(oLI.SpecialOrderCustomField1) ? string.Empty : oLI.SpecialOrderCustomField1;
            LISpecialOrderCustomField2 = string.IsNullOrEmpty(oLI.SpecialOrderCustomField2) ? bool.FalseString : oLI.SpecialOrderCustomField2;

            // Touch times are filled only when the touch time configuration exists, is enabled and
            // is not excluded from printed reports. Otherwise the arrays keep whatever they held
            // before.
            if (m_oAppConfig.TouchTimeConfiguration != null && m_oAppConfig.TouchTimeConfiguration.Enabled && !m_oAppConfig.ExcludeTouchTimesInPrintedReports)
            {
                int i = 0;
                int iLineItemTouchTimeCount = oLI.TouchTimes.Count;
                // All fifteen arrays are sized to the line's touch time count. The loop below
                // writes Type through Complete by position. Service, Component, Problem,
                // ReasonCode and the TouchTime_ arrays are not written by this loop.
                Service = new string[iLineItemTouchTimeCount];
                Component = new string[iLineItemTouchTimeCount];
                Problem = new string[iLineItemTouchTimeCount];
                ReasonCode = new string[iLineItemTouchTimeCount];
                Type = new string[iLineItemTouchTimeCount];
                NoCharge = new string[iLineItemTouchTimeCount];
                CrewSize = new string[iLineItemTouchTimeCount];
                SkillLevel = new string[iLineItemTouchTimeCount];
                Qty = new string[iLineItemTouchTimeCount];
                MultiplybyLineQty = new string[iLineItemTouchTimeCount];
                EstimatedTime = new string[iLineItemTouchTimeCount];
                Complete = new string[iLineItemTouchTimeCount];
                TouchTime_Cost = new string[iLineItemTouchTimeCount];
                TouchTime_TotalTime = new string[iLineItemTouchTimeCount];
                TouchTime_TotalCost = new string[iLineItemTouchTimeCount];
                CalculateTouchTimesValues(QuoteData, oLI);

                foreach (CommonLibrary.LineItemTouchTime oLineItemTouchTime in oLI.TouchTimes)
                {
                    int iTime = 0;
                    CommonLibrary.TouchTimeRelationshipList oTouchTimeRelationship = new CommonLibrary.TouchTimeRelationshipList();
                    if (m_oDataAccess != null)
                    {
                        // Takes the time of the first matching relationship. With no data access
                        // or no match, iTime stays 0 and the estimate is "0". A time of 15 with
                        // quantity 3 gives an estimate of "45".
                        oTouchTimeRelationship = m_oDataAccess.GetTouchTimeRelationships(oLineItemTouchTime.ComponentID, oLineItemTouchTime.ServiceID, oLineItemTouchTime.ProblemID, 0);
                        if (oTouchTimeRelationship.Count > 0)
                        {
                            iTime = m_oDataAccess.GetTouchTime(oTouchTimeRelationship[0].TouchTimeID).Time;
                        }
                    }


                    Type[i] = oLineItemTouchTime.RateType.ToString();
                    NoCharge[i] = oLineItemTouchTime.NoCharge.ToString();
                    CrewSize[i] = oLineItemTouchTime.CrewSize.ToString();
                    SkillLevel[i] = oLineItemTouchTime.SkillLevel.ToString();
                    Qty[i] = oLineItemTouchTime.Quantity.ToString();
                    MultiplybyLineQty[i] = oLineItemTouchTime.MultiplyByLineQty.ToString();
                    EstimatedTime[i] = (iTime * oLineItemTouchTime.Quantity).ToString();
                    Complete[i] = oLineItemTouchTime.Complete.ToString();
                    i += 1;
                }
            }

        }


    }


}
