/*
 * Holds eleven values (product category and type codes, a brand ID, an opening condition, a
 * location, two Guids, a line number and three texts) and converts them to and from XML and a
 * versioned binary stream. The XML form is sparse: each property is written only when it differs
 * from its unset value. The reader leaves any missing property untouched, so a reload into a new
 * object restores the defaults. HasData applies its own test of "unset" to decide whether anything
 * is present. The binary form always writes all eleven properties in one fixed order.
 */
using System;
using System.Xml;
using WeltaRia.WebCommon;
using System.Globalization;
namespace ZALDETIA.CommonLibrary.Quotation
{
    public class TouchQuoteLineItemMasterTabletInformation : WELLERIABinarySerialization
    {
        /// <summary>
        /// ManufacturerBrandID starts at -1, the value GetSerialization leaves out; the other ints
        /// start at 0, the Guids at Guid.Empty and the strings at null.
        /// </summary>
        public TouchQuoteLineItemMasterTabletInformation() 
        {
            this.ManufacturerBrandID = -1;
        }

        public int ManufacturerBrandID { get; set; }
        public int WBCProductCategory { get; set; }
        public int WBCProductType { get; set; }
        public int OpeningCondition { get; set; }
        public string Location { get; set; }
        public System.Guid QuoteLineOptionID { get; set; }
        public System.Guid QuoteLineGroupID { get;  set; }
        public int LineNumber { get; set; }
        public string OpeningConditionText { get; set; }
        public string WBCProductTypeText { get; set; }
        public string ItemName { get; set; }

        /// <summary>
        /// Returns true at the first property that holds a set value and false when none does. Ints
        /// other than the brand ID count when above 0, strings when non-empty and Guids when not
        /// empty. For example, a new object gives false, and setting only LineNumber to 3 gives
        /// true.
        /// </summary>
        public bool HasData()
        {
            // The brand ID counts only when it is above 1, so -1, 0 and 1 all read as no data
            // here, even though GetSerialization writes 0 and 1.
            if (ManufacturerBrandID > 1)
                return true;
            if (WBCProductCategory > 0)
                return true;
            if (WBCProductType > 0)
                return true;
            if (!string.IsNullOrEmpty(Location))
                return true;
            if (OpeningCondition > 0)
                return true;
            if (!string.IsNullOrEmpty(OpeningConditionText))
                return true;
            if (QuoteLineOptionID != Guid.Empty)
                return true;
            if (QuoteLineGroupID != Guid.Empty)
                return true;
            if (!string.IsNullOrEmpty(WBCProductTypeText))
                return true;
            if (!string.IsNullOrEmpty(ItemName))
                return true;
            if (LineNumber > 0)
                return true;
            return false;
        }

        /// <summary>
        /// Clears only LineNumber; at 0 it is left out of the XML and no longer counts in HasData.
        /// </summary>
        public void ResetFieldsForCopy()
        {
            LineNumber = 0;
        }

