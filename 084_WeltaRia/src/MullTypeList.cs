using System.Collections.Generic;

namespace WeltaRia
{
    /// <summary>
    /// The mull types a mull may take.
    /// </summary>
    public class MullTypeList : List<MullTypes>
    {
        public MullTypeList() { }
        public MullTypeList(int capacity) : base(capacity) { }
        public MullTypeList(IEnumerable<MullTypes> collection) : base(collection) { }
    }
}
