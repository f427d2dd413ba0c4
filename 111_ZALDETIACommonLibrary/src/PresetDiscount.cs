// PresetDiscount: missing from the first commit; written from its callers (121 attaches one to a discount's effective
// date from the preset columns; 106 stores its ID with the date): a named preset discount percent.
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
