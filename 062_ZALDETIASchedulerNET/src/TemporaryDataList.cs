/*
 * List of TemporaryData with a linear lookup by Key1 that returns the first match or null.
 */
using System;
using System.Collections.Generic;

namespace ZALDETIA.SchedulerNET
{
    public class TemporaryDataList : List<TemporaryData>
    {
        public TemporaryData FindBy(String Key1)
        {
            for (int i = 0; i < Count; i++)
            {
                TemporaryData oItem = this[i];
                if (oItem.Key1 == Key1)
                {
                    return (TemporaryData)oItem;
                }
            }
            return null;
        }
        /// <summary>
        /// Hides the List indexer but reads and writes the same slot, so an out-of-range index
        /// still throws ArgumentOutOfRangeException.
        /// </summary>
        new public TemporaryData this[int indexin]
        {
            get { return (TemporaryData)base[indexin]; }
            set { base[indexin] = value; }
        }
    }
}
