/*
 * Bundles the application object and quote with a DirtyStatus value, held in a public field rather
 * than a property.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
	public class AfterQuoteSetDirtyParams : BaseQuoteProgrammingPointParams
	{
		public DirtyStatus Dirty;

		public AfterQuoteSetDirtyParams(clsApplicationObject appObject, clsQuotation quote, DirtyStatus dirtyStatus) : base(appObject, quote)
		{
			Dirty = dirtyStatus;
		}
	}
}
