using System;
using System.Globalization;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary.PKConformanceRules
{
    /// <summary>
    /// The parameters of one conformance rule, looked up by name.
    /// </summary>
    public class PKConformanceRuleParameterList : WELLERIABinarySerializationList<PKConformanceRuleParameter>
    {
        private const short m_iBinarySerializeVersion = 1;

        protected override Int16 BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(PKConformanceRuleParameter); }
        }

        /// <summary>
        /// One PKConformanceRuleParameterList element holding a PKConformanceRuleParameter element per item.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
            {
                writer.WriteStartElement("PKConformanceRuleParameterList");
                foreach (PKConformanceRuleParameter parameter in this)
                    parameter.WriteSerialization(writer);
                writer.WriteEndElement();
            }
            return sb.ToString();
        }

        /// <summary>
        /// False when no parameter has this name.
        /// </summary>
        public bool TryGetValue(string name, out string value)
        {
            PKConformanceRuleParameter parameter = this.Find(p => p.Name == name);
            value = parameter == null ? null : parameter.Value;
            return parameter != null;
        }

        /// <summary>
        /// False when no parameter has this name or its value is not a number.
        /// </summary>
        public bool TryGetValue(string name, out decimal value)
        {
            string text;
            value = 0;
            return TryGetValue(name, out text) && decimal.TryParse(text, NumberStyles.Number, CultureInfo.InvariantCulture, out value);
        }
    }
}
