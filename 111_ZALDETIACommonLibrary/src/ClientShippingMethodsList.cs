/*
 * Keeps the shipping methods attached to a client address and gives them an XML form: each entry's
 * ClientShippingMethod element is inserted under a ClientShippingMethodsList root. ClientAddress
 * embeds that text inside its own ClientShippingMethods wrapper and passes the wrapper's inner XML
 * back to the string loader here. Binary handling comes from the generic base list, configured by
 * these overrides.
 */
using System;
using System.Xml;

namespace ZALDETIA.CommonLibrary
    {
    public class ClientShippingMethodsList : WELLERIABinarySerializationList<ClientShippingMethods>
    {
        const int SerializationVersion = 1;
        private const short m_iBinarySerializeVersion = (short)1;

        protected override short BinarySerializeVersion { get { return m_iBinarySerializeVersion; } }
        protected override Type ChildObjectType { get { return typeof(ClientShippingMethods); } }

        public string GetSerialization()
        {
            System.Text.StringBuilder xmlString = new System.Text.StringBuilder();

            System.Xml.XmlWriter xmlWriter = System.Xml.XmlWriter.Create(xmlString, XmlSettingHelper.GetSettings());
            xmlWriter.WriteStartElement("ClientShippingMethodsList");

            foreach (ClientShippingMethods cShipMeth in this)
            {
                xmlWriter.WriteRaw(cShipMeth.GetSerialization());
            }


            xmlWriter.WriteEndElement();
            xmlWriter.Flush();
            xmlWriter.Close();
            return (xmlString.ToString());
        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument xmlFlatPartsList = new XmlDocument();
            xmlFlatPartsList.LoadXml(sXML);

            // Each child element becomes a new ClientShippingMethods object added to this list;
            // existing entries are not removed, and an empty root adds none.
            foreach (XmlNode node in xmlFlatPartsList.DocumentElement.ChildNodes)
            {
                ClientShippingMethods cPickList = new ClientShippingMethods();
                cPickList.LoadSerialization(node);
                Add(cPickList);
            }
        }
	}
}
