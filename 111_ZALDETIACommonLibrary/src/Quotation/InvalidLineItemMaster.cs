/*
 * Holds the ID, number and description that identify one invalid line item master.
 */
using System;

namespace ZALDETIA.CommonLibrary.Quotation
{
	public struct InvalidLineItemMaster
	{
		public Guid LineItemMasterID;
		public string LineItemNumber;
		public string LineItemDescription;
	}
}
