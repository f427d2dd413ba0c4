/*
 * Holds a product category ID, a product type ID, takeoff data and two sets of attribute records,
 * and converts them to and from one XML string. GetSerialization writes the two IDs first as Value
 * attributes, then each non-null collection as a wrapper element whose items write their own
 * children. LoadSerialization parses that string, dispatches on each child element of the root by
 * name and rebuilds the matching property. Properties whose elements are missing from the input
 * are left untouched.
 */
using System.Collections.Generic;
using System.Text;
using ZALDETIA.CommonLibrary;
using System.Xml;

namespace WeltaRia
{
    public class TouchQuoteParameters
    {
        public List<UnitTakeoffData> TakeOffData { get; set; }
        public int WBCProductCategoryID { get; set; }
        public int WBCProductTypeID { get; set; }
        public HashSet<WBCProductTypeToPKAttributeRecord> WBCProductTypeToPKAttributes { get; set; }
        public HashSet<WBCProductTypeToPKAttributeRecord> WBCProductCategoryToPKAttributes { get; set; }

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
			// The using block disposes the writer, and the text is taken from the StringBuilder
			// only after the block ends, so every written element is included.
			using (XmlWriter myXmlWriter = XmlWriter.Create(sb, CommonLibrary.XmlSettingHelper.GetSettings()))
            {
				myXmlWriter.WriteStartElement("TouchQuoteParameters");

				myXmlWriter.WriteStartElement("WBCProductCategoryID");
				// The two IDs are always written, so a default instance produces 0 for both.
				myXmlWriter.WriteAttributeString("Value", WBCProductCategoryID.ToString());
				myXmlWriter.WriteEndElement();

				myXmlWriter.WriteStartElement("WBCProductTypeID");
				myXmlWriter.WriteAttributeString("Value", WBCProductTypeID.ToString());
				myXmlWriter.WriteEndElement();

				// A null collection is left out entirely, while an empty one is written as an
				// empty wrapper element. On load, the first leaves the property as it was and the
				// second yields an empty collection.
				if (TakeOffData != null)
				{
					myXmlWriter.WriteStartElement("TakeOffData");
					foreach (UnitTakeoffData uto in TakeOffData)
						uto.GetSerialization(myXmlWriter);
					myXmlWriter.WriteEndElement();
				}

				if (WBCProductCategoryToPKAttributes != null)
				{
					myXmlWriter.WriteStartElement("WBCProductCategoryToPKAttributes");
					foreach (WBCProductTypeToPKAttributeRecord mapping in WBCProductCategoryToPKAttributes)
						mapping.GetSerialization(myXmlWriter);
					myXmlWriter.WriteEndElement();
				}

				if (WBCProductTypeToPKAttributes != null)
				{
					myXmlWriter.WriteStartElement("WBCProductTypeToPKAttributes");
					foreach (WBCProductTypeToPKAttributeRecord mapping in WBCProductTypeToPKAttributes)
						mapping.GetSerialization(myXmlWriter);
					myXmlWriter.WriteEndElement();
				}

				myXmlWriter.WriteEndElement();
				myXmlWriter.Flush();
			}

            return sb.ToString();
        }
        
        public void LoadSerialization(string serializedParams)
        {
            // A null or empty string is ignored and leaves every property unchanged; malformed XML
            // makes LoadXml throw.
            if (!string.IsNullOrEmpty(serializedParams))
            {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(serializedParams);
                foreach (XmlNode node in doc.DocumentElement.ChildNodes)
                {
                    if (node.NodeType == XmlNodeType.Element)
                    {
                        switch (node.Name)
                        {
                            case "WBCProductCategoryID":
                                // int.Parse throws if the text from GetAttrValue is not a whole
                                // number. Properties already read in this loop stay set and later
                                // ones stay unread.
                                WBCProductCategoryID = int.Parse(XmlUtilities.GetAttrValue(node));
                                break;
                            case "WBCProductTypeID":
                                WBCProductTypeID = int.Parse(XmlUtilities.GetAttrValue(node));
                                break;
                            case "TakeOffData":
                                if (node.ChildNodes != null)
                                {
                                    // An existing list is cleared and refilled in place, so any
                                    // code holding a reference to it sees the reloaded items.
                                    if (TakeOffData == null)
                                        TakeOffData = new List<UnitTakeoffData>();
                                    else
                                        TakeOffData.Clear();

                                    foreach (XmlNode n in node.ChildNodes)
                                        if (n.NodeType == XmlNodeType.Element && n.Name == "UnitTakeoffData")
                                        {
                                            UnitTakeoffData uto = new UnitTakeoffData();
                                            uto.LoadSerialization(n);
                                            TakeOffData.Add(uto);
                                        }
                                }
                                break;
                            case "WBCProductCategoryToPKAttributes":
                                if (node.ChildNodes != null)
                                {
                                    if (WBCProductCategoryToPKAttributes == null)
                                        WBCProductCategoryToPKAttributes = new HashSet<WBCProductTypeToPKAttributeRecord>();
                                    else
                                        WBCProductCategoryToPKAttributes.Clear();

                                    foreach (XmlNode n in node.ChildNodes)
                                        if (n.NodeType == XmlNodeType.Element && n.Name == "WBCProductTypeToPKAttributeRecord")
                                        {
                                            WBCProductTypeToPKAttributeRecord mapping = new WBCProductTypeToPKAttributeRecord();
                                            mapping.LoadSerialization(n);
                                            WBCProductCategoryToPKAttributes.Add(mapping);
                                        }
                                }
                                break;
                            case "WBCProductTypeToPKAttributes":
                                if (node.ChildNodes != null)
                                {
                                    if (WBCProductTypeToPKAttributes == null)
                                        WBCProductTypeToPKAttributes = new HashSet<WBCProductTypeToPKAttributeRecord>();
                                    else
                                        WBCProductTypeToPKAttributes.Clear();

                                    foreach (XmlNode n in node.ChildNodes)
                                        if (n.NodeType == XmlNodeType.Element && n.Name == "WBCProductTypeToPKAttributeRecord")
                                        {
                                            WBCProductTypeToPKAttributeRecord mapping = new WBCProductTypeToPKAttributeRecord();
                                            mapping.LoadSerialization(n);
                                            WBCProductTypeToPKAttributes.Add(mapping);
                                        }
                                }
                                break;
                            // Unknown element names are ignored, so extra elements in the input
                            // cause no error.
                            default:
                                break;
                        }
                    }
                }
            }
        }
    }
}
