using System;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.DifferenceEngine
{
    // This is a specialized implementation of a Dictionary class that holds
    // DiffState objects. This is used by the difference engine to provide
    // constant time (O(1)) access to adjustment objects. (Performance optimization)
    //
    // Note: This class is a wrapper around the Dictionary class.

    internal class DiffStateList
    {
        /// <summary>
        /// Keys are element indexes, and entries are created on first request, so the table only
        /// ever holds the indexes that were actually asked for.
        /// </summary>
        private Dictionary<int, DiffState> m_dtTable;

        /// <summary>
        /// The starting capacity is a tenth of the destination count, but never less than 9. For
        /// example, 500 lines gives 50 and 40 lines gives 9.
        /// </summary>
        public DiffStateList( int destCount )
        {
            // Generally you want the capacity to be a prime number. This Initial value is 
            // calculated from the number of elements in table B.
            m_dtTable = new Dictionary<int, DiffState>(Math.Max(9,destCount / 10));
        }

        /// <summary>
        /// This never returns null. An index that is missing gets a new DiffState stored under it,
        /// so later calls for that index return the same object.
        /// </summary>
        public DiffState GetByIndex( int index )
        {
            DiffState ds = null;
            if (this.m_dtTable.ContainsKey(index))
                ds = this.m_dtTable[index];
            if (ds == null)
            {
                ds = new DiffState();
                this.m_dtTable.Add(index, ds);
            }
            return ds;
        }
    }
}
