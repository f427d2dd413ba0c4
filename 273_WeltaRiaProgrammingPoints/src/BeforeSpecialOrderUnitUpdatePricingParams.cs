/*
 * Parameters for a hook that runs before a special-order unit's pricing is updated. Both
 * constructors pass their arguments to SpecialOrderUnitEditParams and then create a fresh Result.
 * A handler can therefore set Result.ForceUpdatePricingCall without a null check; the flag starts
 * false.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class BeforeSpecialOrderUnitUpdatePricingParams : SpecialOrderUnitEditParams
    {
        /// <summary>
        /// Leaves the line item master to whatever the base constructor for this overload sets.
        /// </summary>
        public BeforeSpecialOrderUnitUpdatePricingParams(clsApplicationObject appObject, clsQuotation quote, clsLineItem lineItem)
            : base(appObject, quote, lineItem)
        {
            Result = new BeforeSpecialOrderUnitUpdatePricingResult();
        }

        /// <summary>
        /// Passes the line item master on as well as the line item.
        /// </summary>
        public BeforeSpecialOrderUnitUpdatePricingParams(clsApplicationObject appObject, clsQuotation quote, clsLineItemMaster lineItemMaster, clsLineItem lineItem)
            : base(appObject, quote, lineItemMaster, lineItem)
        {
            Result = new BeforeSpecialOrderUnitUpdatePricingResult();
        }

        /// <summary>
        /// Non-null after either constructor, but the public setter can still replace it with null.
        /// </summary>
        public BeforeSpecialOrderUnitUpdatePricingResult Result { get; set; }
    }
}
