/*
 * Holds three string values for an account and converts them to and from two formats: an indented
 * XML fragment with no declaration, and a versioned binary stream through the
 * WELLERIABinarySerialization overrides. The string LoadSerialization parses a whole document and
 * hands its root element to the XmlNode overload, which QBMSAccountList also calls directly for
 * each child element. The binary writer and reader must keep the same field order: version,
 * IntegrationGroup, AccountName, ConnectionTicket.
 */
using System;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class QBMSAccount : WELLERIABinarySerialization
    {
        /// <summary>
        /// Written first in every binary stream, and LoadBinarySerialization rejects any stream
        /// whose leading version differs from this value.
        /// </summary>
        private const Int16 m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Starts every value as an empty string rather than null, so GetSerialization writes empty
        /// elements for values that were never set.
        /// </summary>
        public QBMSAccount()
        {
            this.IntegrationGroup = String.Empty;
            this.AccountName = String.Empty;
            this.ConnectionTicket = String.Empty;

        }

        public String IntegrationGroup
        {
            get;
            set;
        }

        public String AccountName
        {
            get;
            set;
        }

        public String ConnectionTicket
        {
            get;
            set;
        }

        public string GetSerialization()
        {
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            System.Xml.XmlWriterSettings xmlSettings = new System.Xml.XmlWriterSettings();
            xmlSettings.Indent = true;
            xmlSettings.OmitXmlDeclaration = true;
            // Indenting and omitting the declaration give a bare fragment, which QBMSAccountList
            // can paste with WriteRaw inside its own root element.
            XmlWriter XMLWriter = XmlWriter.Create(sb, xmlSettings);
            XMLWriter.WriteStartElement("QBMSAccount");
            XMLWriter.WriteStartElement("IntegrationGroup", null);
            XMLWriter.WriteString(this.IntegrationGroup);
            XMLWriter.WriteEndElement();
            XMLWriter.WriteStartElement("AccountName", null);
            XMLWriter.WriteString(this.AccountName);
            XMLWriter.WriteEndElement();
            XMLWriter.WriteStartElement("ConnectionTicket", null);
            XMLWriter.WriteString(this.ConnectionTicket);
            XMLWriter.WriteEndElement();
            XMLWriter.WriteEndElement();
            // The writer must be flushed and closed before sb is read, or buffered text could be
            // missing from the returned string.
            XMLWriter.Flush();
            XMLWriter.Close();
            return sb.ToString();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            this.LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Looks up each value by child element name under Root, so
        /// &lt;AccountName&gt;A&lt;/AccountName&gt; sets AccountName to "A". All three child
        /// elements must be present, since InnerText is read from each lookup result without a
        /// check.
        /// </summary>
        public void LoadSerialization(XmlNode Root)
        {
            XmlNode TmpNode;
            TmpNode = Root.SelectSingleNode("IntegrationGroup");
            this.IntegrationGroup = TmpNode.InnerText;
            TmpNode = Root.SelectSingleNode("AccountName");
            this.AccountName = TmpNode.InnerText;
            TmpNode = Root.SelectSingleNode("ConnectionTicket");
            this.ConnectionTicket = TmpNode.InnerText;
        }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(this.IntegrationGroup);
            writer.WriteOptimized(this.AccountName);
            writer.WriteOptimized(this.ConnectionTicket);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }


        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            Int16 nVersion = reader.ReadOptimizedInt16();
            // A stream written under any other version is refused with an exception instead of
            // being read with a possibly different field layout.
            if (nVersion != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            this.IntegrationGroup = reader.ReadOptimizedString();
            this.AccountName = reader.ReadOptimizedString();
            this.ConnectionTicket = reader.ReadOptimizedString();
            // The reader is closed only on a top-level call; when CalledFromParent is true it is
            // left open for the caller to keep reading.
            if (!CalledFromParent) reader.Close();
        }
    }
}
