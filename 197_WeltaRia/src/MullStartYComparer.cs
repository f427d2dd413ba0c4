/*
 * Orders Mull objects by StartY for both generic and non-generic sorting APIs. A null argument
 * sorts before any Mull, and two nulls compare equal.
 */
#region Using directives

using System;
using System.Runtime.Serialization.Formatters.Binary;

using System.Collections;
using System.Collections.Generic;
using System.Drawing.Drawing2D;


using ZALDETIA.CommonLibrary;

#endregion

namespace WeltaRia
{
    public class MullStartYComparer : IComparer<Mull>, IComparer
    {
        public int Compare(Mull x, Mull y)
        {
            if ((x == null) && (y == null))
            {
                return 0;
            }
            if (x == null)
            {
                return -1;
            }
            if (y == null)
            {
                return 1;
            }
            return x.StartY.CompareTo(y.StartY);
        }

        public int Compare(object x, object y)
        {
            if ((x == null) && (y == null))
            {
                return 0;
            }
            if (x == null)
            {
                return -1;
            }
            if (y == null)
            {
                return 1;
            }
            // Both arguments are cast to Mull, so passing any other non-null type throws
            // InvalidCastException instead of returning an order.
            return ((Mull)x).StartY.CompareTo(((Mull)y).StartY);	
        }
    }
}
