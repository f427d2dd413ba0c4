// WorkflowGroup, used by 106's cache of the WorkflowGroups table.
namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// One workflow group row. Name, SecuritySetting and Description start as empty strings, so
    /// they are not null unless a caller sets them so.
    /// </summary>
    public class WorkflowGroup
    {
        public int GroupID { get; set; }
        public string Name { get; set; } = string.Empty;
        public string SecuritySetting { get; set; } = string.Empty;
        public int ColorInteger { get; set; }
        public string Description { get; set; } = string.Empty;

        public string GetSerialization()
        {
            return WeltaRia.WebCommon.XmlPropertySerialization.GetSerialization(this);
        }

        public void LoadSerialization(string xml)
        {
            WeltaRia.WebCommon.XmlPropertySerialization.LoadInto(xml, this);
        }
        /// <summary>
        /// Converts the whole object in one call to XmlPropertySerialization;
        /// LoadBinarySerialization below is its counterpart.
        /// </summary>
        public byte[] GetBinarySerialization() { return WeltaRia.WebCommon.XmlPropertySerialization.GetBinarySerialization(this); }
        /// <summary>
        /// Reads the bytes as UTF-8 text and loads that text with the same LoadInto call as
        /// LoadSerialization.
        /// </summary>
        public void LoadBinarySerialization(byte[] data) { WeltaRia.WebCommon.XmlPropertySerialization.LoadInto(System.Text.Encoding.UTF8.GetString(data), this); }
        /// <summary>
        /// Kept apart from ColorInteger: nothing in this class converts one into the other.
        /// </summary>
        public System.Drawing.Color Color { get; set; }
    }
}
