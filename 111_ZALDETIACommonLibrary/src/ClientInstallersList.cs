/*
 * Ordered list of ClientInstallers that serializes to a ClientsToInstallers XML element holding
 * each item's own XML, and loads back by building one item per child node. The string loader
 * parses the text and passes the root to the node loader. Binary serialization comes from the base
 * list class, which reads the version and item type supplied here.
 */
using System;
using System.IO;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class ClientInstallersList : WELLERIABinarySerializationList<ClientInstallers>
    {
        private const short m_iBinarySerializeVersion = 1;
        #region Serialization

        public string GetSerialization()
        {
            StringBuilder Buffer = new StringBuilder();
            XmlWriter xmlWriter = XmlWriter.Create(Buffer, XmlSettingHelper.GetSettings());

            xmlWriter.WriteStartElement("ClientsToInstallers");

            for(int itemID = 0;itemID<Count;itemID++)
            {
                ClientInstallers clientinstaller = this[itemID];
                // Each item's XML text is inserted raw in list order, so load order matches save
                // order.
                xmlWriter.WriteRaw(clientinstaller.GetSerialization());
            }

            xmlWriter.WriteEndElement();
            xmlWriter.Flush();
            xmlWriter.Close();
            return Buffer.ToString();
        }

        public void LoadSerialization(string serializedData)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serializedData);
            XmlNode rootNode = doc.DocumentElement;

            LoadSerialization(rootNode);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            // Appends to the current contents. Every child node, whatever its name, is parsed as a
            // ClientInstallers, so a child lacking InstallerID or ClientID throws and stops the
            // loop with the earlier items already added.
            for (int itemID = 0; itemID < rootNode.ChildNodes.Count; itemID++)
            {
                XmlNode clientInstallerNode = rootNode.ChildNodes[itemID];
                ClientInstallers clientinstaller = new ClientInstallers();               
                clientinstaller.LoadSerialization(clientInstallerNode);
                Add(clientinstaller);
            }
        }
        #endregion Serialization

        #region Binary Serialization
        protected override short BinarySerializeVersion
        {
            get
            {
                return m_iBinarySerializeVersion;
            }
        }
        protected override System.Type ChildObjectType
        {
            get
            {
                return typeof(ClientInstallers);
            }
        }  
        #endregion Binary Serialization
    }
}
