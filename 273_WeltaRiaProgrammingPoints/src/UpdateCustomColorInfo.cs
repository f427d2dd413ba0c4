/*
 * Quote-level parameter object with no members of its own; it only forwards the application object
 * and the quote to the base.
 */
namespace WeltaRia.ProgrammingPoints
{
    public class UpdateCustomColorInfo : BaseQuoteProgrammingPointParams
    {
        public UpdateCustomColorInfo(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote)
            : base(appObject, quote) { }
    }
}
