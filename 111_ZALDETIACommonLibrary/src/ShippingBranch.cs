// ShippingBranch: missing from the first commit; written from its callers (QuoteSaveContainer (ClientInformationPassedToConfigurator for DiscountInfo) writes and reads it inside its
// own XML and binary forms): a branch that orders ship from (121 reads them from the ShippingBranch table).
using System;
using System.Globalization;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class ShippingBranch : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        public Guid ShippingBranchID { get; set; }
        public string Name { get; set; }

        public string GetSerialization()
        {
            var sb = new System.Text.StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("ShippingBranch");
            writer.WriteElementString("ShippingBranchID", ShippingBranchID.ToString());
            writer.WriteElementString("Name", Name ?? string.Empty);
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }

        public void LoadSerialization(XmlNode node)
        {
            XmlNode child;
            child = node.SelectSingleNode("ShippingBranchID");
            if (child != null) ShippingBranchID = new Guid(child.InnerText);
            child = node.SelectSingleNode("Name");
            if (child != null) Name = child.InnerText;
        }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(ShippingBranchID);
            writer.WriteOptimized(Name);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            ShippingBranchID = reader.ReadGuid();
            Name = reader.ReadOptimizedString();
            if (!CalledFromParent) reader.Close();
        }
    }
}
