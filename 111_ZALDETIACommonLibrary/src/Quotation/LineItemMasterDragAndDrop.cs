/*
 * Serializable carrier pairing a list of line item master GUIDs with one markup type.
 */
using System;
using System.Collections.Generic;


namespace ZALDETIA.CommonLibrary.Quotation
{
	[Serializable()]
	public class LineItemMasterDragAndDrop
	{
		public List<Guid> LineItemMasterIDs { get; set; }
		public MarkupTypes MarkupType { get; set; }

	}
}
