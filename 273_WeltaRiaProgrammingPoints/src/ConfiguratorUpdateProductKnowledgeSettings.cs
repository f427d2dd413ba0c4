/*
 * Carries a quote line through the line-item base, with a changes string, conformance rule
 * results, window handle, client ID and flags for ignoring changed data and keeping prices.
 */
using System;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PKConformanceRules;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;

namespace WeltaRia.ProgrammingPoints
{
	public class ConfiguratorUpdateProductKnowledgeSettings : BaseLineItemMasterProgrammingPointParams
	{
		/// <summary>
		/// Only the base data is set here; every other property keeps its default of null, false,
		/// IntPtr.Zero or Guid.Empty.
		/// </summary>
		public ConfiguratorUpdateProductKnowledgeSettings(clsApplicationObject appObject, clsQuotation quote, clsLineItemMaster line) : base(appObject, quote, line) { }

		public string Changes { get; set; }
		public bool IgnoreChangedPKData { get; set; }
		public PKConformanceRuleList ConformanceRuleResults { get; set; }
		public IntPtr ParentWindowHandle { get; set; }
		public Guid ClientID { get; set; }
		public bool KeepPrices { get; set; }
		public bool KeepCustomerPrices { get; set; }
	}
}
