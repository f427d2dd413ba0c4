// CustomPriceModifierTag: missing from the first commit; written from its callers (Pricing.SaveCustomPriceMods keeps
// one per line that has custom price modifiers). A line's id and its custom modifiers.
using System;
using ZALDETIA.CommonLibrary.NameValue;

namespace ZALDETIA.CommonLibrary
{
    public class CustomPriceModifierTag
    {
        public Guid LineItemID { get; set; }
        public clsNameValueVisibleList CustomPriceModifiers { get; set; }
    }
}
