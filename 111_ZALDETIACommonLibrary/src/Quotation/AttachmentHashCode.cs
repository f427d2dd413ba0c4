/*
 * Serializes an attachment ID and hash pair to and from a small XML fragment, and a list of such
 * pairs to an AttachmentHashCodeList element. The list writes each item's own serialized string
 * raw inside its element. Loading reverses this by passing each child of the document root to the
 * item's node-based loader. An element missing on load leaves the matching property as it was.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.IO;
using System.Data.SQLite;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class AttachmentHashCode
    {
        private Guid m_gAttachmentID;
        private string m_sHashCode;

        public Guid AttachmentID { get => m_gAttachmentID; set => m_gAttachmentID = value; }
        public string HashCode { get => m_sHashCode; set => m_sHashCode = value; }

        /// <summary>
        /// Builds the XML in a StringBuilder and returns it as a string. The writer is closed
        /// before ToString, so all output reaches the builder first.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder myStringBuilderObj = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(myStringBuilderObj, XmlSettingHelper.GetSettings());

            myXmlTextWriter.WriteStartElement("AttachmentHashCode");

            myXmlTextWriter.WriteStartElement("AttachmentID");
            myXmlTextWriter.WriteString(this.AttachmentID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("HashCode");
            myXmlTextWriter.WriteString(this.HashCode.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement(); // AttachmentHashCode

            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return myStringBuilderObj.ToString();
        }

        public void LoadSerialization(string serialization)
        {
            System.Xml.XmlDocument oXML = new System.Xml.XmlDocument();
            oXML.LoadXml(serialization);
            LoadSerialization(oXML.DocumentElement);
        }

        /// <summary>
        /// Looks up child elements by name under node. The AttachmentID text must be a form the
        /// Guid constructor accepts, or a FormatException is thrown.
        /// </summary>
        public void LoadSerialization(System.Xml.XmlNode node)
        {
            System.Xml.XmlNode currentNode = node.SelectSingleNode("AttachmentID");
            if (currentNode != null)
            {
                this.AttachmentID = new Guid(currentNode.InnerText);
            }
            currentNode = node.SelectSingleNode("HashCode");
            if (currentNode != null)
            {
                this.HashCode = currentNode.InnerText;
            }
        }
    }

    public class AttachmentHashCodeList : List<AttachmentHashCode>
    {
        public string GetSerialization()
        {
            StringBuilder myStringBuilderObj = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(myStringBuilderObj, XmlSettingHelper.GetSettings());

            myXmlTextWriter.WriteStartElement("AttachmentHashCodeList");
            foreach (AttachmentHashCode hashCode in this)
            {
                // WriteRaw inserts the item's string unescaped, so its elements become real
                // children of AttachmentHashCodeList rather than escaped text.
                myXmlTextWriter.WriteRaw(hashCode.GetSerialization());
            }
            myXmlTextWriter.WriteEndElement(); // AttachmentHashCodeList

            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return myStringBuilderObj.ToString();
        }

        public void LoadSerialization(string sXML)
        {
			System.Xml.XmlDocument oXML = new System.Xml.XmlDocument();
			oXML.LoadXml(sXML);

            // Every child of the root is loaded as an AttachmentHashCode. Items are appended, so
            // entries already in the list stay, and an empty root adds nothing.
            foreach (XmlNode childnode in oXML.DocumentElement.ChildNodes)
            {
                AttachmentHashCode hashCode = new AttachmentHashCode();
                hashCode.LoadSerialization(childnode);
                this.Add(hashCode);
            }
        }
    }
}
