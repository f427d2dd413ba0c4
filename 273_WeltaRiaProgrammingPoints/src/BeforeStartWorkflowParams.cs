/*
 * Passes only the application object and quote to the base class and adds no members of its own.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using ZALDETIA.IDataAccess;

namespace WeltaRia.ProgrammingPoints
{
	public class BeforeStartWorkflowParams : BaseQuoteProgrammingPointParams
	{
		public BeforeStartWorkflowParams(clsApplicationObject appObject, clsQuotation quote) : base(appObject, quote)
		{
		}
	}
}
