/*
 * Wraps a list of assessment grid headers and moves it to and from XML text and a versioned binary
 * stream. Every constructor leaves Headers as a non-null list, and the XML and binary loaders add
 * into that list rather than replace it. Each format nests the list's own serialization inside the
 * grid's: in XML under a wrapping element, in binary after the grid's version number.
 */
using WeltaRia.WebCommon;
using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public class AssessmentGrid : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        public AssessmentGrid()
        {
            Headers = new AssessmentGridHeaderList();
        }

        internal AssessmentGrid(XmlNode serialization) : this()
        {
            LoadSerialization(serialization);
        }

        public AssessmentGridHeaderList Headers { get; private set; }

        /// <summary>
        /// Copies through Headers.Clone, which clones every header one by one, so the copy's list
        /// and headers are separate objects from this grid's.
        /// </summary>
        public AssessmentGrid Clone()
        {
            return new AssessmentGrid
            {
                Headers = Headers.Clone()
            };
        }

        /// <summary>
        /// True once at least one header exists; entries inside the headers are not counted.
        /// </summary>
        public bool HasData()
        {
            return (Headers.Count > 0);
        }

        #region Serialization
        /// <summary>
        /// Produces text whose root is a Headers element wrapping the list's own Headers element,
        /// giving Headers/Headers/AssessmentGridHeader. LoadSerialization(string) expects that
        /// shape, since it looks for a Headers child under the document root.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();

            using (XmlWriter xmlWriter = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
            {
                GetSerialization(xmlWriter, "Headers");
                xmlWriter.Flush();
                xmlWriter.Close();
                return sb.ToString();
            }
        }

        public void GetSerialization(XmlWriter writer, string elementName)
        {
            writer.WriteStartElement(elementName);
            {
                Headers.GetSerialization(writer, "Headers");
            }
            writer.WriteEndElement();
        }

        /// <summary>
        /// Used when the grid is nested in a larger document. The wrapper is named AssessmentGrid,
        /// and the internal XmlNode constructor reads it back by scanning the same child elements.
        /// </summary>
        internal void GetSerialization(XmlWriter xmlWriter)
        {
            GetSerialization(xmlWriter, "AssessmentGrid");
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement);
        }

        /// <summary>
        /// Only a child named Headers is read, and its headers are appended to the current list, so
        /// loading twice into one grid duplicates them. Other child elements are ignored.
        /// </summary>
        public void LoadSerialization(XmlNode element)
        {
            foreach (XmlNode childNode in element.ChildNodes)
            {
                string childText = childNode.InnerText;
                switch (childNode.Name)
                {
                    case "Headers":
                        {
                            Headers.LoadSerialization(childNode);
                            break;
                        }
                }
            }
        }
        #endregion

        #region Binary Serialization
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short iSerializeVersion = reader.ReadOptimizedInt16();

            // Make sure that the reader and the data we are passing it are compatible
            if (iSerializeVersion != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            Headers.LoadBinarySerialization(reader);

            if (!CalledFromParent)
                reader.Close();
        }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // Write the current Version number
            writer.WriteOptimized(m_iBinarySerializeVersion);

            Headers.GetBinarySerialization(writer);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }
        #endregion
    }
}
