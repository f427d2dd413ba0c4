/*
 * Holds one answer record (a Guid, a backend name, an input name, a WindowFacing value and a
 * default-answer flag) and converts it to and from XML. GetSerialization writes an Answer element
 * with one CDATA child per property. LoadSerialization(XmlNode) looks up those same child names in
 * such an element, and AnswerList calls both methods for a whole Answers block.
 */
using System;
using System.Xml;
using ZALDETIA.CommonLibrary.Quotation;


namespace WeltaRia.XMLCustomImport
{
    /// <summary>
    /// Summary description for Answer.
    /// </summary>
    public class Answer
    {
        private Guid gID;
        public Guid ID
        {
            get { return this.gID; }
            set { this.gID = value; }
        }

        private string sBackendName = String.Empty;
        private string sInputName = String.Empty;
        private WindowFacing facing = WindowFacing.None;

        private bool bUseDefaultAnswer;

        public Answer()
        {
            // Each new instance gets a fresh Guid. LoadSerialization replaces it only when the XML
            // has an ID element, so an answer loaded without ID keeps this generated value.
            this.gID = Guid.NewGuid();
        }

        public string BackendName
        {
            get { return this.sBackendName; }
            set { this.sBackendName = value; }
        }

        public string InputName
        {
            get { return this.sInputName; }
            set { this.sInputName = value; }
        }

        public WindowFacing Facing
        {
            get { return this.facing; }
            set { this.facing = value; }
        }

        public bool UseDefaultAnswer
        {
            get { return this.bUseDefaultAnswer; }
            set { this.bUseDefaultAnswer = value; }
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument myDoc = new XmlDocument();
            myDoc.LoadXml(serialization);
        }

        public void GetSerialization(ref XmlTextWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("Answer");

            myXmlTextWriter.WriteStartElement("ID");
            myXmlTextWriter.WriteCData(this.ID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("BackendName");
            myXmlTextWriter.WriteCData(this.BackendName.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("InputName");
            myXmlTextWriter.WriteCData(this.InputName.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Facing");
            // Facing is written as its underlying integer, and the reader turns it back into the
            // enum with Int32.Parse and a cast.
            myXmlTextWriter.WriteCData(((int)this.Facing).ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("UseDefaultAnswer");
            myXmlTextWriter.WriteCData(this.UseDefaultAnswer.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(XmlNode node)
        {
            XmlNode myNode = node.SelectSingleNode("ID");
            if (myNode != null)
            {
                this.gID = new Guid(myNode.InnerText);
            }

            // BackendName and InputName are read without a null check, so an element lacking
            // either child throws NullReferenceException. ID, Facing and UseDefaultAnswer simply
            // keep their current values when absent.
            myNode = node.SelectSingleNode("BackendName");
            this.sBackendName = myNode.InnerText;
            
            myNode = node.SelectSingleNode("InputName");
            this.sInputName = myNode.InnerText;

            myNode = node.SelectSingleNode("Facing");
            if (myNode != null)
            {
                this.Facing = (WindowFacing)Int32.Parse(myNode.InnerText);
            }
            
            myNode = node.SelectSingleNode("UseDefaultAnswer");
            if (myNode != null)
            {
                // Boolean.Parse accepts True or False in any case, which matches what
                // bool.ToString writes. Any other text throws FormatException.
                this.UseDefaultAnswer = Boolean.Parse(myNode.InnerText);
            }
        }
    }
}
