/*
 * Holds one business segment record (integer ID, name, code, default flag and security setting
 * string) and converts it to and from two forms: an XML fragment rooted at BusinessSegment, and a
 * binary stream through the WELLERIABinarySerialization overrides. The XML path writes every field
 * as element text. On load, ID, Name and Code are required, while IsDefault and SecuritySetting
 * are optional. The binary path writes a version number first and then the fields in a fixed
 * order, and the loader reads them back in exactly that order. BusinessSegmentList builds and
 * writes its items through the XML node loader and writer here.
 */
using System;
using System.IO;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;


namespace ZALDETIA.CommonLibrary
{
    public class BusinessSegment : WELLERIABinarySerialization
    {
        /// <summary>
        /// Written first in the binary form; LoadBinarySerialization throws for any stream whose
        /// leading version differs from this value.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        #region Private Variables
        
        private int m_iID;
        private string m_sName;
        private string m_sCode;
        private bool m_bIsDefault;
        private string m_sSecuritySetting;

        #endregion Private Variables

        #region Public Properties

        public int ID
        {
            get { return m_iID; }
            set { m_iID = value; }
        }

        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }

        public string Code
        {
            get { return m_sCode; }
            set { m_sCode = value; }
        }

        public bool IsDefault
        {
            get { return m_bIsDefault; }
            set { m_bIsDefault = value; }
        }

        public string SecuritySetting
        {
            get { return m_sSecuritySetting; }
            set { m_sSecuritySetting = value; }
        }

        #endregion Public Properties

        #region Serialization
        public string GetSerialization()
        {
            StringBuilder Buffer = new StringBuilder();
            XmlWriter xmlWriter = XmlWriter.Create(Buffer, XmlSettingHelper.GetSettings());

            xmlWriter.WriteStartElement("BusinessSegment");

            xmlWriter.WriteStartElement("ID");
            xmlWriter.WriteString(ID.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("Name");
            xmlWriter.WriteString(Name);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("Code");
            xmlWriter.WriteString(Code);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("IsDefault");
            // bool.ToString gives "True" or "False", which Convert.ToBoolean in the loader parses
            // back.
            xmlWriter.WriteString(IsDefault.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("SecuritySetting");
            // A null SecuritySetting produces an empty element, which loads back as an empty
            // string rather than null.
            xmlWriter.WriteString(SecuritySetting);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteEndElement();
            xmlWriter.Flush();
            xmlWriter.Close();
            return Buffer.ToString();
        }

        public void LoadSerialization(string serializedData)
        {
            XmlDocument doc = new XmlDocument();
            // LoadXml throws on malformed text before any property is touched.
            doc.LoadXml(serializedData);
            XmlNode rootNode = doc.DocumentElement;

            LoadSerialization(rootNode);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            // ID, Name and Code are required: if one is missing, SelectSingleNode returns null and
            // reading InnerText throws, and the properties assigned before it keep their new
            // values.
            ID = Int32.Parse(rootNode.SelectSingleNode("ID").InnerText);
            Name = rootNode.SelectSingleNode("Name").InnerText;
            Code = rootNode.SelectSingleNode("Code").InnerText;
            XmlNode defaultNode = rootNode.SelectSingleNode("IsDefault");
            // An absent IsDefault leaves the current value, which is false on a new instance; an
            // absent SecuritySetting is treated the same way.
            if (defaultNode != null)
            {
                IsDefault = Convert.ToBoolean(defaultNode.InnerText);
            }
            XmlNode SecurityNode = rootNode.SelectSingleNode("SecuritySetting");
            if (SecurityNode != null)
            {
                SecuritySetting = SecurityNode.InnerText;
            }

        }
        #endregion Serialization

        #region Other Overrides
        public override string ToString()
        {
            return Name;
        }
        #endregion Other Overrides

        #region Binary Serialization
        protected override Byte[] GetBinarySerialization(SerializationWriter writer, Boolean CalledFromParent)
        {
            // The field order here is the stream format; LoadBinarySerialization reads Code, ID,
            // Name, IsDefault and SecuritySetting in the same order, and the optimized ID write is
            // paired with ReadOptimizedInt32.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(Code);
            writer.WriteOptimized(ID);
            writer.Write(Name);
            writer.Write(IsDefault);
            writer.Write(SecuritySetting);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, Boolean CalledFromParent)
        {
            short Version = reader.ReadOptimizedInt16();
            if (Version != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            Code = reader.ReadString();
            ID = reader.ReadOptimizedInt32();
            Name = reader.ReadString();
            IsDefault = reader.ReadBoolean();
            SecuritySetting = reader.ReadString();
            // The reader is closed only on a top-level load; when CalledFromParent is true it
            // stays open for the caller.
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion Binary Serialization
    }
}
