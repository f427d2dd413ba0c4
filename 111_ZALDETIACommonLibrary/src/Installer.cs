/*
 * Holds an installer's identity and contact details and converts them to an Installer XML element
 * or a binary stream. The XML writer emits all ten fields as element text, and the node loader
 * requires all ten back. The binary writer stores a version and then the fields in a fixed order,
 * and LoadBinarySerialization reads them straight back into the fields. InstallerList builds its
 * items through the parameterless constructor and the node loader.
 */
using System;
using System.IO;
using System.Xml;
using WeltaRia.WebCommon;
using System.Text;

namespace ZALDETIA.CommonLibrary
{
    public class Installer : WELLERIABinarySerialization
    {
        #region Private Variables

        private Guid m_gID;
        private string m_sName;
        /// <summary>
        /// Compared against the first value of a binary stream on load; a different value makes
        /// LoadBinarySerialization throw.
        /// </summary>
        private short m_iBinarySerializeVersion = 1;
        /// <summary>
        /// The address and contact fields start as empty strings, so each one is non-null on a
        /// fresh instance.
        /// </summary>
        private string m_sAddress1 = "";
        private string m_sAddress2 = "";
        private string m_sCity = "";
        private string m_sState = "";
        private string m_sZip = "";
        private string m_sPhone = "";
        private string m_sFax = "";
        private string m_sEmail = "";

        #endregion Private Variables

        #region Constructors
        public Installer()
        {
            // Each instance gets a fresh GUID; the XML and binary loaders replace it with the
            // stored ID.
            m_gID = Guid.NewGuid();
            m_sName = string.Empty;
        }

        /// <summary>
        /// Keeps the given ID as is, which may be Guid.Empty.
        /// </summary>
        public Installer(Guid ID)
        {
            m_gID = ID;
            m_sName = String.Empty;
        }
        #endregion Constructors

        #region Public Properties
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

        public string Address1
        {
            get { return m_sAddress1; }
            set { m_sAddress1 = value; }
        }

        public string Address2
        {
            get { return m_sAddress2; }
            set { m_sAddress2 = value; }
        }

        public string City
        {
            get { return m_sCity; }
            set { m_sCity = value; }
        }

        public string State
        {
            get { return m_sState; }
            set { m_sState = value; }
        }

        public string Zip
        {
            get { return m_sZip; }
            set { m_sZip = value; }
        }

        public string Phone
        {
            get { return m_sPhone; }
            set { m_sPhone = value; }
        }

        public string Fax
        {
            get { return m_sFax; }
            set { m_sFax = value; }
        }

        public string Email
        {
            get { return m_sEmail; }
            set { m_sEmail = value; }
        }
        #endregion Public Properties

        #region Serialization
        public string GetSerialization()
        {
            StringBuilder Buffer = new StringBuilder();
            XmlWriter xmlWriter = XmlWriter.Create(Buffer, XmlSettingHelper.GetSettings());

            xmlWriter.WriteStartElement("Installer");

            xmlWriter.WriteStartElement("ID");
            // Guid.ToString gives the hyphenated form that the Guid constructor in the loader
            // parses back.
            xmlWriter.WriteString(ID.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("Name");
            xmlWriter.WriteString(Name);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("Address1");
            xmlWriter.WriteString(Address1);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("Address2");
            xmlWriter.WriteString(Address2);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("City");
            xmlWriter.WriteString(City);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("State");
            xmlWriter.WriteString(State);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("Zip");
            xmlWriter.WriteString(Zip);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("Phone");
            xmlWriter.WriteString(Phone);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("Fax");
            xmlWriter.WriteString(Fax);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("Email");
            xmlWriter.WriteString(Email);
            xmlWriter.WriteEndElement();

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

        protected override Byte[] GetBinarySerialization(SerializationWriter writer, Boolean CalledFromParent)
        {
            // Layout: version, ID, Name, Address1, Address2, City, State, Zip, Phone, Fax, Email.
            // LoadBinarySerialization reads the same sequence, so a field added here must go into
            // the loader at the same position.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(m_gID);
            writer.Write(m_sName);
            writer.Write(m_sAddress1);
            writer.Write(m_sAddress2);
            writer.Write(m_sCity);
            writer.Write(m_sState);
            writer.Write(m_sZip);
            writer.Write(m_sPhone);
            writer.Write(m_sFax);
            writer.Write(m_sEmail);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, Boolean CalledFromParent)
        {
            short Version = reader.ReadOptimizedInt16();
            if (Version != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            // Assigns the backing fields directly rather than going through the properties.
            m_gID = reader.ReadGuid();
            m_sName = reader.ReadString();
            m_sAddress1 = reader.ReadString();
            m_sAddress2 = reader.ReadString();
            m_sCity = reader.ReadString();
            m_sState = reader.ReadString();
            m_sZip = reader.ReadString();
            m_sPhone = reader.ReadString();
            m_sFax = reader.ReadString();
            m_sEmail = reader.ReadString();
            // The reader is closed only when this is a top-level load.
            if (!CalledFromParent)
                reader.Close();
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            // Every element is required: a missing one makes InnerText throw, and the fields
            // assigned before it keep their new values, leaving the object partly loaded.
            ID = new Guid(rootNode.SelectSingleNode("ID").InnerText);
            Name = rootNode.SelectSingleNode("Name").InnerText;
            Address1 = rootNode.SelectSingleNode("Address1").InnerText;
            Address2 = rootNode.SelectSingleNode("Address2").InnerText;
            City = rootNode.SelectSingleNode("City").InnerText;
            State = rootNode.SelectSingleNode("State").InnerText;
            Zip = rootNode.SelectSingleNode("Zip").InnerText;
            Phone = rootNode.SelectSingleNode("Phone").InnerText;
            Fax = rootNode.SelectSingleNode("Fax").InnerText;
            Email = rootNode.SelectSingleNode("Email").InnerText;
        }
        #endregion Serialization

        #region Other Overrides
        public override string ToString()
        {
            // Name is empty on a new instance, which gives an empty display string.
            return Name;
        }
        #endregion Other Overrides
    }
}
