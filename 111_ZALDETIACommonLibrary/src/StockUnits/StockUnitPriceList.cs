using System;
using System.Collections.Generic;
using System.Linq;

namespace ZALDETIA.CommonLibrary.StockUnits
{
	public class StockUnitPriceList : List<StockUnitPrice>
	{
		public StockUnitPriceList()
			: base()
		{
		}// end of constructor

		public StockUnitPriceList(int capacity)
			: base(capacity)
		{
		}// end of constructor

		public StockUnitPriceList(IEnumerable<StockUnitPrice> collection)
			: base(collection)
		{
		}// end of constructor

		public StockUnitPriceList GetByChildClient(Guid ChildClientID)
		{
			// Capacity is reserved for the whole list, since at most every item can match.
			StockUnitPriceList returnList = new StockUnitPriceList(this.Count);

			foreach (StockUnitPrice supObj in this)
			{
				if (supObj.ChildClientID == ChildClientID)
					returnList.Add(supObj);
			}

			return returnList;
		}// end of GetByChildClient( Guid ChildClientID )

		/// <summary>
		/// Return the list of all StockUnitPrices with any value in their ChildClientID field.
		/// </summary>
		public StockUnitPriceList GetWhereChildClientIsSet()
		{
			StockUnitPriceList returnList = new StockUnitPriceList(this.Count);

			foreach (StockUnitPrice supObj in this)
			{
				if (supObj.ChildClientID != Guid.Empty)
					returnList.Add(supObj);
			}

			return returnList;
		}// end of GetWhereChildClientIsSet()

		/// <summary>
		/// Returns the StockUnitPrice that has the maximum EffectiveTo date, where an EffectiveTo
		/// of MinValue counts as unlimited.  Returns null for an empty list.
		/// </summary>
		public StockUnitPrice FindMaxEffectiveTo()
		{
			if (this.Count == 0)
				return null;

			StockUnitPrice returnObj = this[0];
			for (int i = 1; i < this.Count; i++)
			{
				//Special handler here for MinValue which would indicate an EffectiveTo "infinity" case.
				if (this[i].EffectiveTo == DateTime.MinValue)
				{
					// Once an open-ended item is held, later dated items can never replace it.
					if (returnObj.EffectiveTo != DateTime.MinValue)
						returnObj = this[i];
				}
				else if (returnObj.EffectiveTo != DateTime.MinValue && returnObj.EffectiveTo < this[i].EffectiveTo)
					returnObj = this[i];
			}

			return returnObj;
		}// end of FindMaxEffectiveTo()

		/// <summary>
		/// Find the first record in this list with the given ID.  Return null if
		/// no item matches the given key.
		/// </summary>
		public StockUnitPrice FindByID(int ID)
		{
			foreach (StockUnitPrice funcObj in this)
			{
				if (funcObj.ID == ID)
					return funcObj;
			}// end of foreach ( StockUnitPrice funcObj in this )

			return null;
		}// end of FindByID( int ID )
	}// end of class StockUnitPriceList
}
