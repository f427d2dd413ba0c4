/*
 * Describes one order type (integer ID, display name, default flag, a HardcodedType enum value and
 * a security setting string) and converts it to and from an OrderType XML element or a binary
 * stream. Unlike the other XML loaders here, every element is optional, and an absent one leaves
 * the current value in place. The binary form writes a version and then the fields in an order
 * that LoadBinarySerialization reads back. It uses optimized writes for the ID, display name, enum
 * value and security setting.
 */
using System;
using System.IO;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class OrderType : WELLERIABinarySerialization 
    {
        private const short m_iBinarySerializeVersion = 1;

        #region Private Variables
        #region Private Names
        private int m_iID;
        /// <summary>
        /// Starts empty, so ToString returns an empty string rather than null on a new instance.
        /// </summary>
        private string m_sDisplayName = "";
        private bool m_bIsDefault;
        private OrderTypeHardcodedType m_iHardcodedType;
        private string m_sSecuritySetting;
        #endregion Private Names
        #endregion Private Variables

        #region Public Properties
        public int ID
        {
            get { return m_iID; }
            set { m_iID = value; }
        }   
        
        public string DisplayName
        {
            get { return m_sDisplayName; }
            set { m_sDisplayName = value; }
        }

        public bool IsDefault
        {
            get { return m_bIsDefault; }
            set { m_bIsDefault = value; }
        }

        public OrderTypeHardcodedType HardcodedType
        {
            get { return m_iHardcodedType; }
            set { m_iHardcodedType = value; }
        }

        public string SecuritySetting
        {
            get { return m_sSecuritySetting; }
            set { m_sSecuritySetting = value; }
        }
        #endregion Public Properties

        public override string ToString()
        {
            return m_sDisplayName;
        }

        #region Serialization
        public string GetSerialization()
        {
            StringBuilder Buffer = new StringBuilder();
            XmlWriter xmlWriter = XmlWriter.Create(Buffer, XmlSettingHelper.GetSettings());

            xmlWriter.WriteStartElement("OrderType");

            xmlWriter.WriteStartElement("ID", null);
            xmlWriter.WriteString(ID.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("DisplayName", null);
            xmlWriter.WriteString(DisplayName);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("IsDefault", null);
            xmlWriter.WriteString(IsDefault.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("HardcodedType", null);
            // Stored as its integer value; the loader casts it back without checking that a
            // matching member exists.
            xmlWriter.WriteString(((int)HardcodedType).ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("SecuritySetting");
            xmlWriter.WriteString(SecuritySetting);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteEndElement();
            xmlWriter.Flush();
            xmlWriter.Close();
            return Buffer.ToString();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement);
        }

        public void LoadSerialization(XmlNode node)
        {
            XmlNode xmlItem = node.SelectSingleNode("ID");
            int i;
            // A missing or non-numeric ID is skipped and ID keeps its value; for example, "abc"
            // leaves ID at 0 on a new instance.
            if (xmlItem != null && Int32.TryParse(xmlItem.InnerText, out i))
            {
                ID = i;
            }

            xmlItem = node.SelectSingleNode("DisplayName");
            if (xmlItem != null)
            {
                DisplayName = xmlItem.InnerText;
            }
            
            xmlItem = node.SelectSingleNode("IsDefault");
            if (xmlItem != null)
            {
                // Convert.ToBoolean accepts "True" or "False" in any letter case and throws on
                // other text.
                IsDefault = Convert.ToBoolean(xmlItem.InnerText);
            }

            xmlItem = node.SelectSingleNode("HardcodedType");
            if (xmlItem != null)
            {
                // Unlike ID, this uses Int32.Parse, which throws on non-numeric text.
                HardcodedType = (OrderTypeHardcodedType)Int32.Parse(xmlItem.InnerText);
            }

            xmlItem = node.SelectSingleNode("SecuritySetting");
            if (xmlItem != null)
            {
                SecuritySetting = xmlItem.InnerText;
            }

        }
        #endregion Serialization

        #region Binary Serialization
        protected override Byte[] GetBinarySerialization(SerializationWriter writer, Boolean CalledFromParent)
        {
            // Each WriteOptimized call is paired with the matching ReadOptimized call in the
            // loader; pairing an optimized write with a plain read would misalign every later
            // field.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(m_iID);
            writer.WriteOptimized(m_sDisplayName);
            writer.Write(IsDefault);
            writer.WriteOptimized((Int32)HardcodedType);
            writer.WriteOptimized(SecuritySetting);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, Boolean CalledFromParent)
        {
            short Version = reader.ReadOptimizedInt16();
            if (Version != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            m_iID = reader.ReadOptimizedInt32();
            m_sDisplayName = reader.ReadOptimizedString();
            IsDefault = reader.ReadBoolean();
            HardcodedType = (OrderTypeHardcodedType)reader.ReadOptimizedInt32();
            SecuritySetting = reader.ReadOptimizedString();
            // The reader is closed only when this is a top-level load.
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion Binary Serialization
    }
}
