/*
 * Passes the quote, line master and line to the line-item base class and adds the kind of
 * service-line edit, kept in a settable EditType.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class EditServiceLineInfo : BaseLineItemProgrammingPointParams
    {
        public EditServiceLineInfo(clsApplicationObject appObject, clsQuotation quote, clsLineItemMaster lim, CommonLibrary.Quotation.clsLineItem li, ServiceLineEditTypes editType)
            : base(appObject, quote, lim, li)
        {
            EditType = editType;
        }

        public ServiceLineEditTypes EditType { get; set; }
    }
}
