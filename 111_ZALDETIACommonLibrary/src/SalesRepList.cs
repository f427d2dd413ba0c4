// SalesRepList, used by QuoteSaveContainer (ClientInformationPassedToConfigurator for DiscountInfo): the SalesRep records, in order.
using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// An ordered list of SalesRep with a binary form from the base list class and an XML form
    /// built from each rep's own XML.
    /// </summary>
    public class SalesRepList : WELLERIABinarySerializationList<SalesRep>
    {
        /// <summary>
        /// This is the version of the list's own binary form, separate from the version each
        /// SalesRep writes for itself.
        /// </summary>
        protected override short BinarySerializeVersion { get { return 1; } }

        protected override Type ChildObjectType { get { return typeof(SalesRep); } }

        public string GetSerialization()
        {
            var sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("SalesRepList");
            foreach (SalesRep item in this)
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
            // Clear runs only after LoadXml has parsed, so bad XML throws and leaves the list's
            // current items in place.
            Clear();
            // Each child of the root element becomes a new SalesRep, added in document order.
            foreach (XmlNode child in doc.DocumentElement.ChildNodes)
            {
                SalesRep item = new SalesRep();
                item.LoadSerialization(child);
                Add(item);
            }
        }
    }
}
