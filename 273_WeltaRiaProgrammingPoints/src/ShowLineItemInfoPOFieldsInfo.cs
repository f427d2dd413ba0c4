/*
 * Quote-based parameters with one line item, AffectedLineItem, which the constructor sets to null;
 * it is assigned afterwards through its setter.
 */
using ZALDETIA.ApplicationObject;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class ShowLineItemInfoPOFieldsInfo : BaseQuoteProgrammingPointParams
    {
        public ShowLineItemInfoPOFieldsInfo(clsApplicationObject appObject, clsQuotation quote)
            : base(appObject, quote)
        {
            AffectedLineItem = null;
        }

        public clsLineItem AffectedLineItem { get; set; }
    }
}
