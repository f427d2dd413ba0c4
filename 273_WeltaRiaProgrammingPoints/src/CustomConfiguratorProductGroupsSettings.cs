using System;
using System.Collections;
using System.Collections.Generic;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// Lets custom code supply the product groups for the custom configurator, as a Hashtable and
	/// as a name lookup.
	/// </summary>
	public class CustomConfiguratorProductGroupsSettings : BaseQuoteProgrammingPointParams
	{
		public CustomConfiguratorProductGroupsSettings(clsApplicationObject appObject, clsQuotation quote) : base(appObject, quote) { }

		/// <summary>
		/// Product Groups to be used when the Custom Configurator is selected
		/// </summary>
		public Hashtable ProductGroups { get; set; }

		/// <summary>
		/// ProductGroups can also be accessed by ProductGroupName
		/// </summary>
		public IDictionary<string, clsProductGroup> ProductGroupsByName { get; set; }

		/// <summary>
		/// ClientId passed through
		/// </summary>
		public Guid ClientID { get; set; }

		/// <summary>
		/// DebugMode passed in from UI group code mapping
		/// </summary>
		public bool DebugMode { get; set; }
	}
}
