/*
 * Describes one installable application by ID, name, install name, base path, manifest file and an
 * all-users flag, and converts it to and from XML. GetSerialization writes an application element
 * with a Version attribute and one child per value, storing each value in that child's Value
 * attribute. LoadSerilization parses a string and passes its root to LoadSerialization, which
 * ApplicationList also calls directly for each child. That method reads back the first attribute
 * of each child through GetAttrValue and does not check the Version attribute.
 */
using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
    public class clsApplication
    {
        private System.Guid m_gID;
        private string m_sName;
        private string m_sInstallName;
        private string m_sBasePath;
        private string m_sManifestFile;
        private bool m_bAllUsers;

        const int SerializationVersion = 1;

        /// <summary>
        /// Strings start empty rather than null and the ID starts as Guid.Empty, so a fresh object
        /// serializes with every attribute present.
        /// </summary>
        public clsApplication()
        {
            m_gID = System.Guid.Empty;
            m_sName = "";
            m_sBasePath="";
            m_sInstallName="";
            m_sManifestFile="";
            m_bAllUsers=false;
        }


        #region properties
        public System.Guid ID
        {
            get
            {
                return m_gID;
            }
            set
            {
                m_gID = value;
            }
        }

        public string Name
        {
            get
            {
                return m_sName;
            }
            set
            {
                m_sName = value;
            }
        }

        public string BasePath
        {
            get
            {
                return m_sBasePath;
            }
            set
            {
                m_sBasePath = value;
            }
        }

        public string InstallName
        {
            get
            {
                return m_sInstallName;
            }
            set
            {
                m_sInstallName = value;
            }
        }

        public string ManifestFile
        {
            get
            {
                return m_sManifestFile;
            }
            set
            {
                m_sManifestFile = value;
            }
        }

        public bool AllUsers
        {
            get
            {
                return m_bAllUsers;
            }
            set
            {
                m_bAllUsers = value;
            }
        }
        #endregion

        public String GetSerialization()
        {
            // Create a String Builder to store Serialized string
            StringBuilder sb = new StringBuilder();

            // Create settings Object
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;

            // Create an XmlTextWriter Object to Write Serialize string
            XmlWriter xWriter = XmlWriter.Create(sb, settings);

            // Start Root Element
            xWriter.WriteStartElement("application");
            // Written from SerializationVersion (1); LoadSerialization never reads it back.
            xWriter.WriteAttributeString("Version", SerializationVersion.ToString());

            //ID
            xWriter.WriteStartElement("id");
            xWriter.WriteAttributeString("Value", m_gID.ToString());
            xWriter.WriteEndElement();

            xWriter.WriteStartElement("name");
            xWriter.WriteAttributeString("Value", m_sName);
            xWriter.WriteEndElement();

            xWriter.WriteStartElement("installname");
            xWriter.WriteAttributeString("Value", m_sInstallName);
            xWriter.WriteEndElement();

            xWriter.WriteStartElement("basepath");
            xWriter.WriteAttributeString("Value", m_sBasePath);
            xWriter.WriteEndElement();

            xWriter.WriteStartElement("manifestfile");
            xWriter.WriteAttributeString("Value", m_sManifestFile);
            xWriter.WriteEndElement();

            xWriter.WriteStartElement("allusers");
            // bool.ToString gives "True" or "False", which Convert.ToBoolean accepts on load.
            xWriter.WriteAttributeString("Value", m_bAllUsers.ToString());
            xWriter.WriteEndElement();

            // End Root Element
            xWriter.WriteEndElement();

            // Flush the Writer
            xWriter.Flush();

            // Close the writer
            xWriter.Close();
            xWriter = null;

            return sb.ToString();
        }

        public void LoadSerilization(string serializedData)
        {
            XmlDocument oDoc = new XmlDocument();
            oDoc.LoadXml(serializedData);
            XmlNode RootNode = oDoc.DocumentElement;
            LoadSerialization(RootNode);

        }

        /// <summary>
        /// Each of the six child elements must exist, or GetAttrValue is called with null and
        /// throws. The id value must be in a format the Guid constructor accepts, such as the
        /// default form ToString writes. The allusers value must be text Convert.ToBoolean
        /// understands, or it throws FormatException.
        /// </summary>
        public void LoadSerialization(System.Xml.XmlNode rootNode)
        {
            XmlNode xmlNode = rootNode.SelectSingleNode("id");
            m_gID = new System.Guid(GetAttrValue(xmlNode, 0));
            
            xmlNode = rootNode.SelectSingleNode("name");
            m_sName = GetAttrValue(xmlNode, 0);

            xmlNode = rootNode.SelectSingleNode("installname");
            m_sInstallName = GetAttrValue(xmlNode, 0);

            xmlNode = rootNode.SelectSingleNode("basepath");
            m_sBasePath = GetAttrValue(xmlNode, 0);

            xmlNode = rootNode.SelectSingleNode("manifestfile");
            m_sManifestFile = GetAttrValue(xmlNode, 0);

            xmlNode = rootNode.SelectSingleNode("allusers");
            m_bAllUsers = System.Convert.ToBoolean(GetAttrValue(xmlNode, 0));


        }

        /// <summary>
        /// Reads the attribute at the given position, not by name. Every caller passes 0, which
        /// works because each child written by GetSerialization carries only its Value attribute. A
        /// node with no attributes makes Item return null, and the Value read then throws.
        /// </summary>
        private string GetAttrValue(XmlNode node, int Count)
        {
            XmlNamedNodeMap nodeMap = node.Attributes;
            return (nodeMap.Item(Count).Value);
        }
    }
}
