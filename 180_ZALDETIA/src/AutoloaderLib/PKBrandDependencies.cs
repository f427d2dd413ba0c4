/*
 * Pairs one PK version number and its GUID with a list of brand IDs, and converts them to and from
 * XML. GetSerialization writes PKVersion, PKVersionID and a Brands element holding one Brand
 * element per ID. The string overload of LoadSerialization parses a document and passes its root
 * to the node overload. PKBrandDependenciesList calls the node overload directly for each child.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
    public class PKBrandDependencies
    {
        /// <summary>
        /// The brand list starts empty. PKVersion can only be changed afterwards by loading XML,
        /// since its setter is private.
        /// </summary>
        public PKBrandDependencies(int PKVersion)
        {
            Brands = new List<int>();
            this.PKVersion = PKVersion;
        }

        public int PKVersion { get; private set; }
        public Guid PKVersionID { get; set; }
        public List<int> Brands { get; private set; }
        

        public String GetSerialization()
        {
            // Create a String Builder to store Serialized string
            StringBuilder sb = new StringBuilder();

            // Create settings Object
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;

            // Create an XmlTextWriter Object to Write Serialize string
            XmlWriter xWriter = XmlWriter.Create(sb, settings);

            // Start Root Element
            xWriter.WriteStartElement("PKBrandDependencies");
            // PKVersion
            xWriter.WriteStartElement("PKVersion");
            xWriter.WriteString(this.PKVersion.ToString());
            xWriter.WriteEndElement();
            // PKVersionID
            xWriter.WriteStartElement("PKVersionID");
            xWriter.WriteString(this.PKVersionID.ToString());
            xWriter.WriteEndElement();

            xWriter.WriteStartElement("Brands");
            foreach (int brand in this.Brands)
            {
                xWriter.WriteStartElement("Brand");
                xWriter.WriteString(brand.ToString());
                xWriter.WriteEndElement();
            }
            xWriter.WriteEndElement();
            // End Root Element
            xWriter.WriteEndElement();

            // Flush the Writer
            xWriter.Flush();

            // Close the writer
            xWriter.Close();
            return sb.ToString();
        }
        

        public void LoadSerialization(string sSerialization)
        {
            XmlDocument oDoc = new XmlDocument();
            oDoc.LoadXml(sSerialization);

            LoadSerialization(oDoc.DocumentElement);
        }

        /// <summary>
        /// All three elements must be present, or SelectSingleNode returns null and the next read
        /// throws. The GUID text must be in a format the Guid constructor accepts, or it throws
        /// FormatException; a bad integer just becomes 0.
        /// </summary>
        public void LoadSerialization(XmlNode oNode)
        {
            XmlNode xmlNode = oNode.SelectSingleNode("PKVersion");
            int iVal;
            Int32.TryParse(xmlNode.InnerText, out iVal);
            this.PKVersion = iVal;

            xmlNode = oNode.SelectSingleNode("PKVersionID");
            this.PKVersionID = new Guid(xmlNode.InnerText);

            xmlNode = oNode.SelectSingleNode("Brands");
            XmlNodeList nodes = xmlNode.SelectNodes("Brand");
            // Brand IDs are appended to whatever Brands already holds, so loading twice into one
            // object repeats them. Duplicates in the XML are kept as they are.
            foreach (XmlNode brandNode in nodes)
            {
                Int32.TryParse(brandNode.InnerText, out iVal);
                this.Brands.Add(iVal);
            }
        }
    }
}
