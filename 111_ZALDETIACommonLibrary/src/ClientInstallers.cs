/*
 * Represents one link between an installer and a client, carrying three charge amounts, an
 * installation line type and a display-only installer name, and converts it to XML or to a binary
 * stream. The XML form, rooted at ClientsToInstaller, writes charges with the invariant culture.
 * The loader parses them with the invariant culture too, unless the root element carries a
 * CultureInfo attribute naming another culture. The two IDs are required on load; every other
 * element is optional and left unchanged when absent. The binary form writes a version and then
 * the fields in an order the loader mirrors, and InstallerName takes part in neither form.
 */
using System;
using System.IO;
using System.Text;
using System.Xml;
using System.Globalization;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class ClientInstallers : WELLERIABinarySerialization
    {
        #region Private Variables
        /// <summary>
        /// Must match the leading value of any binary stream being loaded, or
        /// LoadBinarySerialization throws.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        private Guid m_gInstallerID;
        private Guid m_gClientID;
        private double m_dCharge;
        private double m_dCustomerCharge;
        private double m_dManufacturerCharge;
        #endregion Private Variables

        #region Public Properties
        public Guid InstallerID
        {
            get
            {
                return m_gInstallerID;
            }
            set
            {
                m_gInstallerID = value;
            }
        }

        public Guid ClientID
        {
            get
            {
                return m_gClientID;
            }
            set
            {
                m_gClientID = value;
            }
        }

        public double Charge
        {
            get
            {
                return m_dCharge;
            }
            set
            {
                m_dCharge = value;
            }
        }

        public double CustomerCharge
        {
            get
            {
                return m_dCustomerCharge;
            }
            set
            {
                m_dCustomerCharge = value;
            }
        }

        public double ManufacturerCharge
        {
            get
            {
                return m_dManufacturerCharge;
            }
            set
            {
                m_dManufacturerCharge = value;
            }
        }

        /// <summary>
        /// Both forms store this as its integer value, so renumbering enum members changes what
        /// stored data means.
        /// </summary>
        public InstallationLineType InstallerType { get; set; }
        #endregion Public Properties

        #region Serialization
        public string GetSerialization()
        {
            StringBuilder Buffer = new StringBuilder();
            XmlWriter xmlWriter = XmlWriter.Create(Buffer, XmlSettingHelper.GetSettings());

            xmlWriter.WriteStartElement("ClientsToInstaller");

            xmlWriter.WriteStartElement("InstallerID");
            xmlWriter.WriteString(InstallerID.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("ClientID");
            xmlWriter.WriteString(ClientID.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("Charge");
            // The invariant culture keeps "." as the decimal separator whatever the server
            // culture, so 12.5 is always written as "12.5".
            xmlWriter.WriteString(Charge.ToString(CultureInfo.InvariantCulture));
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("CustomerCharge");
            xmlWriter.WriteString(CustomerCharge.ToString(CultureInfo.InvariantCulture));
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("ManufacturerCharge");
            xmlWriter.WriteString(ManufacturerCharge.ToString(CultureInfo.InvariantCulture));
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("InstallerType");
            xmlWriter.WriteString(((int)InstallerType).ToString());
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

        public void LoadSerialization(XmlNode rootNode)
        {
            XmlNode node;
            IFormatProvider provider = CultureInfo.InvariantCulture;
            // An optional CultureInfo attribute on the root overrides the parse culture; with
            // "de-DE", for example, a Charge of "12,5" reads as 12.5. The true argument lets user
            // overrides of that culture's settings apply.
            if ((rootNode.Attributes != null) && ((node = rootNode.Attributes.GetNamedItem("CultureInfo")) != null))
            {
                provider = new CultureInfo(node.Value, true);
            }

            // InstallerID and ClientID are required: a missing element throws on InnerText, and a
            // malformed GUID throws in the Guid constructor.
            InstallerID = new Guid(rootNode.SelectSingleNode("InstallerID").InnerText);
            ClientID = new Guid(rootNode.SelectSingleNode("ClientID").InnerText);
            node = rootNode.SelectSingleNode("Charge");
            if (node != null)
            {
                Charge = Convert.ToDouble(node.InnerText, provider);
            }
            node = rootNode.SelectSingleNode("CustomerCharge");
            if (node != null)
            {
                CustomerCharge = Convert.ToDouble(node.InnerText, provider);
            }
            node = rootNode.SelectSingleNode("ManufacturerCharge");
            if (node != null)
            {
                ManufacturerCharge = Convert.ToDouble(node.InnerText, provider);
            }
            node = rootNode.SelectSingleNode("InstallerType");
            if (node != null)
            {
                // The cast accepts any integer, including values that name no InstallationLineType
                // member.
                InstallerType = (InstallationLineType)Int32.Parse(node.InnerText);
            }
        }
        #endregion Serialization

        #region Binary Serialization
        protected override Byte[] GetBinarySerialization(SerializationWriter writer, Boolean CalledFromParent)
        {
            // Binary layout: version, Charge, ClientID, CustomerCharge, InstallerID,
            // ManufacturerCharge, then InstallerType as an int. LoadBinarySerialization reads this
            // exact sequence, so the two methods change together.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(Charge);
            writer.Write(ClientID);
            writer.Write(CustomerCharge);
            writer.Write(InstallerID);
            writer.Write(ManufacturerCharge);
            writer.Write((int)InstallerType);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, Boolean CalledFromParent)
        {
            short Version = reader.ReadOptimizedInt16();
            if (Version != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            Charge = reader.ReadDouble();
            ClientID = reader.ReadGuid();
            CustomerCharge = reader.ReadDouble();
            InstallerID = reader.ReadGuid();
            ManufacturerCharge = reader.ReadDouble();
            InstallerType = (InstallationLineType)reader.ReadInt32();
            // The reader is closed only when this is a top-level load.
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion Binary Serialization

        #region Other Overrides
        public override string ToString()
        {
            // Formats with the current culture, unlike the XML form; charges of 12.5 and 3 give
            // "12.5 - 3" under a culture that uses "." as the decimal separator.
            return Charge.ToString() + " - " + CustomerCharge.ToString();
        }
        #endregion Other Overrides
        /// <summary>
        /// Neither serialization writes this, so it is null after any load.
        /// </summary>
        public string InstallerName { get; set; }
    }
}
