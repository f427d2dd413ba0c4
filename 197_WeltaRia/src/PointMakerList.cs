/*
 * Defines a plain generic list of PointMaker items with the standard List constructors.
 */
using System.Collections.Generic;

namespace WeltaRia
{
    public class PointMakerList : List<PointMaker>
    {
        public PointMakerList() { }

        public PointMakerList(int capacity) : base(capacity) { }

        public PointMakerList(IEnumerable<PointMaker> collection) : base(collection) { }
    }
}
