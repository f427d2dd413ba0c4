/*
 * Holds one record made of a long ID and four strings (unit, question, current answer and
 * preference answer) and converts it to and from XML and a versioned binary stream.
 * GetSerialization writes the record as one element with a child element per property. Either
 * LoadSerialization overload reads those children back by name. The binary pair writes and reads
 * the same five fields in one fixed order, after a version number. Clone and ResetFieldsForCopy
 * together let a caller make a copy whose ID is cleared.
 */
using System;
using System.Xml;
using WeltaRia.WebCommon;
using System.Globalization;
namespace ZALDETIA.CommonLibrary.Quotation
{
    public class TouchQuoteLineItemMasterMisMatch : WELLERIABinarySerialization
    {
        public TouchQuoteLineItemMasterMisMatch() { }

        public TouchQuoteLineItemMasterMisMatch(long id, 
                                                string unit,
                                                string question,
                                                string currentAnswer,
                                                string preferenceAnswer)
        {
            this.ID = id;
            this.Unit = unit;
            this.Question = question;
            this.CurrentAnswer = currentAnswer;
            this.PreferenceAnswer = preferenceAnswer;
        }

        public long ID { get; set; }
        public string Unit { get; set; }
        public string Question { get; set; }
        public string CurrentAnswer { get; set; }
        public string PreferenceAnswer { get; set; }

        /// <summary>
        /// Clears only the ID, setting it to 0; the unit, the question and both answers stay as
        /// they are.
        /// </summary>
        public void ResetFieldsForCopy()
        {
            ID = 0;
        }

        /// <summary>
        /// Writes the five properties in a fixed order, and forHistory does not change the output.
        /// A null string property becomes an empty element, which LoadSerialization reads back as
        /// an empty string rather than null.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter, bool forHistory)
        {
            myXmlTextWriter.WriteStartElement("TouchQuoteLineItemMasterMisMatch");
            IFormatProvider cultureInfo = CultureInfo.InvariantCulture;
            myXmlTextWriter.WriteStartElement("ID");
            myXmlTextWriter.WriteString((ID).ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("CurrentAnswer");
            myXmlTextWriter.WriteString(CurrentAnswer);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("PreferenceAnswer");
            myXmlTextWriter.WriteString(PreferenceAnswer);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("Question");
            myXmlTextWriter.WriteString(Question);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("Unit");
            myXmlTextWriter.WriteString(Unit);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// The string must be well-formed XML whose root element holds the property elements as
        /// direct children; LoadXml throws otherwise.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            // Create a new XMLDocument and load in the binary serialization XML.
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement);
        }

        /// <summary>
        /// Reads only the direct children of node, so node must be the record element itself, not a
        /// parent. Non-element nodes and unknown names are skipped, and a property with no element
        /// keeps its current value.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            IFormatProvider iCul = CultureInfo.InvariantCulture;
            foreach (XmlNode childNode in node.ChildNodes)
            {
                if (childNode.NodeType == XmlNodeType.Element)
                {
                    string SelectedValue = childNode.InnerText;
                    switch (childNode.Name)
                    {
                        case "ID":
                            // Int64.Parse throws on empty or non-numeric text, so a blank ID
                            // element stops the load partway, with earlier elements already
                            // applied.
                            ID = Int64.Parse(SelectedValue);
                            break;
                        case "CurrentAnswer":
                            CurrentAnswer = SelectedValue;
                            break;
                        case "PreferenceAnswer":
                            PreferenceAnswer = SelectedValue;
                            break;
                        case "Question":
                            Question = SelectedValue;
                            break;
                        case "Unit":
                            Unit = SelectedValue;
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Written first in every binary stream and compared on read, so a stream carrying any
        /// other version number is rejected.
        /// </summary>
        const short m_iBinarySerializeVersion = 1;
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(ID);
            writer.Write(CurrentAnswer);
            writer.Write(PreferenceAnswer);
            writer.Write(Question);
            writer.Write(Unit);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // The version is read before any field, so a mismatch throws before the object is
            // changed.
            short readVersion = reader.ReadOptimizedInt16();
            if (readVersion != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            // Fields are read in exactly the order and types GetBinarySerialization writes them;
            // changing one side alone shifts every later value.
            ID = reader.ReadInt64();
            CurrentAnswer = reader.ReadString();
            PreferenceAnswer = reader.ReadString();
            Question = reader.ReadString();
            Unit = reader.ReadString();
            // Only a standalone load closes the reader; when CalledFromParent is true, the reader
            // is left open for the caller that passed it in.
            if (!CalledFromParent) reader.Close();
        }
  
        /// <summary>
        /// Copies all five properties into a new object; the strings are shared by reference, and
        /// because strings are immutable they cannot change through the copy.
        /// </summary>
        public TouchQuoteLineItemMasterMisMatch Clone()
        {
            TouchQuoteLineItemMasterMisMatch ReturnObject = new TouchQuoteLineItemMasterMisMatch();
            ReturnObject.ID = this.ID;
            ReturnObject.CurrentAnswer = this.CurrentAnswer;
            ReturnObject.PreferenceAnswer = this.PreferenceAnswer;
            ReturnObject.Question = this.Question;
            ReturnObject.Unit = this.Unit;
            return ReturnObject;
        }
    }
}
