/*
 * Holds the charges attached to a quote line item and prices them. ComputePricing walks every
 * non-deleted charge and resolves its material and labor amounts from fixed prices, from
 * percentages of the line's extended price, or from the frame's perimeter or area. It then applies
 * markups, quantity and taxes, writes the results back onto each charge, and builds up customer
 * and dealer totals on the list. The perimeter and area come from CalculateWGPerimeter and
 * CalculateWGArea, which honour the height and width overrides. The summing methods, such as
 * CustomerExtendedPrice and the sales-tax totals, read the per-charge prices that ComputePricing
 * stored, so they reflect the last pricing run. MergeLists and the removal and flag methods edit
 * charges in place, and the XML and binary methods persist the overrides together with the
 * charges.
 */
using System;
using System.Text;
using System.Xml;
using System.Globalization;
using System.IO;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// A list of Charge objects that also carries pricing totals and two dimension overrides. The
    /// totals have private setters and change only through ComputePricing and Clone. The overrides
    /// are public and feed the perimeter and area calculations.
    /// </summary>
    [Serializable]
    public class ChargeList : WELLERIABinarySerializationList<Charge>
    {


        /// <summary>
        /// Returned through BinarySerializeVersion to the base binary serialization, alongside the
        /// layout written by GetBinarySerialization.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// NaN marks an override as unset. CalculateWGPerimeter and CalculateWGArea test each one
        /// with Double.IsNaN and fall back to the line item's FrameHeight or FrameWidth. A real
        /// value of 0 is therefore a genuine override, not "no override".
        /// </summary>
        public ChargeList()
        {
            HeightOverride = Double.NaN;
            WidthOverride = Double.NaN;
        }
        /// <summary>
        /// When not NaN, this height is used in place of the line item's FrameHeight for perimeter
        /// and area charges. It must be in the same units as FrameHeight, because the calculations
        /// divide both by 12 or 100 alike.
        /// </summary>
        public double HeightOverride { get; set; }
        /// <summary>
        /// The width counterpart of HeightOverride, replacing FrameWidth when it is not NaN; it is
        /// checked independently of the height.
        /// </summary>
        public double WidthOverride { get; set; }

        /// <summary>
        /// Gets the dealer labor total
        /// </summary>
        /// <value></value>
        public decimal DealerLaborTotal { get; private set; }

        /// <summary>
        /// Gets the dealer material total
        /// </summary>
        /// <value></value>
        public decimal DealerMaterialTotal { get; private set; }

        /// <summary>
        /// Gets the dealer labor tax total
        /// </summary>
        /// <value></value>
        public decimal DealerLaborTaxTotal { get; private set; }

        /// <summary>
        /// Gets the dealer material tax total
        /// </summary>
        /// <value></value>
        public decimal DealerMaterialTaxTotal { get; private set; }

        /// <summary>
        /// Gets the dealer tax total
        /// </summary>
        /// <value></value>
        public decimal DealerTaxTotal { get; private set; }

        /// <summary>
        /// Gets the dealer labor and material pre tax total
        /// </summary>
        /// <value></value>
        public decimal DealerPreTaxTotal { get; private set; }

        /// <summary>
        /// Gets the dealer total
        /// </summary>
        /// <value></value>
        public decimal DealerTotal { get; private set; }

        /// <summary>
        /// Gets the dealer other context total
        /// </summary>
        /// <value></value>
        public decimal DealerOtherContextTotal { get; private set; }


        /// <summary>
        /// Gets the customer labor total
        /// </summary>
        /// <value></value>
        public decimal CustomerLaborTotal { get; private set; }

        /// <summary>
        /// Gets the customer material total
        /// </summary>
        /// <value></value>
        public decimal CustomerMaterialTotal { get; private set; }

        /// <summary>
        /// Gets the customer labor tax total
        /// </summary>
        /// <value></value>
        public decimal CustomerLaborTaxTotal { get; private set; }

        /// <summary>
        /// Gets the customer material tax total
        /// </summary>
        /// <value></value>
        public decimal CustomerMaterialTaxTotal { get; private set; }

        /// <summary>
        /// Gets the customer tax total
        /// </summary>
        /// <value></value>
        public decimal CustomerTaxTotal { get; private set; }

        /// <summary>
        /// Gets the customer labor and material pre tax total
        /// </summary>
        /// <value></value>
        public decimal CustomerPreTaxTotal { get; private set; }

        /// <summary>
        /// Gets the customer total
        /// </summary>
        /// <value></value>
        public decimal CustomerTotal { get; private set; }

        /// <summary>
        /// Gets the customer other context total
        /// </summary>
        /// <value></value>
        public decimal CustomerOtherContextTotal { get; private set; }

        /// <summary>
        /// Creates a clone of a specified charge list
        /// </summary>
        /// <returns>The cloned charge list</returns>
        /// <remarks>Only the Object properties and not the Item properties will be copied.</remarks>
        public ChargeList Clone()
        {
            // The overrides and all sixteen totals are copied directly rather than recomputed, so
            // the clone reports the same totals even before ComputePricing runs on it.
            ChargeList returnList = new ChargeList();
            returnList.HeightOverride = HeightOverride;
            returnList.WidthOverride = WidthOverride;
            returnList.DealerMaterialTotal = DealerMaterialTotal;
            returnList.DealerLaborTotal = DealerLaborTotal;
            returnList.DealerMaterialTaxTotal = DealerMaterialTaxTotal;
            returnList.DealerLaborTaxTotal = DealerLaborTaxTotal;
            returnList.DealerTaxTotal = DealerTaxTotal;
            returnList.DealerPreTaxTotal = DealerPreTaxTotal;
            returnList.DealerTotal = DealerTotal;
            returnList.DealerOtherContextTotal = DealerOtherContextTotal;
            returnList.CustomerMaterialTotal = CustomerMaterialTotal;
            returnList.CustomerLaborTotal = CustomerLaborTotal;
            returnList.CustomerMaterialTaxTotal = CustomerMaterialTaxTotal;
            returnList.CustomerLaborTaxTotal = CustomerLaborTaxTotal;
            returnList.CustomerTaxTotal = CustomerTaxTotal;
            returnList.CustomerPreTaxTotal = CustomerPreTaxTotal;
            returnList.CustomerTotal = CustomerTotal;
            returnList.CustomerOtherContextTotal = CustomerOtherContextTotal;
            // Every charge, deleted ones included, is added as the result of its own Clone call.
            // The new list therefore holds what Charge.Clone returns rather than the same
            // references as this list.
            foreach (Charge oCharge in this)
            {
                returnList.Add(oCharge.Clone());
            }
            return returnList;
        }

        /// <summary>
        /// Returns true if there is at least one Deleted=false charge in the list
        /// </summary>
        /// <returns></returns>
        public bool HasCharges()
        {
            // Deleted charges stay in the list as soft deletes, so only the Deleted flag decides
            // the answer. An empty list, or one holding only deleted charges, returns false.
            foreach (Charge oCharge in this)
            {
                if (!oCharge.Deleted) { return true; }
            }
            return false;
        }

        /// <summary>
        /// Compute prices for all charges in the list
        /// </summary>
        /// <param name="oLI">The quote line item on which the charges are based</param>
        /// <param name="UseLIMarkupsAndTaxes">Indicates whether or not this list should use Markups and Taxes defined on the LI or by()
        /// the charge object itself.  We either use these or we'd use the LI's</param>
        /// <param name="MarkupType">The markup type of the line item (makrup or decrease), which would determine the +/- 
        /// of the markups applied to cost.  Since Attributes and Charges have the same named parameters applied here, markups
        /// for these make sense to be applied this way</param>
        /// <param name="calcOtherPrices"></param>
        /// <param name="userContext"></param>
        public void ComputePricing(clsLineItem oLI, bool UseLIMarkupsAndTaxes, MarkupTypes MarkupType, bool calcOtherPrices, UserContexts userContext)
        {
            //We want to return 0 totals when we're using data from another context
            this.DealerMaterialTotal = 0;
            // All sixteen totals are built up with += inside the loop below, so they must be
            // zeroed first; otherwise a second call would add onto the previous run's figures. An
            // empty list, or one where every charge is deleted, leaves them all at zero.
            this.DealerLaborTotal = 0;
            this.DealerMaterialTaxTotal = 0;
            this.DealerLaborTaxTotal = 0;
            this.DealerTaxTotal = 0;
            this.DealerPreTaxTotal = 0;
            this.DealerTotal = 0;
            this.DealerOtherContextTotal = 0;

            this.CustomerMaterialTotal = 0;
            this.CustomerLaborTotal = 0;
            this.CustomerMaterialTaxTotal = 0;
            this.CustomerLaborTaxTotal = 0;
            this.CustomerTaxTotal = 0;
            this.CustomerPreTaxTotal = 0;
            this.CustomerTotal = 0;
            this.CustomerOtherContextTotal = 0;

            // Each non-deleted charge is priced twice, first for the customer side and then for
            // the dealer side, with the same steps: base material and labor, markups, quantity,
            // subtotal, then tax. Deleted charges are skipped entirely, so their stored prices
            // keep whatever they held before.
            foreach (Charge oCharge in this)
            {
                if (!oCharge.Deleted)
                {
                    // The previous extended prices are kept so that the charge is marked Dirty
                    // below only when the recomputed pre-tax price differs. A change that affects
                    // only tax does not by itself set Dirty.
                    double oldDealerPrice = oCharge.DealerExtendedPrice;
                    double oldCustomerPrice = oCharge.CustomerExtendedPrice;

                    // These working values are declared inside the loop, so each charge starts
                    // from zero. A charge type that leaves out material or labor contributes 0 for
                    // that part.
                    decimal dMaterialCustomer = decimal.Zero;
                    decimal dLaborCustomer = decimal.Zero;
                    decimal dCustomerTax = decimal.Zero;
                    decimal dCustomerLaborTax = decimal.Zero;
                    decimal dSubtotalCustomer = decimal.Zero;
                    decimal dMaterialDealer = decimal.Zero;
                    decimal dLaborDealer = decimal.Zero;
                    decimal dDealerTax = decimal.Zero;
                    decimal dDealerLaborTax = decimal.Zero;
                    decimal dSubtotalDealer = decimal.Zero;

                    //Initialize the prices
                    oCharge.DealerExtendedPrice = 0;
                    oCharge.TotalDealerPrice = 0;
                    oCharge.CustomerExtendedPrice = 0;
                    oCharge.TotalCustomerPrice = 0;

                    //Set the taxes and markups to use on this charge
                    if (UseLIMarkupsAndTaxes)
                    {
                        // When the line's settings are used, they overwrite the charge's own taxes
                        // and markups, so the charge keeps these values after the call. Tax1 and
                        // Tax2 are copied as they are and later used directly as multipliers. Tax3
                        // and Tax4, the dealer rates used below, are divided by 100: a line Tax3
                        // of 6 becomes 0.06.
                        oCharge.Tax1 = oLI.Tax1;
                        oCharge.Tax2 = oLI.Tax2;
                        oCharge.Tax3 = oLI.Tax3 / 100.0;  //These 2 taxes are ready for saving
                        oCharge.Tax4 = oLI.Tax4 / 100.0;
                        oCharge.CustomerIsTaxable = oLI.CustomerIsTaxable;
                        oCharge.DealerIsTaxable = oLI.DealerIsTaxable;
                        // A Discount markup type flips the sign of all four markup values. A line
                        // MarkupPct of 0.1 becomes -0.1, so a base amount of 50 becomes 45 instead
                        // of 55 in the markup step below.
                        int MarkupSign = (MarkupType == MarkupTypes.Discount) ? -1 : 1;
                        oCharge.MarkupAmt = oLI.MarkupAmt * MarkupSign;
                        oCharge.MarkupPct = oLI.MarkupPct * MarkupSign;
                        oCharge.DealerMarkupAmt = oLI.DealerMarkupAmt * MarkupSign;
                        oCharge.DealerMarkupPct = oLI.DealerMarkupPct * MarkupSign;
                    }

                    //Calculate the customer charges
                    if (oCharge.CustomerChargeType == InstallationChargeTypes.Material || oCharge.CustomerChargeType == InstallationChargeTypes.MaterialAndLabor)
                    {
                        // Customer material is computed only for Material or MaterialAndLabor
                        // charge types; otherwise dMaterialCustomer stays 0. The UOM cases measure
                        // the frame, perimeter in feet or metres and area in square feet or square
                        // metres, then either multiply by a unit price or look up a range. A
                        // material type not listed here leaves the amount at 0.
                        InstallationMaterialTypes iMatType = oCharge.CustomerMaterialType;
                        switch (iMatType)
                        {
                            case InstallationMaterialTypes.FixedPrice:
                                //Material is set, so just use that value
                                dMaterialCustomer = oCharge.CustomerMaterialPrice;
                                break;

                            case InstallationMaterialTypes.PercentOfLinePrice:
                                // CustomerMaterialPercent is a whole percentage held as a decimal,
                                // while the line's double CustomerExtendedPrice is converted
                                // first. A percent of 12.5 on a line of 800 gives 100.
                                dMaterialCustomer = Convert.ToDecimal(oLI.CustomerExtendedPrice) * (oCharge.CustomerMaterialPercent / 100);
                                break;

                            case InstallationMaterialTypes.UOMLengthPrice:
                                // Example: a 36 by 48 inch frame with imperial units gives a
                                // perimeter of 14 feet, so a CustomerMaterialPrice of 5 yields 70.
                                decimal dPerimeter = CalculateWGPerimeter(oLI, oCharge.ChargeUsesImperialUnits);
                                dMaterialCustomer = oCharge.CustomerMaterialPrice * dPerimeter;
                                break;

                            case InstallationMaterialTypes.UOMSquarePrice:
                                decimal dArea = CalculateWGArea(oLI, oCharge.ChargeUsesImperialUnits);
                                dMaterialCustomer = oCharge.CustomerMaterialPrice * dArea;
                                break;

                            case InstallationMaterialTypes.UOMLengthPriceRange:
                                decimal dPerimeterRange = CalculateWGPerimeter(oLI, oCharge.ChargeUsesImperialUnits);
                                // For the price-range cases the lookup result is used directly as
                                // the amount. The true argument is passed on every customer-side
                                // lookup, and false on every dealer-side one.
                                dMaterialCustomer = oCharge.MaterialRanges.GetPriceOrPercentForRangeValue(dPerimeterRange, true);
                                break;

                            case InstallationMaterialTypes.UOMSquarePriceRange:
                                decimal dAreaRange = CalculateWGArea(oLI, oCharge.ChargeUsesImperialUnits);
                                dMaterialCustomer = oCharge.MaterialRanges.GetPriceOrPercentForRangeValue(dAreaRange, true);
                                break;

                            case InstallationMaterialTypes.UOMLengthPercentRange:
                                decimal dPerimeterRangePercent = CalculateWGPerimeter(oLI, oCharge.ChargeUsesImperialUnits);
                                // Here the range lookup yields a percentage, which is divided by
                                // 100 and applied to the line's customer extended price. A lookup
                                // of 10 on a line of 1000 gives 100.
                                decimal dPriceOrPercentageLengthRangePercent = oCharge.MaterialRanges.GetPriceOrPercentForRangeValue(dPerimeterRangePercent, true);
                                dPriceOrPercentageLengthRangePercent /= 100;
                                dMaterialCustomer = Convert.ToDecimal(oLI.CustomerExtendedPrice) * dPriceOrPercentageLengthRangePercent;
                                break;

                            case InstallationMaterialTypes.UOMSquarePercentRange:
                                decimal dAreaRangePercent = CalculateWGArea(oLI, oCharge.ChargeUsesImperialUnits);
                                decimal dPriceOrPercentageAreaRangePercent = oCharge.MaterialRanges.GetPriceOrPercentForRangeValue(dAreaRangePercent, true);
                                dPriceOrPercentageAreaRangePercent /= 100;
                                dMaterialCustomer = Convert.ToDecimal(oLI.CustomerExtendedPrice) * dPriceOrPercentageAreaRangePercent;
                                break;
                        }
                    }

                    //Calculate Customer Labor 
                    if (oCharge.CustomerChargeType == InstallationChargeTypes.Labor || oCharge.CustomerChargeType == InstallationChargeTypes.MaterialAndLabor)
                    {
                        // Customer labor mirrors the material switch above, using the labor price,
                        // labor percent and LaborRanges instead. A labor type not listed leaves
                        // dLaborCustomer at 0.
                        InstallationLaborTypes iLabType = oCharge.CustomerLaborType;
                        switch (iLabType)
                        {
                            case InstallationLaborTypes.FixedPrice:
                                //Labor is set, so just use this value
                                dLaborCustomer = oCharge.CustomerLaborPrice;
                                break;

                            case InstallationLaborTypes.PercentOfLinePrice:
                                dLaborCustomer = Convert.ToDecimal(oLI.CustomerExtendedPrice) * (oCharge.CustomerLaborPercent / 100);
                                break;
                            case InstallationLaborTypes.UOMLengthPrice:
                                decimal dPerimeter = CalculateWGPerimeter(oLI, oCharge.ChargeUsesImperialUnits);
                                dLaborCustomer = oCharge.CustomerLaborPrice * dPerimeter;
                                break;
                            case InstallationLaborTypes.UOMSquarePrice:
                                decimal dArea = CalculateWGArea(oLI, oCharge.ChargeUsesImperialUnits);
                                dLaborCustomer = oCharge.CustomerLaborPrice * dArea;
                                break;

                            case InstallationLaborTypes.UOMLengthPriceRange:
                                decimal dPerimeterRange = CalculateWGPerimeter(oLI, oCharge.ChargeUsesImperialUnits);
                                dLaborCustomer = oCharge.LaborRanges.GetPriceOrPercentForRangeValue(dPerimeterRange, true);
                                break;

                            case InstallationLaborTypes.UOMSquarePriceRange:
                                decimal dAreaRange = CalculateWGArea(oLI, oCharge.ChargeUsesImperialUnits);
                                dLaborCustomer = oCharge.LaborRanges.GetPriceOrPercentForRangeValue(dAreaRange, true);
                                break;

                            case InstallationLaborTypes.UOMLengthPercentRange:
                                decimal dPerimeterRangePercent = CalculateWGPerimeter(oLI, oCharge.ChargeUsesImperialUnits);
                                decimal dPriceOrPercentageLengthRangePercent = oCharge.LaborRanges.GetPriceOrPercentForRangeValue(dPerimeterRangePercent, true);
                                dPriceOrPercentageLengthRangePercent /= 100;
                                dLaborCustomer = Convert.ToDecimal(oLI.CustomerExtendedPrice) * dPriceOrPercentageLengthRangePercent;
                                break;

                            case InstallationLaborTypes.UOMSquarePercentRange:
                                decimal dAreaRangePercent = CalculateWGArea(oLI, oCharge.ChargeUsesImperialUnits);
                                decimal dPriceOrPercentageAreaRangePercent = oCharge.LaborRanges.GetPriceOrPercentForRangeValue(dAreaRangePercent, true);
                                dPriceOrPercentageAreaRangePercent /= 100;
                                dLaborCustomer = Convert.ToDecimal(oLI.CustomerExtendedPrice) * dPriceOrPercentageAreaRangePercent;
                                break;
                        }
                    }

                    //Use Charge Markups.  If multiple markups are selected they are added together.
                    //Markups do not apply overrides since the line item is not overriden.
                    if (oCharge.ApplyMarkups && oCharge.MarkupPct != 0 && !double.IsNaN(oCharge.MarkupPct))
                    {
                        // MarkupPct is applied as a fraction, not a whole percentage: 0.2 on a
                        // material amount of 50 adds 10. Material and labor get the same
                        // percentage, each only when the charge type includes that part. The NaN
                        // check keeps Convert.ToDecimal from throwing on an unset markup.
                        if (oCharge.CustomerChargeType == InstallationChargeTypes.Material || oCharge.CustomerChargeType == InstallationChargeTypes.MaterialAndLabor)
                        {
                            dMaterialCustomer += dMaterialCustomer * Convert.ToDecimal(oCharge.MarkupPct);
                        }

                        if (oCharge.CustomerChargeType == InstallationChargeTypes.Labor || oCharge.CustomerChargeType == InstallationChargeTypes.MaterialAndLabor)
                        {
                            dLaborCustomer += dLaborCustomer * Convert.ToDecimal(oCharge.MarkupPct);
                        }
                    }//Customer Markups

                    // The fixed markup amount is added after the percentage, so it is not itself
                    // scaled by MarkupPct. It is multiplied by CustomerChargeQuantity first: a
                    // MarkupAmt of 2 with a charge quantity of 3 adds 6 to each included part.
                    if (oCharge.ApplyMarkups && oCharge.MarkupAmt != 0 && !double.IsNaN(oCharge.MarkupAmt))
                    {
                        //for equalities the cost factors are 1 so there's no need to adjust the markup amount by cost factor
                        if (oCharge.CustomerChargeType == InstallationChargeTypes.Material || oCharge.CustomerChargeType == InstallationChargeTypes.MaterialAndLabor)
                        {
                            dMaterialCustomer += Convert.ToDecimal(oCharge.MarkupAmt) * oCharge.CustomerChargeQuantity;
                        }
                        if (oCharge.CustomerChargeType == InstallationChargeTypes.Labor || oCharge.CustomerChargeType == InstallationChargeTypes.MaterialAndLabor)
                        {
                            dLaborCustomer += Convert.ToDecimal(oCharge.MarkupAmt) * oCharge.CustomerChargeQuantity;
                        }
                    }//Customer Markup Amount

                    // This picks the multiplier used below: the charge's own quantity, the line
                    // quantity, or their sum (a line quantity of 4 plus a charge quantity of 1
                    // gives 5). Any other quantity type leaves it at 0, which zeroes every part
                    // that does not use the charge quantity.
                    decimal dLineCalcQty = 0;
                    switch (oCharge.CustomerQuantityType)
                    {
                        case InstallationQuantityTypes.Static:
                            dLineCalcQty = oCharge.CustomerChargeQuantity;
                            break;
                        case InstallationQuantityTypes.MatchLineQty:
                            dLineCalcQty = Convert.ToDecimal(oLI.Quantity);
                            break;
                        case InstallationQuantityTypes.AddToLineQty:
                            dLineCalcQty = (Convert.ToDecimal(oLI.Quantity) + oCharge.CustomerChargeQuantity);
                            break;
                        default:
                            break;
                    }

                    // Each part is multiplied either by the charge quantity or by the quantity
                    // chosen above, decided separately for material and labor. Worked through:
                    // fixed material of 50 with a MarkupPct of 0.1 gives 55, and MatchLineQty on a
                    // line quantity of 4 then gives 220.
                    dMaterialCustomer *= oCharge.CustomerMaterialUsesChargeQty ? oCharge.CustomerChargeQuantity : dLineCalcQty;
                    dLaborCustomer *= oCharge.CustomerLaborUsesChargeQty ? oCharge.CustomerChargeQuantity : dLineCalcQty;

                    dSubtotalCustomer = dMaterialCustomer + dLaborCustomer;
                    // With calcOtherPrices off, every charge counts as this context whatever its
                    // UserContext. With it on, only charges whose UserContext equals userContext
                    // feed the material, labor and pre-tax totals; the others are routed to
                    // CustomerOtherContextTotal further down.
                    if (!calcOtherPrices || userContext == oCharge.UserContext) //In this context
                    {
                        this.CustomerMaterialTotal += dMaterialCustomer;
                        this.CustomerLaborTotal += dLaborCustomer;
                        this.CustomerPreTaxTotal += dMaterialCustomer + dLaborCustomer;
                    }

                    // The extended price stored on the charge is the pre-tax subtotal, converted
                    // to double. CustomerExtendedPrice and the customer sales-tax methods below
                    // read this value back.
                    oCharge.CustomerExtendedPrice = Convert.ToDouble(dSubtotalCustomer);
                    if (oldCustomerPrice != oCharge.CustomerExtendedPrice)
                    { oCharge.Dirty = true; }

                    // Taxes are computed separately on material and labor so that the list can
                    // report both tax totals. Continuing the example, a Tax1 of 0.08 on 220 of
                    // material gives 17.6, and with Tax1AndTax2 both rates are added. The -1 check
                    // is applied to each rate on its own.
                    if (oCharge.CustomerTaxSelection == InstallationTaxSelections.Tax1 || oCharge.CustomerTaxSelection == InstallationTaxSelections.Tax1AndTax2)
                    {
                        if (oCharge.Tax1 != -1.0)  //-1 is the No Tax value
                        {
                            dCustomerTax += dMaterialCustomer * Convert.ToDecimal(oCharge.Tax1);
                            dCustomerLaborTax += dLaborCustomer * Convert.ToDecimal(oCharge.Tax1);
                        }
                    }
                    if (oCharge.CustomerTaxSelection == InstallationTaxSelections.Tax2 || oCharge.CustomerTaxSelection == InstallationTaxSelections.Tax1AndTax2)
                    {
                        if (oCharge.Tax2 != -1.0)  //-1 is the No Tax value
                        {
                            dCustomerTax += dMaterialCustomer * Convert.ToDecimal(oCharge.Tax2);
                            dCustomerLaborTax += dLaborCustomer * Convert.ToDecimal(oCharge.Tax2);
                        }
                    }

                    //Update the customer charge totals
                    dSubtotalCustomer += dCustomerTax + dCustomerLaborTax;
                    // A charge from another context adds its whole taxed subtotal to
                    // CustomerOtherContextTotal and nothing to the tax totals, while an in-context
                    // charge adds to the tax totals. Either way CustomerTotal receives the
                    // subtotal, so it includes other-context charges too. In the example
                    // CustomerTotal grows by 237.6, and TotalCustomerPrice becomes 237.6.
                    if (calcOtherPrices && userContext != oCharge.UserContext) //Not In this context
                    {
                        this.CustomerOtherContextTotal += dSubtotalCustomer;
                    }
                    else
                    {
                        this.CustomerMaterialTaxTotal += dCustomerTax;
                        this.CustomerLaborTaxTotal += dCustomerLaborTax;
                        this.CustomerTaxTotal += dCustomerTax + dCustomerLaborTax;
                    }
                    this.CustomerTotal += dSubtotalCustomer;
                    oCharge.TotalCustomerPrice = Convert.ToDouble(dSubtotalCustomer);

                    //CALCULATE Dealer CHARGES
                    if (oCharge.DealerChargeType == InstallationChargeTypes.Material || oCharge.DealerChargeType == InstallationChargeTypes.MaterialAndLabor)
                    {
                        // The dealer side repeats the customer steps, using the Dealer fields and
                        // the line's DealerExtendedPrice for the percentage cases. It reuses the
                        // same MaterialRanges and LaborRanges, passing false to the lookups, and
                        // the same ChargeUsesImperialUnits for measuring.
                        InstallationMaterialTypes iMatType = oCharge.DealerMaterialType;
                        switch (iMatType)
                        {
                            case InstallationMaterialTypes.FixedPrice:
                                //Material is set, so just use that value
                                dMaterialDealer = oCharge.DealerMaterialPrice;
                                break;
                            case InstallationMaterialTypes.PercentOfLinePrice:
                                // A DealerMaterialPercent of 10 on a line DealerExtendedPrice of
                                // 500 gives 50.
                                dMaterialDealer = Convert.ToDecimal(oLI.DealerExtendedPrice) * (oCharge.DealerMaterialPercent / 100);
                                break;

                            case InstallationMaterialTypes.UOMLengthPrice:
                                decimal dDealerPerimeter = CalculateWGPerimeter(oLI, oCharge.ChargeUsesImperialUnits);
                                dMaterialDealer = oCharge.DealerMaterialPrice * dDealerPerimeter;
                                break;

                            case InstallationMaterialTypes.UOMSquarePrice:
                                decimal dDealerArea = CalculateWGArea(oLI, oCharge.ChargeUsesImperialUnits);
                                dMaterialDealer = oCharge.DealerMaterialPrice * dDealerArea;
                                break;

                            case InstallationMaterialTypes.UOMLengthPriceRange:
                                decimal dPerimeterRange = CalculateWGPerimeter(oLI, oCharge.ChargeUsesImperialUnits);
                                dMaterialDealer = oCharge.MaterialRanges.GetPriceOrPercentForRangeValue(dPerimeterRange, false);
                                break;

                            case InstallationMaterialTypes.UOMSquarePriceRange:
                                decimal dAreaRange = CalculateWGArea(oLI, oCharge.ChargeUsesImperialUnits);
                                dMaterialDealer = oCharge.MaterialRanges.GetPriceOrPercentForRangeValue(dAreaRange, false);
                                break;

                            case InstallationMaterialTypes.UOMLengthPercentRange:
                                decimal dPerimeterRangePercent = CalculateWGPerimeter(oLI, oCharge.ChargeUsesImperialUnits);
                                decimal dPriceOrPercentageLengthRangePercent = oCharge.MaterialRanges.GetPriceOrPercentForRangeValue(dPerimeterRangePercent, false);
                                dPriceOrPercentageLengthRangePercent /= 100;
                                dMaterialDealer = Convert.ToDecimal(oLI.DealerExtendedPrice) * dPriceOrPercentageLengthRangePercent;
                                break;

                            case InstallationMaterialTypes.UOMSquarePercentRange:
                                decimal dAreaRangePercent = CalculateWGArea(oLI, oCharge.ChargeUsesImperialUnits);
                                decimal dPriceOrPercentageAreaRangePercent = oCharge.MaterialRanges.GetPriceOrPercentForRangeValue(dAreaRangePercent, false);
                                dPriceOrPercentageAreaRangePercent /= 100;
                                dMaterialDealer = Convert.ToDecimal(oLI.DealerExtendedPrice) * dPriceOrPercentageAreaRangePercent;
                                break;
                        }
                    }

                    // Dealer labor follows the same case list as customer labor. Unlisted labor
                    // types, or charge types without labor, leave dLaborDealer at 0.
                    if (oCharge.DealerChargeType == InstallationChargeTypes.Labor || oCharge.DealerChargeType == InstallationChargeTypes.MaterialAndLabor)
                    {
                        InstallationLaborTypes iLabType = oCharge.DealerLaborType;
                        switch (iLabType)
                        {
                            case InstallationLaborTypes.FixedPrice:
                                //Labor is set so just use that value
                                dLaborDealer = oCharge.DealerLaborPrice;
                                break;
                            case InstallationLaborTypes.PercentOfLinePrice:
                                dLaborDealer = Convert.ToDecimal(oLI.DealerExtendedPrice) * (oCharge.DealerLaborPercent / 100);
                                break;

                            case InstallationLaborTypes.UOMLengthPrice:
                                decimal dDealerPerimeter = CalculateWGPerimeter(oLI, oCharge.ChargeUsesImperialUnits);
                                dLaborDealer = oCharge.DealerLaborPrice * dDealerPerimeter;
                                break;

                            case InstallationLaborTypes.UOMSquarePrice:
                                decimal dDealerArea = CalculateWGArea(oLI, oCharge.ChargeUsesImperialUnits);
                                dLaborDealer = oCharge.DealerLaborPrice * dDealerArea;
                                break;

                            case InstallationLaborTypes.UOMLengthPriceRange:
                                decimal dPerimeterRange = CalculateWGPerimeter(oLI, oCharge.ChargeUsesImperialUnits);
                                dLaborDealer = oCharge.LaborRanges.GetPriceOrPercentForRangeValue(dPerimeterRange, false);
                                break;

                            case InstallationLaborTypes.UOMSquarePriceRange:
                                decimal dAreaRange = CalculateWGArea(oLI, oCharge.ChargeUsesImperialUnits);
                                dLaborDealer = oCharge.LaborRanges.GetPriceOrPercentForRangeValue(dAreaRange, false);
                                break;

                            case InstallationLaborTypes.UOMLengthPercentRange:
                                decimal dPerimeterRangePercent = CalculateWGPerimeter(oLI, oCharge.ChargeUsesImperialUnits);
                                decimal dPriceOrPercentageLengthRangePercent = oCharge.LaborRanges.GetPriceOrPercentForRangeValue(dPerimeterRangePercent, false);
                                dPriceOrPercentageLengthRangePercent /= 100;
                                dLaborDealer = Convert.ToDecimal(oLI.DealerExtendedPrice) * dPriceOrPercentageLengthRangePercent;
                                break;

                            case InstallationLaborTypes.UOMSquarePercentRange:
                                decimal dAreaRangePercent = CalculateWGArea(oLI, oCharge.ChargeUsesImperialUnits);
                                decimal dPriceOrPercentageAreaRangePercent = oCharge.LaborRanges.GetPriceOrPercentForRangeValue(dAreaRangePercent, false);
                                dPriceOrPercentageAreaRangePercent /= 100;
                                dLaborDealer = Convert.ToDecimal(oLI.DealerExtendedPrice) * dPriceOrPercentageAreaRangePercent;
                                break;

                        }
                    }

                    //Use Charge Markups.  If multiple markups are selected they are added together.
                    //Markups do not apply overrides since the line item is not overriden.
                    if (oCharge.ApplyDealerMarkups && oCharge.DealerMarkupPct != 0)
                    {
                        // DealerMarkupPct, like MarkupPct, is a fraction: 0.25 on a dealer
                        // material amount of 40 adds 10. It applies to whichever parts the dealer
                        // charge type includes.
                        if (oCharge.DealerChargeType == InstallationChargeTypes.Material || oCharge.DealerChargeType == InstallationChargeTypes.MaterialAndLabor)
                        {
                            //for equalities the cost factors are 1 so there's no need to adjust the markup amount by cost factor
                            dMaterialDealer += dMaterialDealer * Convert.ToDecimal(oCharge.DealerMarkupPct);
                        }
                        if (oCharge.DealerChargeType == InstallationChargeTypes.Labor || oCharge.DealerChargeType == InstallationChargeTypes.MaterialAndLabor)
                        {
                            //for equalities the cost factors are 1 so there's no need to adjust the markup amount by cost factor
                            dLaborDealer += dLaborDealer * Convert.ToDecimal(oCharge.DealerMarkupPct);
                        }
                    }//Dealer

                    // DealerMarkupAmt is scaled by DealerChargeQuantity before it is added. It
                    // comes after the percentage step, so it is not itself marked up.
                    if (oCharge.ApplyDealerMarkups && oCharge.DealerMarkupAmt != 0)
                    {
                        if (oCharge.DealerChargeType == InstallationChargeTypes.Material || oCharge.DealerChargeType == InstallationChargeTypes.MaterialAndLabor)
                        {
                            //for equalities the cost factors are 1 so there's no need to adjust the markup amount by cost factor
                            dMaterialDealer += Convert.ToDecimal(oCharge.DealerMarkupAmt) * oCharge.DealerChargeQuantity;
                        }
                        if (oCharge.DealerChargeType == InstallationChargeTypes.Labor || oCharge.DealerChargeType == InstallationChargeTypes.MaterialAndLabor)
                        {
                            //for equalities the cost factors are 1 so there's no need to adjust the markup amount by cost factor
                            dLaborDealer += Convert.ToDecimal(oCharge.DealerMarkupAmt) * oCharge.DealerChargeQuantity;
                        }
                    }//Dealer Amounts

                    // The shared quantity variable is reset and recomputed from the dealer
                    // quantity type, because the customer value above may differ. An unlisted type
                    // again leaves 0.
                    dLineCalcQty = 0;
                    switch (oCharge.DealerQuantityType)
                    {
                        case InstallationQuantityTypes.Static:
                            dLineCalcQty = oCharge.DealerChargeQuantity;
                            break;
                        case InstallationQuantityTypes.MatchLineQty:
                            dLineCalcQty = Convert.ToDecimal(oLI.Quantity);
                            break;
                        case InstallationQuantityTypes.AddToLineQty:
                            dLineCalcQty = (Convert.ToDecimal(oLI.Quantity) + oCharge.DealerChargeQuantity);
                            break;
                        default:
                            break;
                    }

                    dMaterialDealer *= oCharge.DealerMaterialUsesChargeQty ? oCharge.DealerChargeQuantity : dLineCalcQty;
                    dLaborDealer *= oCharge.DealerLaborUsesChargeQty ? oCharge.DealerChargeQuantity : dLineCalcQty;

                    dSubtotalDealer = dMaterialDealer + dLaborDealer;
                    // The context rule matches the customer side: only in-context charges, or all
                    // charges when calcOtherPrices is off, feed the dealer material, labor and
                    // pre-tax totals.
                    if (!calcOtherPrices || userContext == oCharge.UserContext)
                    {
                        this.DealerMaterialTotal += dMaterialDealer;
                        this.DealerLaborTotal += dLaborDealer;
                        this.DealerPreTaxTotal += dMaterialDealer + dLaborDealer;
                    }
                    // The dealer pre-tax subtotal is stored as the charge's DealerExtendedPrice,
                    // which DealerExtendedPrice() and the dealer sales-tax methods read back
                    // later. A change from the old value marks the charge Dirty.
                    oCharge.DealerExtendedPrice = Convert.ToDouble(dSubtotalDealer);
                    if (oldDealerPrice != oCharge.DealerExtendedPrice)
                    { oCharge.Dirty = true; }

                    //Calculate Dealer Taxes
                    if (oCharge.DealerTaxSelection == InstallationTaxSelections.Tax1 || oCharge.DealerTaxSelection == InstallationTaxSelections.Tax1AndTax2)
                    {
                        // Dealer taxes use Tax3 for the Tax1 selection and Tax4 for the Tax2
                        // selection, the rates that were divided by 100 when copied from the line.
                        // For example, dealer material of 100 with a Tax3 of 0.06 adds 6 to the
                        // dealer tax.
                        dDealerTax += dMaterialDealer * Convert.ToDecimal(oCharge.Tax3);
                        dDealerLaborTax += dLaborDealer * Convert.ToDecimal(oCharge.Tax3);
                    }
                    if (oCharge.DealerTaxSelection == InstallationTaxSelections.Tax2 || oCharge.DealerTaxSelection == InstallationTaxSelections.Tax1AndTax2)
                    {
                        dDealerTax += dMaterialDealer * Convert.ToDecimal(oCharge.Tax4);
                        dDealerLaborTax += dLaborDealer * Convert.ToDecimal(oCharge.Tax4);
                    }

                    //Update the dealer charge totals
                    dSubtotalDealer += dDealerTax + dDealerLaborTax;
                    // Other-context dealer charges go wholly into DealerOtherContextTotal, and
                    // in-context ones into the dealer tax totals. DealerTotal and TotalDealerPrice
                    // receive the taxed subtotal in both cases.
                    if (calcOtherPrices && userContext != oCharge.UserContext)
                    {
                        this.DealerOtherContextTotal += dSubtotalDealer;
                    }
                    else
                    {
                        this.DealerMaterialTaxTotal += dDealerTax;
                        this.DealerLaborTaxTotal += dDealerLaborTax;
                        this.DealerTaxTotal += dDealerTax + dDealerLaborTax;
                    }
                    this.DealerTotal += dSubtotalDealer;
                    oCharge.TotalDealerPrice = Convert.ToDouble(dSubtotalDealer);
                }
            }
        }

        /// <summary>
        /// Sums the customer quote discounts of charges that are both non-deleted and Invoiceable,
        /// so non-invoiceable charges never contribute. An empty list returns 0.
        /// </summary>
        public decimal GetCustomerQuoteDiscountTotal()
        {
            decimal returnValue = 0;
            foreach (Charge oCharge in this)
            {
                if (!oCharge.Deleted && oCharge.Invoiceable)
                {
                    returnValue += oCharge.CustomerExtendedPriceQuoteDiscount;
                }
            }
            return returnValue;
        }

        /// <summary>
        /// The dealer counterpart of GetCustomerQuoteDiscountTotal, with the same filter on Deleted
        /// and Invoiceable.
        /// </summary>
        public decimal GetDealerQuoteDiscountTotal()
        {
            decimal returnValue = 0;
            foreach (Charge oCharge in this)
            {
                if (!oCharge.Deleted && oCharge.Invoiceable)
                {
                    returnValue += oCharge.DealerExtendedPriceQuoteDiscount;
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Adds up the stored dealer extended prices of non-deleted, invoiceable charges, using the
        /// values left by ComputePricing or by loading. With includeQuoteDiscounts, each charge
        /// contributes its price less its decimal discount converted to double, so 100 with a
        /// discount of 10 counts as 90.
        /// </summary>
        public double DealerExtendedPrice(clsLineItem oLI, bool includeQuoteDiscounts)
        {
            double returnValue = 0;
            foreach (Charge oCharge in this)
            {
                // The non-short-circuit & evaluates every operand, which here only reads
                // properties. The first branch handles the discounted case and the else-if the
                // undiscounted one, so a deleted or non-invoiceable charge falls through both.
                if (!oCharge.Deleted & oCharge.Invoiceable & includeQuoteDiscounts)
                {
                    returnValue += oCharge.DealerExtendedPrice - Convert.ToDouble(oCharge.DealerExtendedPriceQuoteDiscount);
                }
                else if (!oCharge.Deleted & oCharge.Invoiceable)
                {
                    returnValue += oCharge.DealerExtendedPrice;
                }
            }
            return returnValue;
        }

        /// <summary>
        /// The customer counterpart of DealerExtendedPrice, with the same filter and discount
        /// handling applied to CustomerExtendedPrice and CustomerExtendedPriceQuoteDiscount.
        /// </summary>
        public double CustomerExtendedPrice(clsLineItem oLI, bool includeQuoteDiscounts)
        {
            double returnValue = 0;
            foreach (Charge oCharge in this)
            {
                if (!oCharge.Deleted & oCharge.Invoiceable & includeQuoteDiscounts)
                {
                    returnValue += oCharge.CustomerExtendedPrice - Convert.ToDouble(oCharge.CustomerExtendedPriceQuoteDiscount);
                }
                else if (!oCharge.Deleted & oCharge.Invoiceable)
                {
                    returnValue += oCharge.CustomerExtendedPrice;
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Computes dealer tax at the first rate afresh, from each charge's stored dealer extended
        /// price times Tax3, rather than taking it from DealerTaxTotal. A charge must be
        /// non-deleted, invoiceable and DealerIsTaxable, with a Tax1 or Tax1AndTax2 selection.
        /// Example: a price of 200, a discount of 20 and a Tax3 of 0.05 give 9 with discounts and
        /// 10 without.
        /// </summary>
        public double TotalDlrSalesTax1(clsLineItem oLI, bool includeQuoteDiscounts)
        {
            double returnValue = 0;
            foreach (Charge oCharge in this)
            {
                if (!oCharge.Deleted & oCharge.Invoiceable & oCharge.DealerIsTaxable)
                {
                    if (oCharge.DealerTaxSelection == InstallationTaxSelections.Tax1 || oCharge.DealerTaxSelection == InstallationTaxSelections.Tax1AndTax2)
                    {
                        if (includeQuoteDiscounts)
                        {
                            returnValue += (oCharge.DealerExtendedPrice - Convert.ToDouble(oCharge.DealerExtendedPriceQuoteDiscount)) * oCharge.Tax3;
                        }
                        else
                        {
                            returnValue += oCharge.DealerExtendedPrice * oCharge.Tax3;
                        }
                    }
                }
            }
            return returnValue;
        }

        /// <summary>
        /// The same as TotalDlrSalesTax1, but for the Tax2 or Tax1AndTax2 selections and using
        /// Tax4.
        /// </summary>
        public double TotalDlrSalesTax2(clsLineItem oLI, bool includeQuoteDiscounts)
        {
            double returnValue = 0;
            foreach (Charge oCharge in this)
            //Only invoiceable LineItemCharges are supposed to be added to quotes
            {
                if (!oCharge.Deleted & oCharge.Invoiceable & oCharge.DealerIsTaxable)
                {
                    if (oCharge.DealerTaxSelection == InstallationTaxSelections.Tax2 || oCharge.DealerTaxSelection == InstallationTaxSelections.Tax1AndTax2)
                    {
                        if (includeQuoteDiscounts)
                        {
                            returnValue += (oCharge.DealerExtendedPrice - Convert.ToDouble(oCharge.DealerExtendedPriceQuoteDiscount)) * oCharge.Tax4;
                        }
                        else
                        {
                            returnValue += oCharge.DealerExtendedPrice * oCharge.Tax4;
                        }
                    }
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Gives the combined customer tax: a charge with Tax1AndTax2 contributes at both rates,
        /// and each rate is skipped when it holds -1. A price of 100 with a Tax1 of 0.05 and a Tax2
        /// of 0.03 adds 8, or 7.2 with a discount of 10.
        /// </summary>
        public double TotalCustSalesTax(clsLineItem oLI, bool includeQuoteDiscounts)
        {
            double returnValue = 0;
            foreach (Charge oCharge in this)
            {
                if (!oCharge.Deleted & oCharge.Invoiceable & oCharge.CustomerIsTaxable)
                {
                    if (oCharge.CustomerTaxSelection == InstallationTaxSelections.Tax1 || oCharge.CustomerTaxSelection == InstallationTaxSelections.Tax1AndTax2)
                    {
                        if (oCharge.Tax1 != -1)
                        {
                            if (includeQuoteDiscounts)
                            {
                                returnValue += (oCharge.CustomerExtendedPrice - Convert.ToDouble(oCharge.CustomerExtendedPriceQuoteDiscount)) * oCharge.Tax1;
                            }
                            else
                            {
                                returnValue += oCharge.CustomerExtendedPrice * oCharge.Tax1;
                            }
                        }
                    }

                    if (oCharge.CustomerTaxSelection == InstallationTaxSelections.Tax2 || oCharge.CustomerTaxSelection == InstallationTaxSelections.Tax1AndTax2)
                    {
                        if (oCharge.Tax2 != -1)
                        {
                            if (includeQuoteDiscounts)
                            {
                                returnValue += (oCharge.CustomerExtendedPrice - Convert.ToDouble(oCharge.CustomerExtendedPriceQuoteDiscount)) * oCharge.Tax2;
                            }
                            else
                            {
                                returnValue += oCharge.CustomerExtendedPrice * oCharge.Tax2;
                            }
                        }
                    }
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Customer tax at the first rate only. It covers non-deleted, invoiceable,
        /// CustomerIsTaxable charges with a Tax1 or Tax1AndTax2 selection, based on the stored
        /// CustomerExtendedPrice.
        /// </summary>
        public double TotalCustSalesTax1(clsLineItem oLI, bool includeQuoteDiscounts)
        {
            double returnValue = 0;
            foreach (Charge oCharge in this)
            {
                //Only invoiceable LineItemCharges are supposed to be added to quotes
                if (!oCharge.Deleted & oCharge.Invoiceable & oCharge.CustomerIsTaxable)
                {
                    if (oCharge.CustomerTaxSelection == InstallationTaxSelections.Tax1 || oCharge.CustomerTaxSelection == InstallationTaxSelections.Tax1AndTax2)
                    {
                        if (includeQuoteDiscounts)
                        {
                            returnValue += (oCharge.CustomerExtendedPrice - Convert.ToDouble(oCharge.CustomerExtendedPriceQuoteDiscount)) * oCharge.Tax1;
                        }
                        else
                        {
                            returnValue += oCharge.CustomerExtendedPrice * oCharge.Tax1;
                        }
                    }
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Customer tax at the second rate, the Tax2 counterpart of TotalCustSalesTax1, with the
        /// same filters and discount handling.
        /// </summary>
        public double TotalCustSalesTax2(clsLineItem oLI, bool includeQuoteDiscounts)
        {
            double returnValue = 0;
            foreach (Charge oCharge in this)
            {
                if (!oCharge.Deleted & oCharge.Invoiceable & oCharge.CustomerIsTaxable)
                {
                    if (oCharge.CustomerTaxSelection == InstallationTaxSelections.Tax2 || oCharge.CustomerTaxSelection == InstallationTaxSelections.Tax1AndTax2)
                    {
                        if (includeQuoteDiscounts)
                        {
                            returnValue += (oCharge.CustomerExtendedPrice - Convert.ToDouble(oCharge.CustomerExtendedPriceQuoteDiscount)) * oCharge.Tax2;
                        }
                        else
                        {
                            returnValue += oCharge.CustomerExtendedPrice * oCharge.Tax2;
                        }
                    }
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Merges the charges of another list into this one
        /// </summary>
        /// <param name="ListToMergeWith"></param>
        public void MergeLists(ChargeList ListToMergeWith)
        {
            // Each incoming charge is matched against this list by ChargeID and Invoiceable
            // together, so the same ID with a different Invoiceable value counts as a separate
            // charge. A match takes the incoming values through SetCharge and is marked Dirty. The
            // inner loop stops at the first match, so at most one existing charge is updated per
            // incoming one. Charges present only in this list are left untouched, and merging an
            // empty list changes nothing.
            foreach (Charge oOtherCharge in ListToMergeWith)
            {
                bool FoundIt = false;
                foreach (Charge oCharge in this)
                {
                    if (oCharge.ChargeID == oOtherCharge.ChargeID && oCharge.Invoiceable == oOtherCharge.Invoiceable)
                    {
                        //Matched on ID
                        oCharge.SetCharge(oOtherCharge);
                        oCharge.Dirty = true;
                        FoundIt = true;
                        break;
                    }
                }//For Each
                if (!FoundIt)
                {
                    // An unmatched charge is appended as what Charge.Clone returns, not as the
                    // incoming instance itself.
                    this.Add(oOtherCharge.Clone());
                }
            }//For Each
        }

        public void RemoveUserContextCharges(ref bool InvoiceableChargesModified, ref bool NonInvoiceableChargesModified)
        {
            // Collects the non-deleted charges first and then flags them, so every charge that was
            // active is soft-deleted and marked Dirty while staying in the list. UserContext is
            // not compared; every non-deleted charge is affected.
            ChargeList oList = new ChargeList();
            foreach (Charge oCharge in this)
            {
                if (!oCharge.Deleted)
                {
                    oList.Add(oCharge);
                }
            }

            foreach (Charge oCharge in oList)
            {
                oCharge.Deleted = true;
                oCharge.Dirty = true;
                // The ref flags are only ever set to true, never reset, so their starting values
                // come from the caller. A list with no non-deleted charges leaves both unchanged.
                if (oCharge.Invoiceable)
                { InvoiceableChargesModified = true; }
                else
                { NonInvoiceableChargesModified = true; }
            }
        }

        /// <summary>
        /// Clears NeedsIntegration on every charge, deleted ones included.
        /// </summary>
        public void RemoveNeedsIntegrationFlags()
        {
            foreach (Charge oCharge in this)
            {
                oCharge.NeedsIntegration = false;
            }
        }

        /// <summary>
        /// Clears Dirty on every charge, deleted ones included. ComputePricing, MergeLists and
        /// RemoveUserContextCharges set it again when they change a charge.
        /// </summary>
        public void RemoveDirtyFlags()
        {
            foreach (Charge oCharge in this)
            {
                oCharge.Dirty = false;
            }
        }

        public bool IncludeQuoteDiscounts { get; set; }

        /// <summary>
        /// Returns twice the height plus twice the width, in feet for imperial charges and metres
        /// otherwise. The division is done in float before conversion to decimal. Example: 36 by 48
        /// inches gives 3 and 4 feet and a perimeter of 14; 100 by 200 cm gives 1 and 2 metres and
        /// a perimeter of 6.
        /// </summary>
        private decimal CalculateWGPerimeter(clsLineItem lineItem, bool chargeUsesImperial)
        {
            decimal dHeight = 0;
            decimal dWidth = 0;
            float fHeightWG;
            float fWidthWG;

            // The overrides are checked one at a time, so overriding only the height still takes
            // the width from the line item. A double override is narrowed to float here.
            if (Double.IsNaN(HeightOverride))
            { fHeightWG = lineItem.FrameHeight; }
            else
            { fHeightWG = (float)HeightOverride; }

            if (Double.IsNaN(WidthOverride))
            { fWidthWG = lineItem.FrameWidth; }
            else
            { fWidthWG = (float)WidthOverride; }

            if (chargeUsesImperial)
            {
                //Convert WG inches to feet
                dHeight = Convert.ToDecimal((fHeightWG) / 12f);
                dWidth = Convert.ToDecimal((fWidthWG) / 12f);
            }
            else
            {
                //Convert WG centimeters to meters
                dHeight = Convert.ToDecimal((fHeightWG) / 100f);
                dWidth = Convert.ToDecimal((fWidthWG) / 100f);
            }
            return (dHeight * 2) + (dWidth * 2);
        }

        /// <summary>
        /// Returns height times width in square feet or square metres, using the same override and
        /// unit rules as CalculateWGPerimeter but computing in double. A 36 by 48 inch frame gives
        /// 3 times 4, or 12 square feet; 100 by 200 cm gives 2 square metres.
        /// </summary>
        private decimal CalculateWGArea(clsLineItem lineItem, bool chargeUsesImperial)
        {
            decimal dHeight = 0;
            decimal dWidth = 0;
            double fHeightWG;
            double fWidthWG;

            if (Double.IsNaN(HeightOverride))
            { fHeightWG = lineItem.FrameHeight; }
            else
            { fHeightWG = HeightOverride; }

            if (Double.IsNaN(WidthOverride))
            { fWidthWG = lineItem.FrameWidth; }
            else
            { fWidthWG = WidthOverride; }

            if (chargeUsesImperial)
            {
                //Convert WG inches to feet
                dHeight = Convert.ToDecimal((fHeightWG) / 12.00);
                dWidth = Convert.ToDecimal((fWidthWG) / 12.00);
            }
            else
            {
                //Convert WG centimeters to meters
                dHeight = Convert.ToDecimal((fHeightWG) / 100.00);
                dWidth = Convert.ToDecimal((fWidthWG) / 100.00);
            }
            return dHeight * dWidth;
        }

        /// <summary>
        /// Writes a ChargeList element that holds both overrides, formatted in the invariant
        /// culture, and a Charges element containing each charge's own XML. Unset overrides are
        /// written as NaN, which LoadSerialization parses back to NaN under the same culture. The
        /// computed totals are not written.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sbData = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sbData, XmlSettingHelper.GetSettings());
            IFormatProvider oP = CultureInfo.InvariantCulture;

            writer.WriteStartElement("ChargeList");

            writer.WriteElementString("HeightOverride", HeightOverride.ToString(oP));
            writer.WriteElementString("WidthOverride", WidthOverride.ToString(oP));

            writer.WriteStartElement("Charges");
            foreach (Charge oCharge in this)
            {
                // WriteRaw inserts the charge's markup without escaping it, so each
                // Charge.GetSerialization result has to be well-formed XML for the output to stay
                // valid.
                writer.WriteRaw(oCharge.GetSerialization());
            }
            writer.WriteEndElement();   //Charges

            writer.WriteEndElement();   //ChargeList
            // Flush and Close push any buffered output into the StringBuilder before it is read.
            writer.Flush();
            writer.Close();
            return sbData.ToString();
        }

        /// <summary>
        /// Reads the format written by GetSerialization. A missing HeightOverride or WidthOverride
        /// node leaves the current value in place, and a missing Charges node adds nothing. Charges
        /// are appended to whatever the list already holds, so loading into a non-empty list keeps
        /// the existing charges as well.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            IFormatProvider oP = CultureInfo.InvariantCulture;

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);
            XmlElement oLIData = doc.DocumentElement;
            XmlNode oNode;

            oNode = oLIData.SelectSingleNode("HeightOverride");
            if (oNode != null)
            { this.HeightOverride = Convert.ToDouble(oNode.InnerText, oP); }

            oNode = oLIData.SelectSingleNode("WidthOverride");
            if (oNode != null)
            { this.WidthOverride = Convert.ToDouble(oNode.InnerText, oP); }

            oNode = oLIData.SelectSingleNode("Charges");
            if (oNode != null)
            {
                // Every child node of Charges becomes a new Charge loaded from that node, in
                // document order.
                foreach (XmlNode oChargeNode in oNode.ChildNodes)
                {
                    Charge charge = new Charge();
                    charge.LoadSerialization(oChargeNode);
                    this.Add(charge);
                }
            }
        }

        #region Binary Serialization
        /// <summary>
        /// Supplies the version constant to the base binary serialization.
        /// </summary>
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        /// <summary>
        /// Tells the base class that the list's element type is Charge.
        /// </summary>
        protected override Type ChildObjectType
        {
            get { return typeof(Charge); }
        }

        /// <summary>
        /// Writes the base class data first, passing true as CalledFromParent, then the two
        /// overrides. The result comes from SerializationWriter.ReturnData with the caller's own
        /// flag. LoadBinarySerialization must read in exactly this order.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, Boolean CalledFromParent)
        {
            //do Base class properties
            base.GetBinarySerialization(writer, true);

            // The overrides are written as plain doubles, so NaN is stored as NaN. The totals are
            // not written, so a freshly loaded list keeps zero totals until ComputePricing runs.
            writer.Write(HeightOverride);
            writer.Write(WidthOverride);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Mirrors GetBinarySerialization: base data first, then height, then width, each read as a
        /// double. The reader is closed only when CalledFromParent is false; a nested call leaves
        /// it open.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, Boolean CalledFromParent)
        {
            base.LoadBinarySerialization(reader, true);

            HeightOverride = reader.ReadDouble();
            WidthOverride = reader.ReadDouble();

            if (!CalledFromParent) { reader.Close(); }
        }
        #endregion
    }
}
