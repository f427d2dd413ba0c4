// ItemStatusList, AItemStatus, BaseItemStatus, used by 078 (QuoteResponse, QuoteResponseBaseData): the status entries a
// supplier sends back for an order, as an "ItemStatusList" XML document; each entry has a type (ItemStatusTypes), the
// group (tab) it shows under, and for the Base type a name and a value.
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public abstract class AItemStatus
    {
        public abstract ItemStatusTypes ItemStatusType { get; }
        public string GroupName { get; set; }

        internal abstract void WriteValues(XmlWriter writer);
        internal abstract void ReadValues(XmlNode node);
    }

    public class BaseItemStatus : AItemStatus
    {
        public override ItemStatusTypes ItemStatusType { get { return ItemStatusTypes.Base; } }
        public string Name { get; set; }
        public string Value { get; set; }

        internal override void WriteValues(XmlWriter writer)
        {
            writer.WriteElementString("Name", Name ?? string.Empty);
            writer.WriteElementString("Value", Value ?? string.Empty);
        }

        internal override void ReadValues(XmlNode node)
        {
            Name = node.SelectSingleNode("Name")?.InnerText;
            Value = node.SelectSingleNode("Value")?.InnerText;
        }
    }

    public class ItemStatusList : List<AItemStatus>
    {
        public string GetSerialization()
        {
            var sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("ItemStatusList");
            foreach (AItemStatus item in this)
            {
                writer.WriteStartElement("ItemStatus");
                writer.WriteAttributeString("Type", item.ItemStatusType.ToString());
                writer.WriteElementString("GroupName", item.GroupName ?? string.Empty);
                item.WriteValues(writer);
                writer.WriteEndElement();
            }
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }

        /// <summary>
        /// Replaces the entries with those of the document; an entry of a type this list doesn't know is skipped.
        /// </summary>
        public void LoadSerialization(string xml)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            Clear();
            foreach (XmlNode child in doc.DocumentElement.SelectNodes("ItemStatus"))
            {
                AItemStatus item = null;
                if (child.Attributes["Type"]?.Value == ItemStatusTypes.Base.ToString())
                    item = new BaseItemStatus();
                if (item == null)
                    continue;
                item.GroupName = child.SelectSingleNode("GroupName")?.InnerText;
                item.ReadValues(child);
                Add(item);
            }
        }
    }
}
