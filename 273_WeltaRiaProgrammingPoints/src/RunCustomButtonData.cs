/*
 * Quote-level parameter object that records a button location from the constructor, plus a
 * PricingUpdated flag that starts false and is left for code receiving the object to set.
 */
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class RunCustomButtonData : BaseQuoteProgrammingPointParams
    {
        public RunCustomButtonData(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, CustomButtonLocation location)
            : base(appObject, quote)
        {
            Location = location;
        }

        public CustomButtonLocation Location { get; set; }
        public bool PricingUpdated { get; set; }
    }
}
