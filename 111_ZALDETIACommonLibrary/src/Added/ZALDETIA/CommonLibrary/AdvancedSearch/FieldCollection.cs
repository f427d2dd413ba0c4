// FieldCollection: missing from the first commit; written from its callers (072's DoAdvanceSearchBinary2 sends the
// search criteria as XML, or its bytes to binary-capable servers).
using System.Collections.Generic;
using System.Text;

namespace ZALDETIA.CommonLibrary.AdvancedSearch
{
    public class FieldCollection
    {
        /// <summary>
        /// Each searched field's name and the value looked for.
        /// </summary>
        public List<Field> Fields { get; set; } = new List<Field>();

        public string GetSerialization()
        {
            return WeltaRia.WebCommon.XmlPropertySerialization.GetSerialization(this);
        }

        public byte[] GetBinarySerialization()
        {
            return Encoding.UTF8.GetBytes(GetSerialization());
        }

        public class Field
        {
            public string Name { get; set; }
            public string Value { get; set; }
        }
    }
}
