using System;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Represent a entry in the Assessment grid
    /// </summary>
    public class AssessmentGridEntry: WELLERIABinarySerialization
    {
        /// <summary>
        /// Bumping this version makes every reader built against the old value reject older
        /// streams, since the load requires an exact match.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Create an empty instance
        /// </summary>
        public AssessmentGridEntry()
        {
        }

        /// <summary>
        /// Create an instance with the specified parameters
        /// </summary>
        /// <param name="id">the Id of the assessment</param>
        /// <param name="name">the Name of the assessment</param>
        /// <param name="value">the Value of the assessment</param>
        public AssessmentGridEntry(Guid id, string name, string value)
        {
            Id = id;
            Name = name;
            Value = value;
        }

        /// <summary>
        /// Create a deep copy of an existing instance
        /// </summary>
        /// <param name="original">the instance to copy from</param>
        public AssessmentGridEntry(AssessmentGridEntry original)
        {
            // Only a string copy is needed: Guid is a value type and strings are immutable, so the
            // copy shares nothing mutable with the original.
            Id = original.Id;
            Name = original.Name;
            Value = original.Value;

        }

        /// <summary>
        /// Clone the instance
        /// </summary>
        /// <returns>a clone of the object</returns>
        public AssessmentGridEntry Clone()
        {
            return new AssessmentGridEntry(this);
        }

        /// <summary>
        /// Create an instance from an Xml serialization
        /// </summary>
        /// <param name="serialization">the xml serialization</param>
        internal AssessmentGridEntry(XmlNode serialization)
        {
            // Child elements absent from the XML leave their property at its default: Guid.Empty
            // for Id, null for Name and Value.
            LoadSerialization(serialization);
        }

        /// <summary>
        /// Get the Id of the assessment
        /// </summary>
        public Guid Id { get; private set; }
        /// <summary>
        /// Get the Name of the assessment
        /// </summary>
        public string Name { get; private set; }
        /// <summary>
        /// Get the Value of the assessment
        /// </summary>
        public string Value { get; private set; }

        internal void GetSerialization(XmlWriter xmlWriter)
        {
            xmlWriter.WriteStartElement("AssessmentGridEntry");
            // Written with the default "D" format, which the Guid string constructor used on load
            // accepts.
            xmlWriter.WriteElementString("Id", Id.ToString());
            xmlWriter.WriteElementString("Name", Name);
            xmlWriter.WriteElementString("Value", Value);
            xmlWriter.WriteEndElement();
        }

        private void LoadSerialization(XmlNode element)
        {
            // Unknown child names are ignored, and a repeated child overwrites the earlier value,
            // so the last one wins.
            foreach (XmlNode child in element.ChildNodes)
            {
                string childText = child.InnerText;
                switch (child.Name)
                {
                    case "Name":
                        Name = childText;
                        break;
                    case "Id":
                        // Throws FormatException if the text is not a valid Guid, so one bad entry
                        // aborts the whole load.
                        Id = new Guid(childText);
                        break;
                    case "Value":
                        Value = childText;
                        break;
                }
            }
        }

        #region *** Binary serialization ***
        /// <summary>
        /// Loads the object from binary serialization data.
        /// </summary>
        protected override void LoadBinarySerialization(
            ParadigmPlus.WebCommon.SerializationReader reader,
            bool CalledFromParent)
        {
            const short EXPECTED_BINARY_SERIALIZE_VERSION = m_iBinarySerializeVersion;

            // Version 1 properties
            short lBinarySerializeVersion;

            // The version is read first because the writer emits it first; the field order below
            // must mirror GetBinarySerialization exactly.
            lBinarySerializeVersion = reader.ReadOptimizedInt16();

            // Check to ensure that the binary serialization version matches 
            // what this method expects. If not, throw an exception instructing
            // the client to recompile.
            if (lBinarySerializeVersion != EXPECTED_BINARY_SERIALIZE_VERSION)
                throw new Exception(ParadigmPlus.WebCommon.SerializationReader.GetVersionMismatchMessage());

            // Load version 1 properties
            Id = reader.ReadGuid();
            Name = reader.ReadString();
            Value = reader.ReadString();
            // A parent serializing a list shares one reader across all children, so only a
            // standalone load may close it.
            if (CalledFromParent == false)
                reader.Close();
        }

        /// <summary>
        /// Writes the object properties into the specified 
        /// serialization object.
        /// </summary>
        /// <param name="writer">
        /// The SerializationWriter to receive the stream of object
        /// property values.
        /// </param>
        /// <param name="CalledFromParent">
        /// Indicates whether this method was invoked by a parent
        /// object. If False, then the stream must be closed before
        /// returning to the client. If True, then the caller will close
        /// the stream after returning.
        /// </param> 
        protected override byte[] GetBinarySerialization(
           ParadigmPlus.WebCommon.SerializationWriter writer,
           bool CalledFromParent)
        {
            // Version 1 properties
            writer.WriteOptimized(m_iBinarySerializeVersion);
            // Id, Name, Value order must stay in step with LoadBinarySerialization, which reads
            // positionally with no field names.
            writer.Write(Id);
            writer.Write(Name);
            writer.Write(Value);
            return ParadigmPlus.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }
        #endregion

        /// <summary>
        /// Get the string value of the object
        /// </summary>
        /// <returns>the Name of the object</returns>
        public override string ToString()
        {
            return Name;
        }
    }
}
