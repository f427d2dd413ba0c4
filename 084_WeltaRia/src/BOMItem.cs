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

        public MBOMItem addMBomItem(string number, float value)
        {
            MBOMItem m = new MBOMItem(number, value);
            Add(m);
            return m;
        }
    }
}
