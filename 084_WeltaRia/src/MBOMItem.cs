namespace WeltaRia
{
    /// <summary>
    /// A manufacturing BOM entry of a BOM item: a part number and its quantity.
    /// </summary>
    public class MBOMItem
    {
        public MBOMItem() { }
        public MBOMItem(string number, float value) { Number = number; Value = value; }

        public string Number { get; set; }
        public float Value { get; set; }
        /// <summary>The item's number, by the name the BOM output writes it under.</summary>
        public string ID { get { return Number; } set { Number = value; } }
    }
}
