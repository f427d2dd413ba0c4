/*
 * Holds one parametric entry: a type tag, two strings and a float, which start as None, empty
 * strings and zero. It displays as sA and keeps an unlimited remoting lease.
 */
using System;

namespace WeltaRia
{
    public class ParametricItem : MarshalByRefObject
    {
        public ParametricItemType ItemType;
        public string sA;
        public string sB;
        public float f;

        public ParametricItem()
        {
            ItemType = ParametricItemType.None;
            sA = "";
            sB = "";
            f = 0;
        }

        public override object InitializeLifetimeService()
        {
            return null;
        }

        public override string ToString()
        {
            return sA;
        }
    }
}