        /// <summary>
        /// Always writes the outer element, even when no property is set, and forHistory does not
        /// change the output. Each child is written under the same test HasData uses, except for
        /// the brand ID. The reader matches children by name, so it does not depend on this order.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter, bool forHistory)
        {
            myXmlTextWriter.WriteStartElement("TouchQuoteLineItemMasterTabletInformation");
            IFormatProvider cultureInfo = CultureInfo.InvariantCulture;
            if (!string.IsNullOrEmpty(Location))
            {
                myXmlTextWriter.WriteStartElement("Location");
                myXmlTextWriter.WriteString((Location).ToString());
                myXmlTextWriter.WriteEndElement();
            }
            // Written for any value of 0 or above; the constructor default of -1 is left out, so a
            // reload into a new object keeps -1.
            if (ManufacturerBrandID > -1)
            {
                myXmlTextWriter.WriteStartElement("ManufacturerBrandID");
                myXmlTextWriter.WriteString((ManufacturerBrandID).ToString(cultureInfo));
                myXmlTextWriter.WriteEndElement();
            }
            if (OpeningCondition > 0)
            {
                myXmlTextWriter.WriteStartElement("OpeningCondition");
                myXmlTextWriter.WriteString((OpeningCondition).ToString(cultureInfo));
                myXmlTextWriter.WriteEndElement();
            }
            if (!string.IsNullOrEmpty(OpeningConditionText))
            {
                myXmlTextWriter.WriteStartElement("OpeningConditionText");
                myXmlTextWriter.WriteString((OpeningConditionText).ToString());
                myXmlTextWriter.WriteEndElement();
            }
            // Guids are written in their default hyphenated format, which the Guid string
            // constructor in LoadSerialization parses back.
            if (QuoteLineOptionID != Guid.Empty)
            {
                myXmlTextWriter.WriteStartElement("QuoteLineOptionID");
                myXmlTextWriter.WriteString((QuoteLineOptionID).ToString());
                myXmlTextWriter.WriteEndElement();
            }
            if (QuoteLineGroupID != Guid.Empty)
            {
                myXmlTextWriter.WriteStartElement("QuoteLineGroupID");
                myXmlTextWriter.WriteString((QuoteLineGroupID).ToString());
                myXmlTextWriter.WriteEndElement();
            }
            if (WBCProductCategory > 0)
            {
                myXmlTextWriter.WriteStartElement("WBCProductCategory");
                myXmlTextWriter.WriteString((WBCProductCategory).ToString(cultureInfo));
                myXmlTextWriter.WriteEndElement();
            }
            if (WBCProductType > 0)
            {
                myXmlTextWriter.WriteStartElement("WBCProductType");
                myXmlTextWriter.WriteString((WBCProductType).ToString(cultureInfo));
                myXmlTextWriter.WriteEndElement();
            }
            if (!string.IsNullOrEmpty(WBCProductTypeText))
            {
                myXmlTextWriter.WriteStartElement("WBCProductTypeText");
                myXmlTextWriter.WriteString((WBCProductTypeText).ToString());
                myXmlTextWriter.WriteEndElement();
            }
            if (!string.IsNullOrEmpty(ItemName))
            {
                myXmlTextWriter.WriteStartElement("ItemName");
                myXmlTextWriter.WriteString((ItemName).ToString());
                myXmlTextWriter.WriteEndElement();
            }
            if (LineNumber > 0)
            {
                myXmlTextWriter.WriteStartElement("LineNumber");
                myXmlTextWriter.WriteString(LineNumber.ToString());
                myXmlTextWriter.WriteEndElement();
            }
            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// The root element of the string may be the information element itself or a parent that
        /// contains it directly.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            // Create a new XMLDocument and load in the binary serialization XML.
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement);
        }

