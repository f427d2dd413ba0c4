/*
 * Gives the quote and line through the line-item base, plus settable translation culture, parent
 * window handle, client ID and an error message slot.
 */
using System;
using System.Globalization;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
	public class ConfiguratorTranslateLineItemDescriptionSettings : BaseLineItemMasterProgrammingPointParams
	{
		public ConfiguratorTranslateLineItemDescriptionSettings(clsApplicationObject appObject, clsQuotation quote, clsLineItemMaster line) : base(appObject, quote, line) { }

		public string ErrorMessage { get; set; }
		public CultureInfo TranslationCulture { get; set; }
		public IntPtr ParentWindowHandle { get; set; }
		public Guid ClientID { get; set; }
	}
}
