using System.Collections.Generic;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// Lets custom code change the line item toolbar items for the selected master by adding
	/// entries to ToolStripItemAttributes.
	/// </summary>
	public class CustomizeLineItemControlToolbarItemsParameters : BaseQuoteProgrammingPointParams
	{
		#region Public Members
		public CustomizeLineItemControlToolbarItemsParameters(clsApplicationObject appObject, 
			clsQuotation quote, 
			clsLineItemMaster selectedLineItemMaster) : base(appObject, quote)
		{
			// Starts empty, so no toolbar item changes unless custom code adds an entry.
			ToolStripItemAttributes = new List<CustomizeLineItemControlToolbarItemsAttributes>();
			SelectedLineItemMaster = selectedLineItemMaster;
		}

		/// <summary>
		/// Represents the currently selected LineItemMaster
		/// </summary>
		public clsLineItemMaster SelectedLineItemMaster { get; set; }

		/// <summary>
		/// The list of Attributes to customize
		/// </summary>
		public List<CustomizeLineItemControlToolbarItemsAttributes> ToolStripItemAttributes { get; set; }

		#endregion
	}

	/// <summary>
	/// One toolbar item change matched by Name; a null Enabled or Visible means custom code
	/// expressed no value for that property.
	/// </summary>
	public class CustomizeLineItemControlToolbarItemsAttributes
	{
		#region Public Members
		
		/// <summary>
		/// Represents the name of the toolbar
		/// </summary>
		public string Name { get; set; }

		/// <summary>
		/// Represents the enabled property of the toolbar
		/// </summary>
		public bool? Enabled { get; set; }

		/// <summary>
		/// Represents the visible property of the toolbar
		/// </summary>
		public bool? Visible { get; set; }

		/// <summary>
		/// Represents the text of the toolbar
		/// </summary>
		public string Text { get; set; }

		/// <summary>
		/// Represents the tooltip text of the toolbar
		/// </summary>
		public string ToolTipText { get; set; }

		#endregion
	}
}
