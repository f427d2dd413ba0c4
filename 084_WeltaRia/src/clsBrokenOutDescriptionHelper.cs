/*
 * Turns a list of description blocks into one XML string and parses such a string back into new
 * objects. The two methods must agree on element and attribute names, so a change to one needs the
 * same change in the other. Writing turns null fields into empty attributes, so a round trip gives
 * empty strings where nulls were.
 */
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary.NameValue;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Writes broken-out descriptions to the XML kept in a line item's DescriptionXML and reads them
    /// back: a BrokenOutDescriptions element holding one BrokenOutDescription (Header, Title and Tag
    /// attributes) per block, each with one NameValue (Name, Value) per pair.
    /// </summary>
    public static class clsBrokenOutDescriptionHelper
    {
        public static string GetSerialization(List<clsBrokenOutDescription> descriptions, bool omitXmlDeclaration)
        {
            StringBuilder sb = new StringBuilder();
            // Writing into a StringBuilder makes any declaration name utf-16 as its encoding.
            XmlWriterSettings settings = new XmlWriterSettings { OmitXmlDeclaration = omitXmlDeclaration };
            using (XmlWriter writer = XmlWriter.Create(sb, settings))
            {
                writer.WriteStartElement("BrokenOutDescriptions");
                // A null or empty list still writes an empty root element, which LoadSerialization
                // reads back as an empty list.
                if (descriptions != null)
                {
                    foreach (clsBrokenOutDescription description in descriptions)
                    {
                        writer.WriteStartElement("BrokenOutDescription");
                        writer.WriteAttributeString("Header", description.Header ?? string.Empty);
                        writer.WriteAttributeString("Title", description.Title ?? string.Empty);
                        writer.WriteAttributeString("Tag", description.Tag ?? string.Empty);
                        if (description.NameValueList != null)
                        {
                            foreach (clsNameValue nameValue in description.NameValueList)
                            {
                                writer.WriteStartElement("NameValue");
                                writer.WriteAttributeString("Name", nameValue.Name ?? string.Empty);
                                writer.WriteAttributeString("Value", nameValue.Value ?? string.Empty);
                                writer.WriteEndElement();
                            }
                        }
                        writer.WriteEndElement();
                    }
                }
                writer.WriteEndElement();
            }
            // The string is read only after the using block, because disposing the writer flushes
            // what it holds into the builder.
            return sb.ToString();
        }

        /// <summary>The descriptions in the XML; an empty list for no XML.</summary>
        public static List<clsBrokenOutDescription> LoadSerialization(string xml)
        {
            List<clsBrokenOutDescription> descriptions = new List<clsBrokenOutDescription>();
            // Null or empty input returns the empty list without parsing. Other text that is not
            // well-formed XML makes LoadXml throw.
            if (string.IsNullOrEmpty(xml))
            {
                return descriptions;
            }
            XmlDocument document = new XmlDocument();
            document.LoadXml(xml);
            // This relative path matches only direct children of the root, and the root's own name
            // is never checked.
            foreach (XmlNode node in document.DocumentElement.SelectNodes("BrokenOutDescription"))
            {
                clsBrokenOutDescription description = new clsBrokenOutDescription();
                // A missing attribute yields null here, whereas the writer always writes every
                // attribute.
                description.Header = node.Attributes["Header"]?.Value;
                description.Title = node.Attributes["Title"]?.Value;
                description.Tag = node.Attributes["Tag"]?.Value;
                foreach (XmlNode pair in node.SelectNodes("NameValue"))
                {
                    // Pairs are added in document order, so the list keeps the written order.
                    description.NameValueList.Add(new clsNameValue(pair.Attributes["Name"]?.Value, pair.Attributes["Value"]?.Value));
                }
                descriptions.Add(description);
            }
            return descriptions;
        }
    }
}
