/*
 * Pairs a line item master Guid with a customer list price, and names a list of such pairs. Both
 * types have no access modifier, so they are internal to this assembly.
 */
using System;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    class ItemPrice
    {
        public Guid LineItemMasterID
        {
            get;
            set;
        }

        public double CustomerListPrice
        {
            get;
            set;
        }

        public ItemPrice(Guid lineItemMasterID, double customerListPrice)
        {
            this.LineItemMasterID = lineItemMasterID;
            this.CustomerListPrice = customerListPrice;
        }
    }

    class ItemPriceList : List<ItemPrice>
    {
    }
}
