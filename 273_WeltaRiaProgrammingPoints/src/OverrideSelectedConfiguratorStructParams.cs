/*
 * Forwards the application object and quote to the base and stores a configurator struct. The
 * struct is taken first in the constructor, and handlers may replace it through its setter.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
	public class OverrideSelectedConfiguratorStructParams : BaseQuoteProgrammingPointParams
	{
		public ConfiguratorStruct ConfigStruct { get; set; }

		public OverrideSelectedConfiguratorStructParams (ConfiguratorStruct configStr, clsApplicationObject appObject, clsQuotation quote)  : base(appObject, quote)
		{
			ConfigStruct = configStr;
		}
	}
}
