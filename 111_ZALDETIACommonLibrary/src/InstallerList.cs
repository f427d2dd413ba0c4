/*
 * Ordered list of Installer objects that writes an Installers XML element wrapping each item's own
 * XML, and rebuilds items from the child nodes of such an element. Binary serialization is left to
 * the base list class, which reads the version and item type supplied here.
 */
using System;
using System.IO;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class InstallerList : WELLERIABinarySerializationList<Installer>
    {
        private const short m_iBinarySerializeVersion = 1;

        #region Constructors

        /// <summary>
        /// Starts empty; items come from Add or from one of the loaders.
        /// </summary>
        public InstallerList()
        {

        }

        #endregion Constructors
        #region member variable properties

        protected override System.Type ChildObjectType
        {
            get
            {
                return typeof(Installer);
            }
        }
        #endregion member variable properties

        #region Serialization

        public string GetSerialization()
        {
            StringBuilder Buffer = new StringBuilder();
            XmlWriter xmlWriter = XmlWriter.Create(Buffer, XmlSettingHelper.GetSettings());

            xmlWriter.WriteStartElement("Installers");

            for (int itemID = 0; itemID < this.Count; itemID++)
            {
                Installer installer = this[itemID];
                // Raw insertion keeps each Installer element exactly as written, and the output
                // follows list order.
                xmlWriter.WriteRaw(installer.GetSerialization());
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
            // The text is parsed first, so malformed XML throws before the list changes.
            LoadSerialization(rootNode);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            // Appends without clearing. Each child gets a new Installer whose random ID is then
            // overwritten by the stored one, and a child missing any field throws after the
            // earlier items have been added.
            for (int itemID = 0; itemID < rootNode.ChildNodes.Count; itemID++)
            {
                XmlNode installerNode = rootNode.ChildNodes[itemID];
                Installer installer = new Installer();
                installer.LoadSerialization(installerNode);
                this.Add(installer);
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
        #endregion Binary Serialization
    }
}
