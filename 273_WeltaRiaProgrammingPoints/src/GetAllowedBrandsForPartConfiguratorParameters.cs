/*
 * Adds nothing to the base quote parameters and only forwards the application object and quote to
 * it.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
	public class GetAllowedBrandsForPartConfiguratorParameters : BaseQuoteProgrammingPointParams
	{
		public GetAllowedBrandsForPartConfiguratorParameters(clsApplicationObject appObject, clsQuotation quote) : base(appObject, quote)
		{
		}
	}
}
