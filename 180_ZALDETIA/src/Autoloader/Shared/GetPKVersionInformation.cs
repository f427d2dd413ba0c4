/*
 * Carries the request and response of a PK version lookup as small XML documents. The input side
 * holds a configurator Guid, a configurator version and a PK version, and the output side holds
 * one string of PK version XML. Each class writes itself with GetSerialization as a root element
 * with one child element per value. It reads itself back with LoadSerialization, whose string
 * overload parses the text and hands the root element to the node overload. Values not found in
 * the XML keep whatever the object already held.
 */
using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.Autoloader.Shared
{
    public class GetPKVersionInformationInputParams
    {
        public const string SerializationName = "GetPKVersionInformationInputParams";

        public GetPKVersionInformationInputParams()
        {
        }

        public Guid ConfiguratorID { get; set; }
        public int ConfiguratorVersion { get; set; }
        public int PKVersion { get; set; }

        public string GetSerialization()
        {
            StringBuilder returnVal = new StringBuilder();

            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;
            // The writer is not in a using block, so the Flush and Close at the end are what push
            // the buffered output into returnVal before it is read.
            XmlWriter xmlWriter = XmlWriter.Create(returnVal, settings);

            xmlWriter.WriteStartElement(SerializationName);

            xmlWriter.WriteStartElement("ConfiguratorID", null);
            // Guid.ToString gives the hyphenated form that the Guid constructor in
            // LoadSerialization parses back.
            xmlWriter.WriteString(this.ConfiguratorID.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("ConfiguratorVersion", null);
            xmlWriter.WriteString(this.ConfiguratorVersion.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("PKVersion", null);
            xmlWriter.WriteString(this.PKVersion.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteEndElement();
            xmlWriter.Flush();
            xmlWriter.Close();

            return returnVal.ToString();
        }

        public void LoadSerialization(string xml)
        {
            // Null or empty text leaves all properties unchanged, while malformed XML makes
            // LoadXml throw.
            if (string.IsNullOrEmpty(xml))
                return;

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xml);
            LoadSerialization(xmlDoc.DocumentElement);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null) return;

            int tempInt;
            // Only direct element children of the root are read. Unknown names fall out of the
            // switch and are ignored, and a repeated name overwrites the earlier value.
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    switch (node.Name)
                    {
                        case "ConfiguratorID":
                            // Unlike the integer fields, text that is not a valid Guid is not
                            // skipped; the Guid constructor throws.
                            this.ConfiguratorID = new Guid(node.InnerText);
                            continue;
                        case "ConfiguratorVersion":
                            // On a parse failure the current value is kept, e.g.
                            // <ConfiguratorVersion>x</ConfiguratorVersion> leaves
                            // ConfiguratorVersion as it was.
                            if (!int.TryParse(node.InnerText, out tempInt)) continue;
                            this.ConfiguratorVersion = tempInt;
                            continue;
                        case "PKVersion":
                            if (!int.TryParse(node.InnerText, out tempInt)) continue;
                            this.PKVersion = tempInt;
                            continue;
                    }
                }
            }
        }
    }

    public class GetPKVersionInformationOutputParams
    {
        public const string SerializationName = "GetPKVersionInformationInputParams";

        public GetPKVersionInformationOutputParams()
        {
        }

        public string PKVersionXML { get; set; }

        public string GetSerialization()
        {
            StringBuilder returnVal = new StringBuilder();

            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;
            XmlWriter xmlWriter = XmlWriter.Create(returnVal, settings);

            xmlWriter.WriteStartElement(SerializationName);

            xmlWriter.WriteStartElement("PKVersionXML", null);
            // WriteString escapes any markup in PKVersionXML so it is stored as text, and
            // InnerText in LoadSerialization returns the unescaped string. A null value writes an
            // empty element, which loads back as an empty string.
            xmlWriter.WriteString(this.PKVersionXML);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteEndElement();
            xmlWriter.Flush();
            xmlWriter.Close();

            return returnVal.ToString();
        }

        public void LoadSerialization(string xml)
        {
            if (string.IsNullOrEmpty(xml))
                return;

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xml);
            LoadSerialization(xmlDoc.DocumentElement);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null) return;

            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    switch (node.Name)
                    {
                        case "PKVersionXML":
                            this.PKVersionXML = node.InnerText;
                            continue;
                    }
                }
            }
        }
    }
}
