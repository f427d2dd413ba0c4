/*
 * Bundles the application object and quote, plus a reorder line that the constructor leaves null
 * until a caller assigns it.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
	public class AfterReorderFlagDetailsChangedParameter : BaseQuoteProgrammingPointParams
	{
		public clsLineItemMaster ReorderLine { get; set; }

		public AfterReorderFlagDetailsChangedParameter(
			clsApplicationObject appObject,
			clsQuotation quote) : base(appObject, quote) { }
	}
}
