// PayTermsList, used by QuoteSaveContainer (ClientInformationPassedToConfigurator for DiscountInfo): the PayTerms records, in order.
using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public class PayTermsList : WELLERIABinarySerializationList<PayTerms>
    {
        /// <summary>
        /// This is the list's own binary version, separate from the version each PayTerms item
        /// writes.
        /// </summary>
        protected override short BinarySerializeVersion { get { return 1; } }

        protected override Type ChildObjectType { get { return typeof(PayTerms); } }

        public string GetSerialization()
        {
            var sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("PayTermsList");
            foreach (PayTerms item in this)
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
            // LoadXml runs first, so malformed XML throws before the list is cleared; a successful
            // load replaces the contents, with one item per child node, in document order.
            Clear();
            foreach (XmlNode child in doc.DocumentElement.ChildNodes)
            {
                PayTerms item = new PayTerms();
                item.LoadSerialization(child);
                Add(item);
            }
        }
    }
}
