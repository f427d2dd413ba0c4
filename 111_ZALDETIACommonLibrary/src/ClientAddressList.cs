/*
 * Keeps a list of ClientAddress objects and gives it an XML form: each address's own
 * ClientShipping document is inserted under a ClientAddressList root, and loading rebuilds one
 * address per child element. Binary handling is left to the generic base list, which these
 * overrides supply with a version number and the child type.
 */
using System;
using System.Xml;

namespace ZALDETIA.CommonLibrary
    {
    public class ClientAddressList : WELLERIABinarySerializationList<ClientAddress>
    {
        const int SerializationVersion = 1;
        private const short m_iBinarySerializeVersion = (short)1;

        protected override short BinarySerializeVersion { get { return m_iBinarySerializeVersion; } }
        protected override Type ChildObjectType { get { return typeof(ClientAddress); } }
        public string GetSerialization()
            {
            System.Text.StringBuilder xmlString = new System.Text.StringBuilder();

            System.Xml.XmlWriter xmlWriter = System.Xml.XmlWriter.Create(xmlString, XmlSettingHelper.GetSettings());
            xmlWriter.WriteStartElement("ClientAddressList");
		foreach(ClientAddress cClientShipping in this)
            {
                xmlWriter.WriteRaw(cClientShipping.GetSerialization());
            }


            xmlWriter.WriteEndElement();
            xmlWriter.Flush();
            xmlWriter.Close();
            return(xmlString.ToString());
            }

        public void LoadSerialization(string sXML)
        {
            XmlDocument xmlFlatPartsList = new XmlDocument();
            xmlFlatPartsList.LoadXml(sXML);

            // Each child element of the root becomes a new ClientAddress loaded through the node
            // overload; nothing clears the list first, and a root with no children adds nothing.
            foreach (XmlNode node in xmlFlatPartsList.DocumentElement.ChildNodes)
            {
                ClientAddress cPickList = new ClientAddress();
                cPickList.LoadSerialization(node);
        	    Add(cPickList);
            }
        }


	}

    
}
