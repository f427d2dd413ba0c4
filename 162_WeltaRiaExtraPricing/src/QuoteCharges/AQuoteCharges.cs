/*
 * Base for custom charge calculators, whose defaults do nothing and return an empty charge list.
 */
using System;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.ExtraPricing.QuoteCharges
{
    public abstract class AQuoteCharges
    {
        public virtual void Initialize() { }
        public virtual CustomSetupChargeList CalculateCharges(String QuoteNumber) { return new CustomSetupChargeList(); }
    }
}
