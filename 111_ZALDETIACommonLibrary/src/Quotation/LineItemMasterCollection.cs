/*
 * Pairs a line item master with a list of line item GUIDs.
 */
using System;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.Quotation
{
	public struct LineItemMasterCollection
	{
		public clsLineItemMaster lim;
		public List<Guid> limcLineItems;
	}
}
