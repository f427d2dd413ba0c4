/*
 * Records which brand IDs depend on one PK version, identified by both a version number and a
 * Guid, and converts that record to and from a PKBrandDependencies XML element. GetSerialization
 * writes PKVersion, PKVersionID and a Brands element holding one Brand child per ID.
 * LoadSerialization reads the same shape back. PKBrandDependenciesList stores these records and
 * merges brand IDs into them.
 */
using System;
using System.Collections.Generic;
using System.Text;

using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
    public class PKBrandDependencies
    {
        public PKBrandDependencies(int PKVersion)
        {
            Brands = new List<int>();
            this.PKVersion = PKVersion;
        }

        public int PKVersion { get; private set; }
        public Guid PKVersionID { get; set; }
        public List<int> Brands { get; private set; }


        public string GetSerialization()
        {
            StringBuilder sw = new StringBuilder();
            XmlWriterSettings xmlWriterSettings = new XmlWriterSettings();
            xmlWriterSettings.Indent = true;
            xmlWriterSettings.OmitXmlDeclaration = true; // write XML w/o preceding <?xml version="1.0" encoding="utf-8" ?> tag

            System.Xml.XmlWriter writer = XmlWriter.Create(sw, xmlWriterSettings);
            writer.WriteStartElement("PKBrandDependencies");
            writer.WriteStartElement("PKVersion");
            writer.WriteString(PKVersion.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("PKVersionID");
            // Guid.ToString uses the default hyphenated format, which the Guid constructor parses
            // back on load.
            writer.WriteString(PKVersionID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("Brands");
            foreach (int i in Brands)
            {
                writer.WriteStartElement("Brand");
                writer.WriteString(i.ToString());
                writer.WriteEndElement();
            }
            writer.WriteEndElement(); //Brands

            writer.WriteEndElement();
            
            writer.Flush();
            writer.Close();

            return sw.ToString();
        }

        public void LoadSerialization(string sSerialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sSerialization);

            this.LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// PKVersion, PKVersionID and Brands must all be present, or the InnerText or SelectNodes
        /// call throws NullReferenceException; a malformed Guid throws FormatException.
        /// </summary>
        public void LoadSerialization(XmlNode oNode)
        {
            XmlNode oPKVer = oNode.SelectSingleNode("PKVersion");

            int temp;
            int.TryParse(oPKVer.InnerText, out temp);
            PKVersion = temp;

            XmlNode oPKVerID = oNode.SelectSingleNode("PKVersionID");
            PKVersionID = new Guid(oPKVerID.InnerText);
            
            XmlNode oBrands = oNode.SelectSingleNode("Brands");
            // IDs are appended without clearing or checking for duplicates, so loading twice
            // repeats them; a Brand whose text is not a number adds 0.
            foreach (XmlNode ob in oBrands.SelectNodes("Brand"))
            {
                int.TryParse(ob.InnerText, out temp);

                Brands.Add(temp);
            }
        }
    }

}
