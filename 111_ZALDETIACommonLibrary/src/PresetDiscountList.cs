// PresetDiscountList: missing from the first commit; written from its callers (214's discount editor lists the preset
// discounts a client's discount can take).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class PresetDiscountList : List<PresetDiscount>
    {
    }
}
