/*
 * Carries the line to edit through the line-item base, with settable values reporting whether the
 * edit was intercepted, whether the line changed, and which lines were added or edited.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
	public class InsteadOfLineItemEditParameter : BaseLineItemMasterProgrammingPointParams
	{
		public InsteadOfLineItemEditParameter(clsApplicationObject appObject, clsQuotation quote, clsLineItemMaster line) : base(appObject, quote,line) { }

		public bool InterceptedLineItemEdit { get; set; }

		public bool LineItemChanged { get; set; }
		/// <summary>
		/// This property is nullable, so an unset parent configurator stays distinct from every
		/// ConfiguratorTypes value.
		/// </summary>
		public ConfiguratorTypes? ParentConfiguratorType { get; set; }
		public System.IntPtr ParentWindowHandle { get; set; }
		public bool ReadOnly { get; set; }

		public ConfiguratorStruct ConfiguratorStructure { get; set; }

		public LineItemMasterList NewLineItems { get; set; }

		public LineItemMasterList AdditionalLinesEdited { get; set; }
	}
}
