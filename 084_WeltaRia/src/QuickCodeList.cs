namespace WeltaRia
{
    /// <summary>
    /// The quick codes of the windowset standards.
    /// </summary>
    public class QuickCodeList : ParadigmPlusArrayList
    {
        public QuickCodeList() { }
        public QuickCodeList(int capacity) : base(capacity) { }
    }
}
