// DiscountInfo: missing from the first commit; written from its callers (QuoteSaveContainer (ClientInformationPassedToConfigurator for DiscountInfo) writes and reads it inside its
// own XML and binary forms): a discount handed to the configurator with the client information (121 builds them from client and promotion discounts).
using System;
using System.Globalization;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class DiscountInfo : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        public Guid ID { get; set; }
        public string Name { get; set; }
        public float Value { get; set; }

        public string GetSerialization()
        {
            var sb = new System.Text.StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("DiscountInfo");
            writer.WriteElementString("ID", ID.ToString());
            writer.WriteElementString("Name", Name ?? string.Empty);
            writer.WriteElementString("Value", Value.ToString(CultureInfo.InvariantCulture));
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }

        public void LoadSerialization(XmlNode node)
        {
            XmlNode child;
            child = node.SelectSingleNode("ID");
            if (child != null) ID = new Guid(child.InnerText);
            child = node.SelectSingleNode("Name");
            if (child != null) Name = child.InnerText;
            child = node.SelectSingleNode("Value");
            if (child != null) Value = float.Parse(child.InnerText, CultureInfo.InvariantCulture);
        }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(ID);
            writer.WriteOptimized(Name);
            writer.Write(Value);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            ID = reader.ReadGuid();
            Name = reader.ReadOptimizedString();
            Value = reader.ReadSingle();
            if (!CalledFromParent) reader.Close();
        }
    }
}
