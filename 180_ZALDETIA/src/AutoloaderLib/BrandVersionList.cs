/*
 * Holds BrandVersion entries together with a list-level PK version and configurator type, and
 * converts all of it to and from XML. GetSerialization writes the two list-level values first,
 * then each entry's own BrandVersion element. LoadSerialization reads the two values back and then
 * only the BrandVersion children, so the value elements are not mistaken for entries. Clone and
 * the static GetBrandIDs read the entries without changing them.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
    public class BrandVersionList : List<BrandVersion>
    {
        int m_iPKVersion;
        int m_iConfiguratorType;

        public int PKVersion
        {
            // Get the PKVersion
            get { return m_iPKVersion;}

            // Set the PKVersion
            set { m_iPKVersion = value;}
        }

        public int ConfiguratorType
        {
            // Get the ConfiguratorType
            get {return m_iConfiguratorType;}

            // Set the ConfiguratorType
            set {m_iConfiguratorType = value;}
        }
        /// <summary>
        /// Clones the current BrandVersion List
        /// </summary>
        /// <returns>Cloned list</returns>
        public BrandVersionList Clone()
        {
            // The copy is deep: the list-level values are copied and each entry goes through
            // BrandVersion.Clone. Editing the copy therefore leaves this list untouched.
            BrandVersionList cloned = new BrandVersionList();
            cloned.PKVersion = this.PKVersion;
            cloned.ConfiguratorType = this.ConfiguratorType;
            foreach(BrandVersion ver in this)
            {
                BrandVersion clonedVer = ver.Clone();
                cloned.Add(clonedVer);
            }
            return cloned;
        }

        /// <summary>
        /// Runs lazily, reading IDs only when the caller enumerates. Changes made to the list
        /// before then are seen, and changing it during enumeration makes the List enumerator
        /// throw.
        /// </summary>
        public static IEnumerable<int> GetBrandIDs(BrandVersionList List)
        {
            foreach (var ver in List)
            {
                yield return ver.BrandID;
            }
        }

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
            xWriter.WriteStartElement("BrandVersionList");
            // PKVersion
            xWriter.WriteStartElement("PKVersion");
            xWriter.WriteString(this.m_iPKVersion.ToString());
            xWriter.WriteEndElement();

            // ConfiguratorType
            xWriter.WriteStartElement("ConfiguratorType");
            xWriter.WriteString(this.m_iConfiguratorType.ToString());
            xWriter.WriteEndElement();

            foreach (BrandVersion version in this)
                xWriter.WriteRaw(version.GetSerialization());
            // End Root Element
            xWriter.WriteEndElement();

            // Flush the Writer
            xWriter.Flush();

            // Close the writer
            xWriter.Close();
            return sb.ToString();
        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument oDoc = new XmlDocument();
            oDoc.LoadXml(sXML);

            XmlNode RootNode = oDoc.DocumentElement;

            // PKVersion
            XmlNode pknode = RootNode.SelectSingleNode("PKVersion");
            // The PKVersion and ConfiguratorType elements must both be present, or reading
            // InnerText throws. A non-numeric value leaves the field at 0, because TryParse writes
            // 0 on failure.
            Int32.TryParse(pknode.InnerText, out m_iPKVersion);

            // ConfiguratorType
            pknode = RootNode.SelectSingleNode("ConfiguratorType");
            Int32.TryParse(pknode.InnerText, out m_iConfiguratorType);

            // Loaded entries are appended after any already in the list.
            XmlNodeList nodes = RootNode.SelectNodes("BrandVersion");
            foreach (XmlNode node in nodes)
            {
                BrandVersion version = new BrandVersion();
                version.LoadSerialization(node);
                this.Add(version);
            }
        }
    }
}
