/*
 * A typed list of assessment grid headers that can deep-copy itself and round-trip through XML.
 * Binary handling comes from the generic base list, driven by the version and child type this
 * class reports. Each header writes its own element inside a list element, and loading builds one
 * header per child element.
 */
using System;
using WeltaRia.WebCommon;
using System.Xml;


namespace ZALDETIA.CommonLibrary
{
    public class AssessmentGridHeaderList : WELLERIABinarySerializationList<AssessmentGridHeader>
    {
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Each header is cloned, so changing the copy's headers leaves this list's headers
        /// untouched.
        /// </summary>
        public AssessmentGridHeaderList Clone()
        {
            AssessmentGridHeaderList clonedList = new AssessmentGridHeaderList();
            foreach (AssessmentGridHeader header in this)
            {
                clonedList.Add(header.Clone());
            }
            return clonedList;
        }

        #region Class Overrides
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(AssessmentGridHeader); }
        }
        #endregion

        #region Serialization
        /// <summary>
        /// Top-level text uses AssessmentGridHeaderList as the root name; inside a grid the same
        /// overload below writes a Headers element instead.
        /// </summary>
        public string GetSerialization()
        {
            System.Text.StringBuilder oSB = new System.Text.StringBuilder();
            using (System.Xml.XmlWriter oXmlWriter = System.Xml.XmlWriter.Create(oSB, XmlSettingHelper.GetSettings()))
            {

                GetSerialization(oXmlWriter, "AssessmentGridHeaderList");
                oXmlWriter.Flush();
                oXmlWriter.Close();
                return oSB.ToString();
            }
        }

        public void GetSerialization(System.Xml.XmlWriter writer, string elementName)
        {
            writer.WriteStartElement(elementName);
            foreach (AssessmentGridHeader header in this)
            {
                header.GetSerialization(writer);
            }
            writer.WriteEndElement();
        }

        public void LoadSerialization(string serialization)
        {
            System.Xml.XmlDocument oXmlDoc = new System.Xml.XmlDocument();
            oXmlDoc.LoadXml(serialization);
            LoadSerialization(oXmlDoc.DocumentElement);
        }

        public void LoadSerialization(XmlNode listNode)
        {
            foreach (XmlNode child in listNode.ChildNodes)
            {
                // Whitespace and comment nodes are skipped. Every element child becomes a header
                // whatever its name, and the headers are appended to the current contents.
                if (child.NodeType == XmlNodeType.Element)
                {
                    this.Add(new AssessmentGridHeader(child));
                }
            }
        }
        #endregion
    }
}
