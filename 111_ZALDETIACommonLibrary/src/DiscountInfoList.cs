// DiscountInfoList: missing from the first commit; written from its callers (QuoteSaveContainer (ClientInformationPassedToConfigurator for DiscountInfo)): the DiscountInfo records, in order.
using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public class DiscountInfoList : WELLERIABinarySerializationList<DiscountInfo>
    {
        protected override short BinarySerializeVersion { get { return 1; } }

        protected override Type ChildObjectType { get { return typeof(DiscountInfo); } }

        public string GetSerialization()
        {
            var sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("DiscountInfoList");
            foreach (DiscountInfo item in this)
                writer.WriteRaw(item.GetSerialization());
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }

        public void LoadSerialization(string xml)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            Clear();
            foreach (XmlNode child in doc.DocumentElement.ChildNodes)
            {
                DiscountInfo item = new DiscountInfo();
                item.LoadSerialization(child);
                Add(item);
            }
        }
    }
}
