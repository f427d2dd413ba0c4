/*
 * Represents one named, numbered header of an assessment grid together with its list of entries,
 * and copies, writes and reads it as XML or as a versioned binary stream. The XML form is an
 * AssessmentGridHeader element holding DisplayName, Id and Entries. The binary form is the
 * version, the name, the id, then the entries' own data. The XML path is reached through the
 * header list, which calls the internal write method and the XmlNode constructor.
 */
using System;
using WeltaRia.WebCommon;
using System.Xml.Serialization;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public class AssessmentGridHeader : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// A blank header has an empty name and Id -1.
        /// </summary>
        public AssessmentGridHeader() : this(String.Empty, -1) { }

        /// <summary>
        /// Entries is copied through its own Clone, so the new header does not share the list
        /// object with the original.
        /// </summary>
        public AssessmentGridHeader(AssessmentGridHeader original)
        {
            DisplayName = original.DisplayName;
            Id = original.Id;
            Entries = original.Entries.Clone();
        }

        public AssessmentGridHeader(string displayName, int id)
        {
            DisplayName = displayName;
            Id = id;
            Entries = new AssessmentGridEntryList();
        }

        /// <summary>
        /// Entries is set only if the node holds an Entries child, and DisplayName only if it holds
        /// a DisplayName child; otherwise they stay null.
        /// </summary>
        internal AssessmentGridHeader(XmlNode serialization)
        {
            LoadSerialization(serialization);
        }

        public string DisplayName { get; private set; }

        public int Id { get; private set; }

        public AssessmentGridEntryList Entries { get; private set; }

        public AssessmentGridHeader Clone()
        {
            return new AssessmentGridHeader(this);
        }

        #region Serialization
        internal void GetSerialization(XmlWriter xmlWriter)
        {
            xmlWriter.WriteStartElement("AssessmentGridHeader");
            xmlWriter.WriteElementString("DisplayName", DisplayName);
            // Id is written with the invariant culture and parsed back the same way, so a value
            // such as -1 round-trips as the text -1 whatever the thread culture.
            xmlWriter.WriteElementString("Id", Id.ToString(System.Globalization.CultureInfo.InvariantCulture));
            {
                Entries.GetSerialization(xmlWriter, "Entries");
            }
            xmlWriter.WriteEndElement();
        }

        private void LoadSerialization(XmlNode element)
        {
            foreach (XmlNode childNode in element.ChildNodes)
            {
                string childText = childNode.InnerText;
                switch (childNode.Name)
                {
                    case "DisplayName":
                        {
                            DisplayName = childText;
                            break;
                        }
                    case "Id":
                        {
                            Id = int.Parse(childText, System.Globalization.CultureInfo.InvariantCulture);
                            break;
                        }
                    case "Entries":
                        {
                            Entries = new AssessmentGridEntryList();
                            Entries.LoadSerialization(childNode);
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

            // Read order mirrors GetBinarySerialization: the name, the optimized Id, then the
            // entry list. The entries load into the existing list, which the public constructors
            // always create.
            DisplayName = reader.ReadString();
            Id = reader.ReadOptimizedInt32();
            Entries.LoadBinarySerialization(reader);

            if (!CalledFromParent)
                reader.Close();
        }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // Write the current Version number
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.Write(DisplayName);
            writer.WriteOptimized(Id);
            Entries.GetBinarySerialization(writer);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }
        #endregion

        public override string ToString()
        {
            return DisplayName;
        }
    }
}