        /// <summary>
        /// Expects node to be, or to contain, a TouchQuoteLineItemMasterTabletInformation element.
        /// If there is none, nothing is loaded.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            IFormatProvider iCul = CultureInfo.InvariantCulture;
            // Matching the node's own name first lets callers pass either the element written by
            // GetSerialization or its direct parent; deeper nesting is not searched, and the
            // method returns without changes when neither matches.
            XmlNode aNode = node.Name == "TouchQuoteLineItemMasterTabletInformation" ? node : node.SelectSingleNode("TouchQuoteLineItemMasterTabletInformation");
            if (aNode == null)
                return;
            // Only elements are read; a property without an element keeps its current value, so
            // loading into a reused object can leave earlier values in place.
            foreach (XmlNode childNode in aNode.ChildNodes)
            {
                if (childNode.NodeType == XmlNodeType.Element)
                {
                    string SelectedValue = childNode.InnerText;
                    switch (childNode.Name)
                    {
                        case "Location":
                            Location = SelectedValue;
                            break;
                        case "ManufacturerBrandID":
                            // Int32.Parse with the invariant culture throws on empty or
                            // non-numeric text, as do the other int fields and the Guid
                            // constructor below; properties read before the failing element stay
                            // applied.
                            ManufacturerBrandID = Int32.Parse(SelectedValue, iCul);
                            break;
                        case "OpeningCondition":
                            OpeningCondition = Int32.Parse(SelectedValue, iCul);
                            break;
                        case "OpeningConditionText":
                            OpeningConditionText = SelectedValue;
                            break;
                        case "QuoteLineOptionID":
                            QuoteLineOptionID = new Guid(SelectedValue);
                            break;
                        case "QuoteLineGroupID":
                            QuoteLineGroupID = new Guid(SelectedValue);
                            break;
                        case "WBCProductCategory":
                            WBCProductCategory = Int32.Parse(SelectedValue, iCul);
                            break;
                        case "WBCProductType":
                            WBCProductType = Int32.Parse(SelectedValue, iCul);
                            break;
                        case "WBCProductTypeText":
                            WBCProductTypeText = SelectedValue;
                            break;
                        case "ItemName":
                            ItemName = SelectedValue;
                            break;
                        case "LineNumber":
                            // LineNumber alone tolerates bad text: it is reset to 0 first and
                            // replaced only when the text parses. So "12" gives 12, while "abc" or
                            // an empty element gives 0 without throwing.
                            LineNumber = 0;
                            // Protect from corrupted value that can exist in database
                            int iTemp = 0;
                            if (int.TryParse(SelectedValue, out iTemp))
                            {
                                LineNumber = iTemp;
                            }
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Written first in the binary stream and checked on read; a stream with any other version
        /// throws before any field is read.
        /// </summary>
        const short m_iBinarySerializeVersion = 1;
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            // Unlike the XML form, every property is written here, including unset ones, so the
            // read side can rely on a fixed layout.
            writer.Write(Location);
            writer.Write(ManufacturerBrandID);
            writer.Write(OpeningCondition);
            writer.Write(OpeningConditionText);
            writer.Write(QuoteLineOptionID);
            writer.Write(QuoteLineGroupID);
            writer.Write(WBCProductCategory);
            writer.Write(WBCProductType);
            writer.Write(WBCProductTypeText);
            writer.Write(ItemName);
            writer.Write(LineNumber);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short readVersion = reader.ReadOptimizedInt16();
            if (readVersion != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            // The read order and types mirror the writes exactly: a string, three ints, a string,
            // two Guids, two ints, two strings and an int. A mismatch in either order or type
            // shifts every later value.
            Location = reader.ReadString();
            ManufacturerBrandID = reader.ReadInt32();
            OpeningCondition = reader.ReadInt32();
            OpeningConditionText = reader.ReadString();
            QuoteLineOptionID = reader.ReadGuid();
            QuoteLineGroupID = reader.ReadGuid();
            WBCProductCategory = reader.ReadInt32();
            WBCProductType = reader.ReadInt32();
            WBCProductTypeText = reader.ReadString();
            ItemName = reader.ReadString();
            LineNumber = reader.ReadInt32();
            // Closes the reader only for a standalone load; when CalledFromParent is true, the
            // reader stays open for the caller.
            if (!CalledFromParent) reader.Close();
        }
    
        /// <summary>
        /// Sets all eleven properties, so the source's brand ID replaces the -1 the constructor
        /// sets.
        /// </summary>
        public TouchQuoteLineItemMasterTabletInformation Clone()
        {
            TouchQuoteLineItemMasterTabletInformation ReturnObject = new TouchQuoteLineItemMasterTabletInformation();
            ReturnObject.Location = this.Location;
            ReturnObject.ManufacturerBrandID = this.ManufacturerBrandID;
            ReturnObject.OpeningCondition = this.OpeningCondition;
            ReturnObject.OpeningConditionText = this.OpeningConditionText;
            ReturnObject.QuoteLineOptionID = this.QuoteLineOptionID;
            ReturnObject.QuoteLineGroupID = this.QuoteLineGroupID;
            ReturnObject.WBCProductCategory = this.WBCProductCategory;
            ReturnObject.WBCProductType = this.WBCProductType;
            ReturnObject.WBCProductTypeText = this.WBCProductTypeText;
            ReturnObject.ItemName = this.ItemName;
            ReturnObject.LineNumber = this.LineNumber;
            return ReturnObject;
        }
    }
}
