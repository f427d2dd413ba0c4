/*
 * Passes only the application object and quote to its programming point, through the quote base.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
	public class BeforeNewLineItemParam : BaseQuoteProgrammingPointParams
	{
		public BeforeNewLineItemParam(clsApplicationObject appObject, clsQuotation quote) : base(appObject, quote) { }
	}
}
