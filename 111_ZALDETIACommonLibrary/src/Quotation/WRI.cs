/*
 * Defines a status code as an integer ID paired with a name, and a list of such codes with lookups
 * by ID or by name. Both types round-trip through XML, where the list wraps each code's own XML
 * inside a POLineItemStatusCodeList root. They also round-trip through the base classes' binary
 * serialization, where each code writes a version, then its ID, then its name.
 */
using System;
using System.IO;
using System.Text;
using System.Xml;

using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
    #region POLineItemStatusCode Member Variables, Properties, and Constructors
    public class POLineItemStatusCode : WELLERIABinarySerialization
    {
        /// <summary>
        /// Written first by GetBinarySerialization and checked by LoadBinarySerialization, so any
        /// change to the written fields has to come with a new value here.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        private int m_iID;
        private string m_sName;

        public int ID
        {
            get
            {
                return m_iID;
            }
            set
            {
                m_iID = value;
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

        #endregion

        #region XML Serialization
        /// <summary>
        /// Produces a standalone fragment with ID and Name child elements under a
        /// POLineItemStatusCode element. The list's GetSerialization embeds this text verbatim.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            myXmlTextWriter.WriteStartElement("POLineItemStatusCode");
            myXmlTextWriter.WriteStartElement("ID");
            myXmlTextWriter.WriteString(ID.ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("Name");
            myXmlTextWriter.WriteString(Name);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return (sb.ToString());
        }
        public void LoadSerialization(string serialization)
        {
            XmlDocument xDocument = new XmlDocument();
            xDocument.LoadXml(serialization);

            LoadSerialization(xDocument.DocumentElement);
        }
        /// <summary>
        /// A missing ID or Name element makes SelectSingleNode return null, and the InnerText
        /// access then throws. A non-integer ID makes int.Parse throw before Name is touched.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode xChild;
            
            xChild = node.SelectSingleNode("ID");
            this.ID = int.Parse(xChild.InnerText);

            xChild = node.SelectSingleNode("Name");
            this.Name= xChild.InnerText;
        }
        #endregion

        #region Protected Serialization Method Overrides
        protected override byte[] GetBinarySerialization(SerializationWriter writer,
            bool CalledFromParent)
        {

            // LoadBinarySerialization reads the version, the ID and then the name in exactly this
            // sequence.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(m_iID);
            writer.Write(m_sName);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            int iSerializationVersion = reader.ReadOptimizedInt16();
            if (iSerializationVersion != m_iBinarySerializeVersion)
                throw new Exception("Version mismatch - verify that client & server have same DLL versions");
            m_iID = reader.ReadOptimizedInt32();
            m_sName = reader.ReadString();

            // A nested load leaves the reader open for the parent's remaining data; only a
            // standalone load closes it.
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion
    }

    public class POLineItemStatusCodeList : WELLERIABinarySerializationList<POLineItemStatusCode>
    {
        #region Used Private Variables

        // Binary Serialization
        private short m_iBinarySerializeVersion = 1;
        #endregion

        #region Used Public Functions
        /// <summary>
        /// Linear scan that returns the first code with a matching ID, or null when none matches.
        /// With duplicate IDs, the earliest one added wins.
        /// </summary>
        public POLineItemStatusCode FindStatusCode(int ID)
        {
            POLineItemStatusCode oResult = null;
            foreach (POLineItemStatusCode oStatusCode in this)
            {
                if (oStatusCode.ID == ID)
                {
                    oResult = oStatusCode;
                    break;
                }
            }
            return (oResult);
        }
        /// <summary>
        /// Matches without regard to case by lower-casing both sides with the current culture. A
        /// null argument throws, and so does any code with a null Name that is reached before a
        /// match.
        /// </summary>
        public POLineItemStatusCode FindStatusCode(string Name)
        {
            POLineItemStatusCode oResult = null;
            string sLower = Name.ToLower();
            foreach (POLineItemStatusCode oStatusCode in this)
            {
                if (oStatusCode.Name.ToLower() == sLower)
                {
                    oResult = oStatusCode;
                    break;
                }
            }
            return (oResult);
        }
        #endregion

        #region abstract implementations
        /// <summary>
        /// Supplies the base list's binary serialization with its version and element type.
        /// </summary>
        protected override short BinarySerializeVersion
        {
            get
            {
                return (m_iBinarySerializeVersion);
            }
        }
        protected override Type ChildObjectType
        {
            get
            {
                return (typeof(POLineItemStatusCode));
            }
        }
        #endregion

        #region XML Serialization etc.
        /// <summary>
        /// WriteRaw inserts each child's text without escaping or checking, so the result is
        /// well-formed only if each child's output is.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            myXmlTextWriter.WriteStartElement("POLineItemStatusCodeList");
            foreach (POLineItemStatusCode oStatusCode in this)
            {
                myXmlTextWriter.WriteRaw(oStatusCode.GetSerialization());
            }
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return (sb.ToString());
        }
        /// <summary>
        /// Appends to whatever the list already holds, so loading twice yields duplicate entries.
        /// Every child node of the root is parsed as a status code, whatever its name.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument xDocument = new XmlDocument();
            xDocument.LoadXml(sXML);
            XmlNodeList xNodeList = xDocument.DocumentElement.ChildNodes;
            foreach (XmlNode child in xNodeList)
            {
                POLineItemStatusCode oStatusCode = new POLineItemStatusCode();
                oStatusCode.LoadSerialization(child);
                Add(oStatusCode);
            }
        }
        #endregion

    }
    // END WORK ITEM 7606
}
