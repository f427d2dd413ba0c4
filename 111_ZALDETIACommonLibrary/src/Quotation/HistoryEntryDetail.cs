/*
 * Represents one recorded change as a name with old and new string values and a
 * HistoryDetailHandling value, and converts it to and from XML and a binary stream. The
 * constructor fills all three strings with "NOT SET" and the handling with None, so fields that
 * are never assigned appear as that text. The XML form uses one element per field and the loader
 * finds each by name. The binary form depends on a fixed field order shared by writer and reader.
 */
using System;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class HistoryEntryDetail : WELLERIABinarySerialization
    {
        #region Private Members

        /// <summary>
        /// SerializationVersion is written as the XML Version attribute and never checked;
        /// m_iBinarySerializeVersion is checked on binary load.
        /// </summary>
        private const int SerializationVersion = 1;
        private const int m_iBinarySerializeVersion = 1;
        private string sName;
        private string sOldValue;
        private string sNewValue;
        private HistoryDetailHandling eHistoryDetailHandling;

        #endregion
        #region Properties

        /// <summary>
        /// Default Constructor
        /// </summary>
        public HistoryEntryDetail()
        {
            sName = "NOT SET";
            sOldValue = "NOT SET";
            sNewValue = "NOT SET";
            eHistoryDetailHandling = HistoryDetailHandling.None;
        }

        /// <summary>
        /// Public accessor for the Name Property
        /// </summary>
        public string Name
        {
            get { return sName; }
            set { sName = value; }
        }

        /// <summary>
        /// Public accessor for the Old Value Property
        /// </summary>
        public string OldValue
        {
            get { return sOldValue; }
            set { sOldValue = value; }
        }

        /// <summary>
        /// Public accessor for the New Value Property
        /// </summary>
        public string NewValue
        {
            get { return sNewValue; }
            set { sNewValue = value; }
        }

        /// <summary>
        /// Public accessor for the History Detail Handling Property
        /// </summary>
        public HistoryDetailHandling HistoryDetailHandling
        {
            get { return eHistoryDetailHandling; }
            set { eHistoryDetailHandling = value; }
        }

        #endregion

        /// <summary>
        /// Gets the XML serialization of this history item
        /// </summary>
        /// <returns></returns>
        public string GetSerialization()
        {
            string strValue;
            StringBuilder sb = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(sb,XmlSettingHelper.GetSettings());

            myXmlTextWriter.WriteStartElement("HistoryEntryDetail");
            myXmlTextWriter.WriteAttributeString("Version", SerializationVersion.ToString());

            // Elements are written as OldValue, NewValue, Name, HistoryDetailHandling; the loader
            // looks each one up by name, so the XML order can change freely, unlike the binary
            // order.
            myXmlTextWriter.WriteStartElement("OldValue");
            strValue = OldValue;
            myXmlTextWriter.WriteString(strValue);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("NewValue");
            strValue = NewValue;
            myXmlTextWriter.WriteString(strValue);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Name");
            strValue = Name;
            myXmlTextWriter.WriteString(strValue);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("HistoryDetailHandling");
            // The enum is stored as its underlying integer in text form and rebuilt on load with
            // Int32.Parse and a cast.
            strValue = Convert.ToInt32(HistoryDetailHandling).ToString() ;
            myXmlTextWriter.WriteString(strValue);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Loads an object from a string serialization
        /// </summary>
        /// <param name="serialization"></param>
        public void LoadSerialization(string serialization)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            XmlNode node = xmlDoc.DocumentElement;
            LoadSerialization(node);
        }

        /// <summary>
        /// Loads an object from an XmlNode Serialization string
        /// </summary>
        /// <param name="serialization"></param>
        public void LoadSerialization(XmlNode node)
        {
            // All four elements are required: a missing one makes SelectSingleNode return null and
            // the access throws. A number that matches no HistoryDetailHandling member is still
            // cast without error.
            sOldValue = node.SelectSingleNode("OldValue").InnerText;
            sName = node.SelectSingleNode("Name").InnerText;
            sNewValue = node.SelectSingleNode("NewValue").InnerText;
            eHistoryDetailHandling = (HistoryDetailHandling)Int32.Parse(node.SelectSingleNode("HistoryDetailHandling").InnerText);

        }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // Binary order is version, handling as an integer, Name, NewValue, OldValue, which
            // differs from the XML order; LoadBinarySerialization must read the same sequence.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(Convert.ToInt32(HistoryDetailHandling));
            writer.Write(Name);
            writer.Write(NewValue);
            writer.Write(OldValue);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // A version that differs from m_iBinarySerializeVersion throws before any field is
            // read.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception("Version mismatch - verify that client & server have same DLL versions");
            HistoryDetailHandling = (HistoryDetailHandling)reader.ReadOptimizedInt32();
            Name = reader.ReadString();
            NewValue = reader.ReadString();
            OldValue = reader.ReadString();
            // Closes the reader only when this object started the read, so a parent can go on
            // reading its own fields.
            if (!CalledFromParent) reader.Close();
        }
    }

}
