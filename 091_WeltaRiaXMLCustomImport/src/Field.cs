/*
 * Represents one field of an import file: a Guid, a display name, a required flag, a FieldTypes
 * value and its questions. GetSerialization(ref) writes the ID and then a Questions block through
 * QuestionList. LoadSerialization(XmlNode) reads ID, Type, Required and Questions from the
 * enclosing element, which FieldList writes as Field. CompareTo orders fields by display name so
 * that FieldList can sort them.
 */
using System;
using System.IO;
using System.Xml;

namespace WeltaRia.XMLCustomImport
{
    /// <summary>
    /// Summary description for Field.
    /// </summary>
    public class Field : IComparable
    {
        private Guid gID;
        private string sDisplayName = String.Empty;
        private bool bRequired;
        private FieldTypes eFieldType = FieldTypes.Question;
        private QuestionList alQuestionList;

        public Field()
        {
            this.alQuestionList = new QuestionList();
            this.gID = Guid.NewGuid();
        }

        public Guid ID
        {
            get { return this.gID; }
            set { this.gID = value; }
        }

        public string DisplayName
        {
            get { return this.sDisplayName; }
            set { this.sDisplayName = value; }
        }

        public bool Required
        {
            get { return this.bRequired; }
            set { this.bRequired = value; }
        }

        public FieldTypes FieldType
        {
            get { return this.eFieldType; }
            set { this.eFieldType = value; }
        }

        public QuestionList Questions
        {
            get { return this.alQuestionList; }
            set { this.alQuestionList = value; }
        }

        public string GetSerialization()
        {
            XmlTextWriter myXmlTextWriter = null;
            byte[] arrByte = null;

            MemoryStream arrMemStream = new MemoryStream();

            myXmlTextWriter = new XmlTextWriter(arrMemStream, null);
            myXmlTextWriter.Formatting = Formatting.Indented;

            this.GetSerialization(ref myXmlTextWriter);

            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();

            arrByte = arrMemStream.ToArray();

            return System.Text.Encoding.UTF8.GetString(arrByte);
        }

        public void GetSerialization(ref XmlTextWriter myXmlTextWriter)
        {
            // No wrapper element is written here, because FieldList encloses this output in its
            // own Field element.
            myXmlTextWriter.WriteStartElement("ID");
            myXmlTextWriter.WriteCData(this.ID.ToString());
            myXmlTextWriter.WriteEndElement();

            this.Questions.GetSerialization(ref myXmlTextWriter);
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument myDoc = new XmlDocument();
            myDoc.LoadXml(serialization);
        }

        public void LoadSerialization(XmlNode node)
        {
            XmlNode myNode = node.SelectSingleNode("ID");
            if (myNode != null)
            {
                this.ID = new Guid(myNode.InnerText);
            }
            myNode = node.SelectSingleNode("Type");
            if (myNode != null)
            {
                this.eFieldType = (FieldTypes)Int32.Parse(myNode.InnerText);
            }
            myNode = node.SelectSingleNode("Required");
            if (myNode != null)
            {
                this.bRequired = Boolean.Parse(myNode.InnerText);
            }
            myNode = node.SelectSingleNode("Questions");
            if (myNode != null)
            {
                // The Questions node is turned back into a string and parsed again by
                // QuestionList, which appends to the existing list.
                this.alQuestionList.LoadSerialization(myNode.OuterXml);
            }
        }

        // implementation of the IComparable interface, used by the sorting method
        public int CompareTo(object obj)
        {
            if (!(obj is Field))
                throw new InvalidCastException("This object is not of type Field");
            Field myField = (Field)obj;
            // String.Compare is culture-sensitive and ranks null below any string. For example,
            // "Alpha" against "beta" gives a negative value.
            return String.Compare(this.DisplayName, myField.DisplayName);
        }
    }
}
