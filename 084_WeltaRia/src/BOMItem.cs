using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    /// <summary>
    /// One BOM line (name and value) with its manufacturing BOM items.
    /// </summary>
    public class BOMItem : ZALDETIAArrayList
    {
        public BOMItem() { }
        public BOMItem(string name, string value) { Name = name; Value = value; }

        public string Name { get; set; }
        public string Value { get; set; }

        /// <summary>The manufacturing BOM items of this line (the list itself holds them).</summary>
        public System.Collections.IList MBOMItems
        {
            get { return this; }
        }

        public MBOMItem addMBomItem(string number, float value)
        {
            MBOMItem m = new MBOMItem(number, value);
            Add(m);
            return m;
        }
    }
}
