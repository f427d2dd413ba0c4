using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// Program point before adding the line item to the Quote
	/// </summary>
	public class BeforeNewLineItemAfterConfiguratorSelectedParam : BaseQuoteProgrammingPointParams
	{
		/// <summary>
		/// Public field holding the configurator type the user picked for the new line.
		/// </summary>
		public ConfiguratorTypes SelectedConfiguratorType;

		public BeforeNewLineItemAfterConfiguratorSelectedParam(clsQuotation quote, clsApplicationObject appObject, ConfiguratorTypes selectedConfigurator) : base(appObject, quote)
		{
			SelectedConfiguratorType = selectedConfigurator;
		}
	}
}
