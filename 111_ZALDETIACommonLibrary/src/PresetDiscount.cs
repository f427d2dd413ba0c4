// PresetDiscount: a named preset discount percent (121 attaches one to a discount's effective date from the preset
// columns; 106 stores its ID with the date).
using System;

namespace ZALDETIA.CommonLibrary
{
    public class PresetDiscount
    {
        public PresetDiscount()
        {
        }

        public PresetDiscount(Guid presetDiscountID)
        {
            PresetDiscountID = presetDiscountID;
        }

        public Guid PresetDiscountID { get; set; }
        public string PresetDiscountName { get; set; }
        public float DiscountPercent { get; set; }
    }
}
