using System.Collections.Generic;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// Result object for a configurable button click; the hook sets the refresh flags to ask the
	/// caller to redraw lines or the header.
	/// </summary>
	public class AfterConfigurableButtonClickedInfo : BaseQuoteProgrammingPointParams
	{
		/// <summary>
		/// Both refresh flags start false so nothing is redrawn unless the hook asks for it.
		/// </summary>
		public AfterConfigurableButtonClickedInfo(string buttonName, clsApplicationObject appObject, clsQuotation quote, Dictionary<string, Control> configurableFields)
			: base(appObject, quote)
		{
			ButtonName = buttonName;
			ConfigurableFields = configurableFields;
			RefreshLines = false;
			RefreshQuoteHeader = false;
		}

		/// <summary>
		/// The button name that was clicked
		/// </summary>
		public string ButtonName { get; set; }

		/// <summary>
		/// Dictionary that contains all configurable fields created by programming point.
		/// The key is a combination of the entity and the field concatenated by a "-"
		///      ex: entity "AttributeFieldMetaData" and entity id "987689" will be "AttributeFieldMetaData-987689"
		///      ex: entity "LineItemMaster" and entity id "665663" will be "LineItemMaster-665663"
		///      ex: entity "Quote" and entity id "302554" will be "Quote-302554"
		/// </summary>
		public Dictionary<string, Control> ConfigurableFields { get; set; }

		/// <summary>
		/// Flag indicating to refresh the line items
		/// </summary>
		public bool RefreshLines { get; set; }

		/// <summary>
		/// Flag indicating to refresh the quote header
		/// </summary>
		public bool RefreshQuoteHeader { get; set; }
	}
}
