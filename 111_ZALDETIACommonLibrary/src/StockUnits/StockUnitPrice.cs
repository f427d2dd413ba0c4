/*
 * A dated price entry for a SKU, optionally tied to a child client, with an optional dealer price
 * override and an ordered set of price modification actions.
 */
using System;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;

using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.StockUnits
{
	public class StockUnitPrice
	{
		public int ID { get; set; }
		public int SKUID { get; set; }
		public Guid ChildClientID { get; set; }
		public DateTime EffectiveFrom { get; set; }
		public DateTime EffectiveTo { get; set; }
		public float OverrideDealerPrice { get; set; }
		/// <summary>
		/// Any value of 0 or more counts as an override, so a new object, whose OverrideDealerPrice
		/// is 0, reports true; only a negative value means none.
		/// </summary>
		public bool HasOverrideDealerPrice { get { return (OverrideDealerPrice >= 0.0f); } }
		public StockUnitPriceModActionList PriceModActions { get; set; }

		//Client flag for checking for updated data.
		public bool Dirty { get; set; }

		public StockUnitPrice()
		{
			this.ID = -1;
			// Starts as an empty list so actions can be added without a null check.
			this.PriceModActions = new StockUnitPriceModActionList();
		}// end of constructor
	}// end of class StockUnitPrice
}
