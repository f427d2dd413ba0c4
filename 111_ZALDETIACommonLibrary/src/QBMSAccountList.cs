/*
 * Keeps a list of QBMSAccount items and writes it as a QBMSAccountList element that wraps each
 * item's own XML fragment, or as binary through the base list class, which takes its version and
 * item type from the two overridden properties. Loading XML parses the document and builds one
 * QBMSAccount from each child of the root.
 */
using System;
using System.Xml;
using System.Text;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// List of QBMSAccounts.
    /// </summary>
    public class QBMSAccountList : WELLERIABinarySerializationList<QBMSAccount>
    {
        private const Int16 m_iBinarySerializeVersion = 1;

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            System.Xml.XmlWriterSettings xmlSettings = new System.Xml.XmlWriterSettings();
            xmlSettings.Indent = true;
            xmlSettings.OmitXmlDeclaration = true;
            XmlWriter XMLWriter = XmlWriter.Create(sb, xmlSettings);

            XMLWriter.WriteStartElement("QBMSAccountList");
            foreach (QBMSAccount oAcct in this)
            {
                // WriteRaw inserts the item's fragment as is, so each account becomes a child
                // element of QBMSAccountList.
                XMLWriter.WriteRaw(oAcct.GetSerialization());
            }
            XMLWriter.WriteEndElement();
            XMLWriter.Flush();
            XMLWriter.Close();
            return sb.ToString();
        }

        /// <summary>
        /// New accounts are appended to whatever the list already holds; the list is not cleared
        /// first, and an empty root adds nothing.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(sXML);

            foreach (XmlNode node in xmlDoc.DocumentElement.ChildNodes)
            {
                QBMSAccount newAcct = new QBMSAccount();
                newAcct.LoadSerialization(node);
                this.Add(newAcct);
            }
        }

        /// <summary>
        /// The version of the serialization.
        /// </summary>
        protected override Int16 BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        /// <summary>
        /// Reports QBMSAccount as the item type to the base list class.
        /// </summary>
        protected override Type ChildObjectType
        {
            get { return typeof(QBMSAccount); }
        }
    }
}
