/*
 * Collection of ShippingZone objects that writes itself as a shippingzones root element wrapping
 * each zone's own XML, and rebuilds itself by creating one ShippingZone per child node of that
 * root. Binary serialization comes from the generic base list, which the two overrides at the end
 * configure.
 */
using WeltaRia.WebCommon;
using System;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    public class ShippingZoneList : WELLERIABinarySerializationList<ShippingZone>
    {
        private const short m_iBinarySerializeVersion = 1;

        public string GetSerialization()
        {
            var data = new System.Text.StringBuilder();
            using (XmlWriter xmlWriter = XmlWriter.Create(data, XmlSettingHelper.GetSettings()))
            {
                xmlWriter.WriteStartElement("shippingzones");

                for (int i = 0; i < this.Count; i++)
                {
                    var item = this[i];
                    // Each zone's string is inserted unescaped, so the result is well-formed only
                    // while that string is a single element fragment.
                    xmlWriter.WriteRaw(item.GetSerialization());
                }

                xmlWriter.WriteEndElement();
                xmlWriter.Flush();
                xmlWriter.Close();

            }

            return data.ToString();
        }

        public void LoadSerialization(string serializedData)
        {
            var doc = new XmlDocument();
            doc.LoadXml(serializedData);
            XmlNode rootNode = doc.DocumentElement;

            LoadSerialization(rootNode);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            // Loading replaces the contents rather than appending, and every child node of the
            // root is passed to ShippingZone.LoadSerialization as a zone.
            Clear();

            // for each shipping zone make a list item
            for (int i = 0; i < rootNode.ChildNodes.Count; i++)
            {
                XmlNode curCustomer = rootNode.ChildNodes[i];
                var obj = new ShippingZone();
                obj.LoadSerialization(curCustomer);
                Add(obj);
            }
        }

        /// <summary>
        /// Version stamp and element type handed to the base list class for its binary
        /// serialization.
        /// </summary>
        protected override short BinarySerializeVersion => m_iBinarySerializeVersion;
        protected override Type ChildObjectType => typeof(ShippingZone);
    }
}
