/*
 * Names a dictionary from Guid keys to CustomerPriceItem values and adds no members.
 */
using System;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class CustomerPriceItemDictionary : Dictionary<Guid, CustomerPriceItem>
    {
    }
}
