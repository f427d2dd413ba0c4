// PresetDiscountEffectiveDate, used by 106 and 121: the percent of a preset discount over a span of dates.
using System;

namespace ZALDETIA.CommonLibrary
{
    public class PresetDiscountEffectiveDate
    {
        public Guid PresetDiscountID { get; set; }
        public float Percent { get; set; }
        public DateTime StartDate { get; set; }
        public DateTime EndDate { get; set; }
        public DateTime LastUpdated { get; set; }
    }
}
