// StatusData, StatusDataDynamic, used by FormSpecialOrderList's step filter and FormLISelect: a custom process step a
// user may work on, as an item of a list (shown by its waiting name).
using ZALDETIA.ApplicationConfiguration.CustomProcess;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
    public class StatusData
    {
        public SpecialOrderStatus status;
        public string name;
        public CustomProcessStep Step;

        public override string ToString()
        {
            return name;
        }
    }

    public class StatusDataDynamic
    {
        public int status;
        public string name;
        public CustomProcessStepDynamic Step;

        public override string ToString()
        {
            return name;
        }
    }
}
