/*
 * Forwards the application object and quote to the base parameters class and declares no members
 * of its own.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using ZALDETIA.IDataAccess;

namespace WeltaRia.ProgrammingPoints
{
	public class GetDiscountEffectiveDateParams : BaseQuoteProgrammingPointParams
	{
		public GetDiscountEffectiveDateParams(clsApplicationObject appObject, clsQuotation quote) : base(appObject, quote)
		{
		}
	}
}
