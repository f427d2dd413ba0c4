using System;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// Serializable object that helps determine why order's variance report wasn't best.
    /// </summary>
    public class AssessmentMismatchQuestion : WELLERIABinarySerialization
    {
        /// <summary>
        /// Written first in every binary record; LoadBinarySerialization throws when the stored
        /// value differs, so bump this whenever the field list or order below changes.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// What are the reasons why an assessment would not be a variance?
        /// </summary>
        public enum AssessmentMismatchTypes
        {
            /// <summary>
            /// This is a problem with a question.
            /// </summary>
            Question,
            /// <summary>
            /// This is a problem with a dimension.
            /// </summary>
            Dimension,
            /// <summary>
            /// This identifies a situation where an attribute couldn't be mapped to a profile.
            /// </summary>
            UnmappedProduct,
            /// <summary>
            /// Something entirely unknown or unspecified.
            /// </summary>
            Other,
            // Members the business logic names (appended).
            AssessmentLineAssociationMismatch = 4,
            AssessmentLineConfigurationMismatch = 5,
            AssessmentLineDimensionMismatch = 6,
            // Named by 009 (WeltaRia.ClientApplication).
            DifferentAnswer = 14, Failed = 15, NotFound = 16
        }

        /// <summary>
        /// Constructor for the assessment mismatch class.  This is a serializable
        /// object that helps determine why order's variance report wasn't best.
        /// </summary>
        /// <param name="mismatchType"></param>
        /// <param name="questionOrDimensionID">(Optional) ID of the question or dimension.</param>
        /// <param name="questionOrDimensionBackendName">(Optional) BackendName of the question or dimension.</param>
        public AssessmentMismatchQuestion(AssessmentMismatchTypes mismatchType, Guid questionOrDimensionID, string questionOrDimensionBackendName)
        {
            // Verify that parameters are valid.
            if (mismatchType != AssessmentMismatchTypes.Question && mismatchType != AssessmentMismatchTypes.Dimension)
                if (questionOrDimensionBackendName != null || questionOrDimensionID != Guid.Empty)
                    throw new ArgumentException();

            // Only Question and Dimension may carry an ID or BackendName; any other type with a
            // non-empty Guid or non-null name throws ArgumentException above.
            MismatchType = mismatchType;
            ID = questionOrDimensionID;
            BackendName = questionOrDimensionBackendName;
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        public AssessmentMismatchQuestion()
            : this(AssessmentMismatchTypes.Other, Guid.Empty, null)
        {

        }

        /// <summary>
        /// Serializable object ID of the question or dimension.
        /// </summary>
        public Guid ID { get; private set; }
        /// <summary>
        /// Serializable object BackendName of the question or dimension.
        /// </summary>
        public string BackendName { get; private set; }
        /// <summary>
        /// The type of mismatch that occurred.
        /// </summary>
        public AssessmentMismatchTypes MismatchType { get; private set; }

        /// <summary>
        /// Used by the list loader for each "Mismatch" element; properties not present in the XML
        /// keep their default values (Other type is not assumed, the enum default Question is).
        /// </summary>
        internal AssessmentMismatchQuestion(XmlNode serialization)
        {
            LoadSerialization(serialization);
        }

        internal void GetSerialization(XmlWriter xmlWriter)
        {
            xmlWriter.WriteStartElement("Mismatch");
            xmlWriter.WriteElementString("MismatchType", Convert.ToInt32(MismatchType).ToString());
            // Guid.Empty and a null BackendName are left out of the XML, so reading it back leaves
            // ID as Guid.Empty and BackendName as null.
            if (ID != Guid.Empty)
                xmlWriter.WriteElementString("ID", ID.ToString());
            if (BackendName != null)
                xmlWriter.WriteElementString("BackendName", BackendName);
            xmlWriter.WriteEndElement();
        }

        private void LoadSerialization(XmlNode element)
        {
            foreach (XmlNode node in element.ChildNodes)
            {
                string sValue = node.InnerText;
                // Child names are matched case-sensitively; unknown elements are ignored rather
                // than rejected.
                switch (node.Name)
                {
                    case "MismatchType":
                        // The enum travels as its integer value, so reordering the enum members
                        // changes what stored data means.
                        MismatchType = (AssessmentMismatchTypes)Convert.ToInt32(sValue);
                        break;
                    case "ID":
                        // Throws FormatException if the element text is not a valid Guid.
                        ID = new Guid(sValue);
                        break;
                    case "BackendName":
                        BackendName = sValue;
                        break;
                }
            }
        }

        /// <summary>
        /// Used to clone a mismatched question.
        /// </summary>
        /// <param name="original"></param>
        public AssessmentMismatchQuestion(AssessmentMismatchQuestion original)
        {
            // Copies the fields directly, bypassing the constructor check, so a clone keeps
            // whatever combination the original held.
            ID = original.ID;
            BackendName = original.BackendName;
            MismatchType = original.MismatchType;
        }

        /// <summary>
        /// Populates instance from serialized binary data instead of XML.
        /// </summary>
        /// <param name="reader"></param>
        /// <param name="CalledFromParent"></param>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            // Read order must match the write order in GetBinarySerialization exactly: type, ID,
            // BackendName.
            this.MismatchType = (AssessmentMismatchTypes)reader.ReadOptimizedInt32();
            this.ID = reader.ReadGuid();
            this.BackendName = reader.ReadString();

            // When nested inside a parent's stream the parent owns the reader, so only a top-level
            // load closes it.
            if (!CalledFromParent)
                reader.Close();
        }

        /// <summary>
        /// Returns a serialized binary version of the data
        /// </summary>
        /// <param name="writer"></param>
        /// <param name="CalledFromParent"></param>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(Convert.ToInt32(this.MismatchType));
            writer.Write(this.ID);
            writer.Write(this.BackendName);
            // ReturnData decides from CalledFromParent whether to hand back bytes or leave them in
            // the parent's writer.
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }
    }
}
