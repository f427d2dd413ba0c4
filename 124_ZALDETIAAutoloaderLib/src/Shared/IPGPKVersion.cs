/*
 * Maps brand names to PK version numbers and serializes single mappings and lists of them as XML
 * strings. BrandPKVersionMappingList writes each mapping's own output inside a
 * BrandPKVersionMappingList element. Its loader walks the parsed document and has each new mapping
 * read one child node. ImageReleaseVersion only holds data and has no serialization.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Globalization;
using System.IO;
using System.Text;
namespace ZALDETIA.AutoloaderLib.Shared
{
    public class BrandPKVersionMapping
    {
        public string BrandName { get; set; }
        public Int32 PKVersion { get; set; }

        public string GetSerialization()
        {
            StringBuilder oStringBuilder = new StringBuilder();
            XmlWriterSettings oXmlSettings = new XmlWriterSettings();
            oXmlSettings.Indent = true;
            oXmlSettings.OmitXmlDeclaration = true;
            using (XmlWriter oXmlWriter = XmlWriter.Create(oStringBuilder, oXmlSettings))
            {
                IFormatProvider provider = CultureInfo.InvariantCulture;
                oXmlWriter.WriteStartElement("BrandPKVersionMapping");

                oXmlWriter.WriteStartElement("BrandName", null);
                // A null BrandName writes no text and leaves an empty element, which reads back as
                // an empty string, not null.
                oXmlWriter.WriteString(this.BrandName);
                oXmlWriter.WriteEndElement();

                oXmlWriter.WriteStartElement("PKVersion", null);
                oXmlWriter.WriteString(this.PKVersion.ToString());
                oXmlWriter.WriteEndElement();

                oXmlWriter.WriteEndElement();
            }
            return oStringBuilder.ToString();
        }


        public void LoadSerialization(string serializedInput)
        {
            if (string.IsNullOrEmpty(serializedInput))
                return;
            XmlDocument x = new XmlDocument();
            x.LoadXml(serializedInput);
            LoadSerialization(x.DocumentElement);
        }


        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null)
                return;

            foreach (XmlNode oXmlNode in rootNode.ChildNodes)
            {
                if (oXmlNode.NodeType == XmlNodeType.Element)
                {
                    // Names are lowercased before matching, so "BrandName", "brandname" and
                    // "BRANDNAME" all set the same property.
                    string refinedElementName = oXmlNode.Name.ToLower();
                    switch (refinedElementName)
                    {
                        case "brandname":
                            {
                                this.BrandName = oXmlNode.InnerText;
                                break;
                            }
                        case "pkversion":
                            {
                                Int32 iResult = 0;
                                // Text that is not an integer leaves PKVersion at its previous
                                // value, which is zero on a new mapping.
                                if (Int32.TryParse(oXmlNode.InnerText, out iResult))
                                {
                                    this.PKVersion = iResult;
                                }
                                break;
                            }

                    }
                }
            }
        }


    }

    public class BrandPKVersionMappingList : List<BrandPKVersionMapping>
    {
        public string GetSerialization()
        {
            StringBuilder oStringBuilder = new StringBuilder();
            XmlWriterSettings oXmlSettings = new XmlWriterSettings();
            oXmlSettings.Indent = true;
            oXmlSettings.OmitXmlDeclaration = true;
            using (XmlWriter wr = XmlWriter.Create(oStringBuilder, oXmlSettings))
            {
                wr.WriteStartElement("BrandPKVersionMappingList");
                foreach (BrandPKVersionMapping map in this)
                {
                    // Each mapping's fragment has no XML declaration, which lets it be pasted raw
                    // inside the list element.
                    wr.WriteRaw(map.GetSerialization());
                }
                wr.WriteEndElement();

            }
            return oStringBuilder.ToString();
        }

        public void LoadSerialization(string serializedInput)
        {
            if (string.IsNullOrEmpty(serializedInput))
                return;
            XmlDocument x = new XmlDocument();
            x.LoadXml(serializedInput);

            // Walks the document's top-level nodes instead of DocumentElement and turns each child
            // of those nodes into one mapping. With the usual single root element this gives one
            // mapping per child of the root, appended to the existing items.
            foreach (XmlNode doc in x.ChildNodes)
            {
                foreach (XmlNode rootNode in doc.ChildNodes)
                {
                    BrandPKVersionMapping map = new BrandPKVersionMapping();
                    map.LoadSerialization(rootNode);
                    this.Add(map);

                }

            }
        }
    }

    public class ImageReleaseVersion
    {
        public string ZipFileName { get; set; }
        public Int32 Version { get; set; }
        public byte Type { get; set; }
    }
}
