// PresetDiscountList, used by 214's discount editor, which lists the preset discounts a client's discount can take.
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class PresetDiscountList : List<PresetDiscount>
    {
    }
}
