/*
 * Holds one named value with a long ID, a name, a decimal and a string, and converts it to and
 * from XML and a versioned binary stream. GetSerialization writes all four properties as child
 * elements of one element. Either LoadSerialization overload reads them back by name. The binary
 * pair writes and reads the same four fields in a fixed order, after a version number.
 * ResetFieldsForCopy works with Clone so that a copy can be given an ID of 0.
 */
using System;
using System.Xml;
using WeltaRia.WebCommon;
using System.Globalization;
namespace ZALDETIA.CommonLibrary.Quotation
{
    public class TouchQuoteLineItemMasterTakeoffData : WELLERIABinarySerialization
    {
        public TouchQuoteLineItemMasterTakeoffData()
        {
        }

        public TouchQuoteLineItemMasterTakeoffData(long id, string name, decimal numericValue, string stringValue)
	    {
            ID = id;
            Name = name;
            NumericValue = numericValue;
            StringValue = stringValue;
	    }

        public long ID { get; set; }
        public string Name { get; set; }
        public decimal NumericValue { get; set; }
        public string StringValue { get; set; }

        /// <summary>
        /// Sets only ID to 0; the name and both values are kept.
        /// </summary>
        public void ResetFieldsForCopy()
        {
            ID = 0;
        }

        /// <summary>
        /// Writes all four properties every time, whatever their values, and forHistory does not
        /// change the output. A null string becomes an empty element that reloads as an empty
        /// string.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter, bool forHistory)
        {
            myXmlTextWriter.WriteStartElement("TouchQuoteLineItemMasterTakeoffData");
            IFormatProvider cultureInfo = CultureInfo.InvariantCulture;
            myXmlTextWriter.WriteStartElement("ID");
            myXmlTextWriter.WriteString((ID).ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("Name");
            myXmlTextWriter.WriteString(Name);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("NumericValue");
            // The invariant culture fixes the decimal separator as a point, so 12.5 is written as
            // "12.5" on any machine and is parsed back by the matching invariant Decimal.Parse.
            myXmlTextWriter.WriteString((NumericValue).ToString(cultureInfo));
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("StringValue");
            myXmlTextWriter.WriteString(StringValue);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(string serialization)
        {
            // Create a new XMLDocument and load in the binary serialization XML.
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement);
        }

        /// <summary>
        /// node must be the data element itself, since only its direct children are read.
        /// Non-element nodes and unknown names are skipped, and a missing element leaves its
        /// property as it was.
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
                            // Throws on blank or non-numeric text, as does the decimal parse
                            // below; elements already read stay applied.
                            ID = Int64.Parse(SelectedValue);
                            break;
                        case "Name":
                            Name = SelectedValue;
                            break;
                        case "NumericValue":
                            NumericValue = Decimal.Parse(SelectedValue, iCul);
                            break;
                        case "StringValue":
                            StringValue = SelectedValue;
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Written ahead of the fields and compared on read; a stream carrying another version
        /// throws before any property is set.
        /// </summary>
        const short m_iBinarySerializeVersion = 1;
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(ID);
            writer.Write(Name);
            writer.Write(NumericValue);
            writer.Write(StringValue);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short readVersion = reader.ReadOptimizedInt16();
            if (readVersion != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            // The read order and types must match the writes: a long, a string, a decimal, then a
            // string.
            ID = reader.ReadInt64();
            Name = reader.ReadString();
            NumericValue = reader.ReadDecimal();
            StringValue = reader.ReadString();
            // The reader is closed only when this object is loaded on its own, not when a parent
            // passes it in.
            if (!CalledFromParent) reader.Close();
        }
   
        /// <summary>
        /// Copies all four properties into a new object, so later edits to either object do not
        /// affect the other.
        /// </summary>
        public TouchQuoteLineItemMasterTakeoffData Clone()
        {
            TouchQuoteLineItemMasterTakeoffData ReturnObject = new TouchQuoteLineItemMasterTakeoffData();
            ReturnObject.ID = this.ID;
            ReturnObject.Name = this.Name;
            ReturnObject.NumericValue = this.NumericValue;
            ReturnObject.StringValue = this.StringValue;
            return ReturnObject;
        }
    }
}
