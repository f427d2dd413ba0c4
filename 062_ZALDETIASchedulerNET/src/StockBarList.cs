/*
 * A list of stock bars whose CloneMe returns a new list of independent StockBar copies in the same
 * order.
 */
using System.Collections.Generic;

namespace ZALDETIA.SchedulerNET


{
    public class StockBarList : List<StockBar>
    {
        public StockBarList CloneMe()
        {
            StockBarList clone = new StockBarList();

            foreach(StockBar stockBar in this)
            {
                clone.Add(stockBar.CloneMe());
            }

            return clone;
        }
    }
}
