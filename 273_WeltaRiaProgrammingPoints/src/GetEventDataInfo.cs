/*
 * Quote-based parameters with two values a handler may set: an ErrorMessage string, null by
 * default, and a FilterOutInactiveTasks flag, false by default.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class GetEventDataInfo : BaseQuoteProgrammingPointParams
    { 
        public GetEventDataInfo(clsApplicationObject appObject, clsQuotation quote)
            : base(appObject, quote)
        {
        }

        public string ErrorMessage { get; set; }

        public bool FilterOutInactiveTasks { get; set; }
    }
}
