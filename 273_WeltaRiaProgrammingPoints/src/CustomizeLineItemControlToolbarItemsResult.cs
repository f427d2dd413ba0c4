/*
 * Holds the list of toolbar item attribute entries returned from a programming point.
 */
using System.Collections.Generic;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// Class used to return parameters that can be changed
	/// </summary>
	public class CustomizeLineItemControlToolbarItemsResult
	{
		/// <summary>
		/// Starts with an empty list, so callers can add entries without a null check.
		/// </summary>
		public CustomizeLineItemControlToolbarItemsResult()
		{
			ToolStripItemAttributes = new List<CustomizeLineItemControlToolbarItemsAttributes>();
		}

		/// <summary>
		/// Stores the given list reference as is, so a null argument leaves the property null.
		/// </summary>
		public CustomizeLineItemControlToolbarItemsResult(List<CustomizeLineItemControlToolbarItemsAttributes> toolStripItemAttributes)
		{
			ToolStripItemAttributes = toolStripItemAttributes;
		}

		public List<CustomizeLineItemControlToolbarItemsAttributes> ToolStripItemAttributes { get; set; }
	}
}
