using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Serializable list of AssessmentGridEntry
    /// </summary>
    public class AssessmentGridEntryList: WELLERIABinarySerializationList<AssessmentGridEntry>
    {
        /// <summary>
        /// Versions the list envelope only; each entry carries its own version inside.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Clone the list
        /// </summary>
        /// <returns>a clone of the list (deep copies)</returns>
        public AssessmentGridEntryList Clone()
        {
            AssessmentGridEntryList newList = new AssessmentGridEntryList();
            foreach (AssessmentGridEntry item in this)
            {
                // Cloning each item keeps edits on the copy from reaching entries held by the
                // original list.
                newList.Add(item.Clone());
            }
            return newList;
        }

        #region *** Binary serialization overrides ***
        /// <summary>
        /// Indicates the current version of the binary serialization of the collection.
        /// </summary>
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        /// <summary>
        /// Gets the type of the child object.
        /// </summary>
        protected override Type ChildObjectType
        {
            get { return typeof(AssessmentGridEntry); }
        }
        #endregion

        /// <summary>
        /// Get the xml serialization of the list
        /// </summary>
        /// <returns>the xml serialization, the format is suitable for use within a SOAP message</returns>
        public string GetSerialization()
        {
            StringBuilder xmlStringBuilder = new StringBuilder();
            // The using block disposes the writer, but the text is captured before leaving the
            // block so the builder content is complete.
            using (XmlWriter xmlWriter = XmlWriter.Create(xmlStringBuilder, XmlSettingHelper.GetSettings()))
            {
                GetSerialization(xmlWriter, "AssessmentGridEntryList");
                // Flush before reading the builder, otherwise buffered output would be missing
                // from the returned string.
                xmlWriter.Flush();
                xmlWriter.Close();
                return xmlStringBuilder.ToString();
            }
        }

        /// <summary>
        /// Get the xml serialization of the list
        /// </summary>
        /// <param name="writer">the xml writer</param>
        /// <param name="elementName">the name of the main element</param>
        public void GetSerialization(XmlWriter writer, string elementName)
        {
            writer.WriteStartElement(elementName);
            foreach (AssessmentGridEntry entry in this)
            {
                entry.GetSerialization(writer);
            }
            writer.WriteEndElement();
        }

        /// <summary>
        /// Load the instance object from an Xml serialization
        /// </summary>
        /// <param name="serialization">the xml serialization</param>
        public void LoadSerialization(string serialization)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            // Only the root element's children are loaded; the root name itself is not checked.
            LoadSerialization(xmlDoc.DocumentElement);
        }

        /// <summary>
        /// Load the instance object from an Xml serialization
        /// </summary>
        /// <param name="listNode">the xml node corresponding to the &lt;AssessmentGridEntryList&gt; element of the serialization</param>
        public void LoadSerialization(XmlNode listNode)
        {
            // Entries are appended, not replaced, so loading into a non-empty list keeps the
            // existing items.
            foreach (XmlNode child in listNode.ChildNodes)
            {
                // Every element child is treated as an entry regardless of its name.
                if (child.NodeType == XmlNodeType.Element) // only deal with real xml elements, not comments.
                {
                    this.Add(new AssessmentGridEntry(child));

                }
            }
        }
    }
}
