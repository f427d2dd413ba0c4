/*
 * Defines request and response payloads for two service calls, one for PK version information and
 * one for a PK DLL list, and converts each to and from an XML string. Input classes carry a
 * configurator GUID and version numbers. Output classes carry one string of serialized data, which
 * is escaped as element text when written and restored through InnerText when read. Each
 * LoadSerialization accepts either the string or a parsed node, matches child element names
 * exactly, and does not check the root element's name.
 */
using System;
using System.Xml;
using System.Text;

namespace ZALDETIA.AutoloaderLib.Shared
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
        /// <summary>
        /// Writes an indented fragment with no XML declaration: root element, then ConfiguratorID,
        /// ConfiguratorVersion and PKVersion.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder oStringBuilder = new StringBuilder();
            XmlWriterSettings oXmlSettings = new XmlWriterSettings();
            oXmlSettings.Indent = true;
            oXmlSettings.OmitXmlDeclaration = true;
            XmlWriter oXmlWriter = XmlWriter.Create(oStringBuilder, oXmlSettings);
            oXmlWriter.WriteStartElement(SerializationName);

            oXmlWriter.WriteStartElement("ConfiguratorID", null);
            // The GUID is written in its default hyphenated form, which the Guid constructor in
            // LoadSerialization parses back.
            oXmlWriter.WriteString(ConfiguratorID.ToString());
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("ConfiguratorVersion", null);
            oXmlWriter.WriteString(this.ConfiguratorVersion.ToString());
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("PKVersion", null);
            oXmlWriter.WriteString(this.PKVersion.ToString());
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteEndElement();

            // The writer is not in a using block, so this Flush and Close push all buffered output
            // into the builder; reading the builder before them could return a cut-off fragment.
            oXmlWriter.Flush();
            oXmlWriter.Close();
            return oStringBuilder.ToString();
        }

        /// <summary>
        /// Null or empty text leaves the object unchanged, and malformed XML throws from LoadXml.
        /// </summary>
        public void LoadSerialization(string xml)
        {
            if (string.IsNullOrEmpty(xml))
                return;
            XmlDocument x = new XmlDocument();
            x.LoadXml(xml);
            LoadSerialization(x.DocumentElement);
        }

        /// <summary>
        /// Only elements that are present overwrite properties, and unknown elements and text nodes
        /// are skipped.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null)
                return;

            foreach (XmlNode oXmlNode in rootNode.ChildNodes)
            {
                if (oXmlNode.NodeType == XmlNodeType.Element)
                {
                    string xmlElementName = oXmlNode.Name;
                    switch (xmlElementName)
                    {

                        case "ConfiguratorID":
                            {
                                // Unlike the numeric fields, the GUID is parsed with no guard, so
                                // empty or malformed text throws FormatException and the remaining
                                // elements go unread.
                                this.ConfiguratorID = new Guid(oXmlNode.InnerText);
                                break;
                            }

                        case "ConfiguratorVersion":
                            {
                                int result;
                                // Text that is not an integer leaves ConfiguratorVersion unchanged
                                // instead of throwing.
                                if (int.TryParse(oXmlNode.InnerText, out result))
                                {
                                    this.ConfiguratorVersion = result;
                                }
                                break;
                            }
                        case "PKVersion":
                            {
                                int result;
                                if (int.TryParse(oXmlNode.InnerText, out result))
                                {
                                    this.PKVersion = result;
                                }
                                break;
                            }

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
            StringBuilder oStringBuilder = new StringBuilder();
            XmlWriterSettings oXmlSettings = new XmlWriterSettings();
            oXmlSettings.Indent = true;
            oXmlSettings.OmitXmlDeclaration = true;
            XmlWriter oXmlWriter = XmlWriter.Create(oStringBuilder, oXmlSettings);
            oXmlWriter.WriteStartElement(SerializationName);

            oXmlWriter.WriteStartElement("PKVersionXML", null);
            // The payload is stored as text, so any XML in it is escaped, "<a/>" becoming
            // "&lt;a/&gt;", rather than nested as elements. A null value writes an empty element.
            oXmlWriter.WriteString(this.PKVersionXML);
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteEndElement();

            oXmlWriter.Flush();
            oXmlWriter.Close();
            return oStringBuilder.ToString();

        }


        public void LoadSerialization(string xml)
        {
            if (string.IsNullOrEmpty(xml))
                return;
            XmlDocument x = new XmlDocument();
            x.LoadXml(xml);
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
                    switch (oXmlNode.Name)
                    {

                        case "PKVersionXML":
                            // InnerText undoes the escaping, so the payload comes back with its
                            // markup characters restored.
                            this.PKVersionXML = oXmlNode.InnerText;
                            break;

                    }

                }
            }
        }
    }

    public class GetPKDLLListInputParams
    {
        public const string SerializationName = "GetPKDLLListInputParams";

        public GetPKDLLListInputParams()
        {

        }

        public Guid ConfiguratorID { get; set; }
        public int PKVersion { get; set; }
        /// <summary>
        /// Uses the same layout as GetPKVersionInformationInputParams but without the
        /// ConfiguratorVersion element.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder oStringBuilder = new StringBuilder();
            XmlWriterSettings oXmlSettings = new XmlWriterSettings();
            oXmlSettings.Indent = true;
            oXmlSettings.OmitXmlDeclaration = true;
            XmlWriter oXmlWriter = XmlWriter.Create(oStringBuilder, oXmlSettings);
            oXmlWriter.WriteStartElement(SerializationName);

            oXmlWriter.WriteStartElement("ConfiguratorID", null);
            oXmlWriter.WriteString(ConfiguratorID.ToString());
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("PKVersion", null);
            oXmlWriter.WriteString(this.PKVersion.ToString());
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteEndElement();

            oXmlWriter.Flush();
            oXmlWriter.Close();
            return oStringBuilder.ToString();

        }


        public void LoadSerialization(string xml)
        {
            if (string.IsNullOrEmpty(xml))
                return;
            XmlDocument x = new XmlDocument();
            x.LoadXml(xml);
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
                    string xmlElementName = oXmlNode.Name;
                    switch (xmlElementName)
                    {

                        case "ConfiguratorID":
                            {
                                // Throws on empty or malformed GUID text, just as
                                // GetPKVersionInformationInputParams does.
                                this.ConfiguratorID = new Guid(oXmlNode.InnerText);
                                break;
                            }
                        case "PKVersion":
                            {
                                int result;
                                if (int.TryParse(oXmlNode.InnerText, out result))
                                {
                                    this.PKVersion = result;
                                }
                                break;
                            }

                    }

                }
            }
        }
    }

    public class GetPKDLLListOutputParams
    {
        public const string SerializationName = "GetPKDLLListOutputParams";

        public GetPKDLLListOutputParams()
        {

        }

        public string PKDLLList { get; set; }
        public string GetSerialization()
        {
            StringBuilder oStringBuilder = new StringBuilder();
            XmlWriterSettings oXmlSettings = new XmlWriterSettings();
            oXmlSettings.Indent = true;
            oXmlSettings.OmitXmlDeclaration = true;
            XmlWriter oXmlWriter = XmlWriter.Create(oStringBuilder, oXmlSettings);
            oXmlWriter.WriteStartElement(SerializationName);

            oXmlWriter.WriteStartElement("PKDLLList", null);
            // As with PKVersionXML, the list text is escaped as element content and comes back
            // unescaped through InnerText.
            oXmlWriter.WriteString(this.PKDLLList);
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteEndElement();

            oXmlWriter.Flush();
            oXmlWriter.Close();
            return oStringBuilder.ToString();
        }


        public void LoadSerialization(string xml)
        {
            if (string.IsNullOrEmpty(xml))
                return;
            XmlDocument x = new XmlDocument();
            x.LoadXml(xml);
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
                    switch (oXmlNode.Name)
                    {

                        case "PKDLLList":
                            // Only the PKDLLList element is read, and a root with no such element
                            // leaves the property unchanged.
                            this.PKDLLList = oXmlNode.InnerText;
                            break;

                    }
                }
            }
        }
    }
}
