using System.Collections.Generic;

namespace WeltaRia
{
    /// <summary>
    /// The quick codes of the windowset standards.
    /// </summary>
    public class QuickCodeList : List<QuickCode>
    {
        public QuickCodeList() { }
        public QuickCodeList(int capacity) : base(capacity) { }
    }
}
