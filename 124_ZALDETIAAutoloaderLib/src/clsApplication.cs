/*
 * Describes one installable application by Guid, names, base path, manifest file and an all-users
 * flag, and converts it to and from an application XML element. GetSerialization writes each field
 * as a child element whose value sits in a Value attribute, plus a Version attribute on the root.
 * LoadSerialization finds each child by name and reads its first attribute. ApplicationList calls
 * the node overload for each of its child elements.
 */
using System;
using System.Text;

using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
    public class clsApplication
    {
        /// <summary>
        /// Written as the Version attribute of each application element; loading does not read it
        /// back.
        /// </summary>
        private const int SerializationVersion = 1;

        private Guid m_gID;
        private string m_sName;
        private string m_sInstallName;
        private string m_sBasePath;
        private string m_sManifestFile;
        private bool m_bAllUsers;

        /// <summary>
        /// All strings start empty and the ID starts as Guid.Empty, so a new instance serializes
        /// without null values.
        /// </summary>
        public clsApplication()
        {
            m_gID = Guid.Empty;
            m_sName = "";
            m_sBasePath = "";
            m_sInstallName = "";
            m_sManifestFile = "";
            m_bAllUsers = false;
        }

        public Guid ID
        {
            get { return m_gID; }
            set { m_gID = value; }
        }

        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }

        public string BasePath
        {
            get { return m_sBasePath; }
            set { m_sBasePath = value; }
        }

        public string InstallName
        {
            get { return m_sInstallName; }
            set { m_sInstallName = value; }
        }

        public string ManifestFile
        {
            get { return m_sManifestFile; }
            set { m_sManifestFile = value; }
        }

        public bool AllUsers
        {
            get { return m_bAllUsers; }
            set { m_bAllUsers = value; }
        }

        public string GetSerialization()
        {
            StringBuilder sw = new StringBuilder();
            XmlWriterSettings xmlWriterSettings = new XmlWriterSettings();
            xmlWriterSettings.Indent = true;
            xmlWriterSettings.OmitXmlDeclaration = true; // write XML w/o preceding <?xml version="1.0" encoding="utf-8" ?> tag

            System.Xml.XmlWriter writer = XmlWriter.Create(sw, xmlWriterSettings);
            writer.WriteStartElement("application");

            //XML version attribute (for forwards compatiblility)
            writer.WriteAttributeString("Version", SerializationVersion.ToString());

            writer.WriteStartElement("id");
            writer.WriteAttributeString("Value", m_gID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("name");
            writer.WriteAttributeString("Value", m_sName);
            writer.WriteEndElement();

            writer.WriteStartElement("installname");
            writer.WriteAttributeString("Value", m_sInstallName);
            writer.WriteEndElement();

            writer.WriteStartElement("basepath");
            writer.WriteAttributeString("Value", m_sBasePath);
            writer.WriteEndElement();

            writer.WriteStartElement("manifestfile");
            writer.WriteAttributeString("Value", m_sManifestFile);
            writer.WriteEndElement();

            writer.WriteStartElement("allusers");
            // bool.ToString writes True or False, which Convert.ToBoolean reads back on load.
            writer.WriteAttributeString("Value", m_bAllUsers.ToString());
            writer.WriteEndElement();

            writer.WriteEndElement();

            writer.Flush();
            writer.Close();

            return sw.ToString();
        }

        /// <summary>
        /// The root element of the string must be the application element itself; LoadXml throws
        /// XmlException on malformed text.
        /// </summary>
        public void LoadSerilization(string serializedData)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serializedData);

            XmlNode node = doc.DocumentElement;
            LoadSerialization(node);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            // Every child element is required: a missing one leaves temp null and GetAttrValue
            // throws NullReferenceException. The id text must be in a Guid format, or the
            // constructor throws FormatException.
            XmlNode temp = rootNode.SelectSingleNode("id");
            m_gID = new Guid(GetAttrValue(temp, 0));

            temp = rootNode.SelectSingleNode("name");
            m_sName = GetAttrValue(temp, 0);

            temp = rootNode.SelectSingleNode("installname");
            m_sInstallName = GetAttrValue(temp, 0);

            temp = rootNode.SelectSingleNode("basepath");
            m_sBasePath = GetAttrValue(temp, 0);

            temp = rootNode.SelectSingleNode("manifestfile");
            m_sManifestFile = GetAttrValue(temp, 0);

            temp = rootNode.SelectSingleNode("allusers");
            // Convert.ToBoolean accepts True or False in any letter case and throws
            // FormatException on any other text.
            m_bAllUsers = Convert.ToBoolean(GetAttrValue(temp, 0));
        }

        /// <summary>
        /// Reads the attribute at index Count, which is 0 at every call site, so Value must be the
        /// element's first attribute. An element without attributes makes Item return null, and the
        /// Value access then throws.
        /// </summary>
        private string GetAttrValue(XmlNode node, int Count)
        {
            return node.Attributes.Item(Count).Value;
        }
    }
}
