// DiscountInfoList, used by QuoteSaveContainer (ClientInformationPassedToConfigurator for DiscountInfo): the DiscountInfo records, in order, as a clsNamefValueList.
using System;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public class DiscountInfoList : NameValue.clsNamefValueList
    {
        public new DiscountInfo this[int index]
        {
            get { return (DiscountInfo)base[index]; }
            set { base[index] = value; }
        }

        protected override Type ChildObjectType { get { return typeof(DiscountInfo); } }

        /// <summary>
        /// Declared with new, so this hides the base LoadSerialization: a call made through a
        /// clsNamefValueList reference runs the base version, not this one.
        /// </summary>
        public new void LoadSerialization(string xml)
        {
            XmlDocument doc = new XmlDocument();
            // LoadXml throws on malformed XML before Clear runs, so the list keeps its old items
            // in that case.
            doc.LoadXml(xml);
            Clear();
            // Each child of the root element becomes one DiscountInfo, in document order; a root
            // with no children leaves the list empty.
            foreach (XmlNode child in doc.DocumentElement.ChildNodes)
            {
                DiscountInfo item = new DiscountInfo();
                item.LoadSerialization(child);
                Add(item);
            }
        }
    }
}
