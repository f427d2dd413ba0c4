/*
 * Holds CustomerPriceItem objects and converts the list to and from two forms. The binary form is
 * an item count followed by each item's own binary data. The XML form is a CustomerPriceItemList
 * root holding one element per item. Loading in either form appends to whatever the list already
 * contains. Clone builds a new list from each item's Clone result rather than sharing the items
 * themselves.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Linq;
using System.Text;
using System.IO;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public class CustomerPriceItemList : WELLERIABinarySerializationList<CustomerPriceItem>
    {
        /// <summary>
        /// Neither binary method below writes or checks this value. It reaches the base class only
        /// through BinarySerializeVersion.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        public CustomerPriceItemList()
        {

        }

        public CustomerPriceItemList(int capacity)
            : base(capacity)
        {

        }

        public CustomerPriceItemList(IEnumerable<CustomerPriceItem> list)
            : base(list)
        {

        }
        public CustomerPriceItemList Clone()
        {
            CustomerPriceItemList list = new CustomerPriceItemList();
            foreach (CustomerPriceItem item in this)
            {
                // Adds the copy returned by the item's Clone, not the original reference.
                list.Add(item.Clone());
            }
            return list;
        }

        protected override void LoadBinarySerialization(ParadigmPlus.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            // The count must be the first value in the stream, matching the WriteOptimized call in
            // GetBinarySerialization. A count of zero reads no items.
            int iCount = reader.ReadOptimizedInt32();
            for (int i = 0; i < iCount; i++)
            {
                CustomerPriceItem priceItem = new CustomerPriceItem();
                priceItem.LoadBinarySerialization(reader);
                this.Add(priceItem);
            }

            // The reader is closed only at the top level; when a parent is reading, the stream
            // stays open so the parent can go on reading after this list.
            if (!CalledFromParent)
                reader.Close();
        }
        protected override byte[] GetBinarySerialization(ParadigmPlus.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            // The count is written before the items so LoadBinarySerialization knows how many
            // items to read back.
            writer.WriteOptimized(this.Count);
            foreach (CustomerPriceItem item in this)
            {
                item.GetBinarySerialization(writer);
            }
            return ParadigmPlus.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }
        protected override Type ChildObjectType
        {
            get { return typeof(CustomerPriceItem); }
        }

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
            {
                writer.WriteStartElement("CustomerPriceItemList");
                foreach (CustomerPriceItem item in this)
                {
                    item.GetSerialization(writer);
                }
                writer.WriteEndElement();
                writer.Flush();
            }
            return sb.ToString();
        }
        /// <summary>
        /// The root element's name is not checked. Every child node of the root is passed to a new
        /// item's LoadSerialization and appended.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument xdoc = new XmlDocument();
            xdoc.LoadXml(sXML);
            foreach (XmlNode node in xdoc.DocumentElement.ChildNodes)
            {
                CustomerPriceItem item = new CustomerPriceItem();
                item.LoadSerialization(node);
                this.Add(item);
            }
        }

    }
}
