/*
 * Carries the details of a special order part (type, number, price, units, description, status and
 * window handle) plus flags that can be read or set.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.ProgrammingPoints
{
	public class EditSpecialOrderPartParameter : BaseProgrammingPointParams
	{
		/// <summary>
		/// Only the application object is set here, so ParentConfiguratorType stays null and every
		/// other property keeps its default.
		/// </summary>
		public EditSpecialOrderPartParameter(clsApplicationObject appObject) : base(appObject) { }

		public PartConfiguratorPartType PartType { get; set; }
		public string PartNumber { get; set; }
		public float Price { get; set; }
		public string UOM { get; set; }
		public string PricingUOM { get; set; }
		public string Description { get; set; }
		public ConfiguratorTypes? ParentConfiguratorType { get; set; }
		public string LineStatus { get; set; }
		public System.IntPtr ParentWindowHandle { get; set; }
		public bool SentToPE { get; set; }
		public bool IsSOPart { get; set; }
		public bool PartCreated { get; set; }
		public bool ReadOnly { get; set; }
	}
}
