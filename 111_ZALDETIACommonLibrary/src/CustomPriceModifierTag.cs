// CustomPriceModifierTag: a line's id and its custom modifiers (Pricing.SaveCustomPriceMods keeps one per line that
// has custom price modifiers).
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
