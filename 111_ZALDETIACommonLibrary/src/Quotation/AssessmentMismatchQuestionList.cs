using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// This is a serializable list of AssessmentMismatchQuestions.
    /// </summary>
    public class AssessmentMismatchQuestionList : WELLERIABinarySerializationList<AssessmentMismatchQuestion>
    {
        /// <summary>
        /// Version of the list's own binary header, separate from the per-item version in
        /// AssessmentMismatchQuestion.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Constructor.
        /// </summary>
        public AssessmentMismatchQuestionList()
        { }

        /// <summary>
        /// Constructor with a capacity.
        /// </summary>
        /// <param name="capacity"></param>
        public AssessmentMismatchQuestionList(int capacity)
            : base(capacity)
        { }

        /// <summary>
        /// Constructor using an interface of the objects in the list or
        /// a collection that is derived off of the objects in the list.
        /// </summary>
        /// <param name="collection"></param>
        public AssessmentMismatchQuestionList(System.Collections.Generic.IEnumerable<AssessmentMismatchQuestion> collection)
            : base(collection)
        { }

        /// <summary>
        /// Clones this list.
        /// </summary>
        /// <returns></returns>
        public AssessmentMismatchQuestionList Clone()
        {
            // Deep copy: each item is rebuilt through the copy constructor, so edits to the clone
            // do not touch this list.
            AssessmentMismatchQuestionList oListClone = new AssessmentMismatchQuestionList();
            foreach (AssessmentMismatchQuestion oMismatch in this)
                oListClone.Add(new AssessmentMismatchQuestion(oMismatch));

            return oListClone;
        }

        /// <summary>
        /// returns a serialization of this list.
        /// </summary>
        /// <returns></returns>
        public string GetSerialization()
        {
            var sb = new StringBuilder();
            using (var xml = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
            {
                // The root element is named "AssessmentMismatchQuestions";
                // LoadSerialization(string) ignores the root name and reads its children.
                GetSerialization(xml, "AssessmentMismatchQuestions");
                xml.Flush();
                xml.Close();
                return sb.ToString();
            }
        }

        /// <summary>
        /// Adds a serialized list of AssessmentMismatchQuestion to the incoming XML.
        /// </summary>
        /// <param name="writer"></param>
        /// <param name="elementName"></param>
        public void GetSerialization(System.Xml.XmlWriter writer, string elementName)
        {
            writer.WriteStartElement(elementName);

            // Each item writes its own "Mismatch" element; an empty list yields an empty root
            // element.
            foreach (AssessmentMismatchQuestion oMismatch in this)
                oMismatch.GetSerialization(writer);

            writer.WriteEndElement();
        }

        /// <summary>
        /// Loads a list of AssessmentMismatchQuestion from serialized XML
        /// </summary>
        /// <param name="serialization"></param>
        public void LoadSerialization(string serialization)
        {
            System.Xml.XmlDocument xmldoc = new System.Xml.XmlDocument();
            xmldoc.LoadXml(serialization);

            // LoadXml throws XmlException on malformed input before any item is added.
            LoadSerialization(xmldoc.DocumentElement);
        }

        /// <summary>
        /// Loads a list of AssessmentMismatchQuestion from serialized XML
        /// </summary>
        public void LoadSerialization(XmlNode listNode)
        {
            // Look through the child nodes.
            foreach (XmlNode node in listNode.ChildNodes)
            {
                // Skips whitespace, comments and text so only elements become items; any element
                // name is accepted, not just "Mismatch".
                if (node.NodeType == XmlNodeType.Element)
                {
                    // Appends to existing content; loading twice into the same list duplicates
                    // entries.
                    this.Add(new AssessmentMismatchQuestion(node));
                }
            }
        }

        /// <summary>
        /// Tells OptimizedSerialize() which version of binary serialization to use.
        /// </summary>
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        /// <summary>
        /// Tells OptimizedSerialize() which object type we're dealing with so
        /// it can create these objects with its special reflection.
        /// </summary>
        protected override Type ChildObjectType
        {
            // The base list uses this type to create items when reading the binary form.
            get { return typeof(AssessmentMismatchQuestion); }
        }
    }
}
