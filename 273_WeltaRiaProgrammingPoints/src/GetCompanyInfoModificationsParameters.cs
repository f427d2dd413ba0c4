/*
 * Property bag of inputs for company-info modifications: an icon, the application object, two-step
 * company data and a discount list. It has no constructor, so each property is null until
 * assigned.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;
using System.Drawing;

namespace WeltaRia.ProgrammingPoints
{
    public class GetCompanyInfoModificationsParameters
    {
        public Icon Icon { get; set; }
        public clsApplicationObject AppObject { get; set; }
        public TwoStepCompanyData TwoStepCompanyData { get; set; }
        public DiscountInfoList DiscountInfoList { get; set; }
    }
}
