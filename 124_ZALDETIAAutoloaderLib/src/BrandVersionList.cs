/*
 * Keeps a list of BrandVersion entries together with a shared PKVersion and ConfiguratorType, and
 * serializes all of it as one BrandVersionList element. GetSerialization writes the two numbers as
 * child elements, followed by each entry's own BrandVersion XML. LoadSerialization reads them back
 * and appends one BrandVersion per BrandVersion child. Clone builds a new list of cloned entries.
 */
using System.Collections.Generic;
using System.Text;

using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
    public class BrandVersionList : List<BrandVersion>
    {
        private int m_iPKVersion = 0;
        private int m_iConfiguratorType = 0;

        public int PKVersion
        {
            get { return m_iPKVersion; }
            set { m_iPKVersion = value; }
        }

        public int ConfiguratorType
        {
            get { return m_iConfiguratorType; }
            set { m_iConfiguratorType = value; }
        }

        /// <summary>
        /// Each entry in the copy is a new BrandVersion, so setting properties on the copy leaves
        /// the original entries unchanged.
        /// </summary>
        public BrandVersionList Clone()
        {
            BrandVersionList newList = new BrandVersionList();
            newList.PKVersion = this.PKVersion;
            newList.ConfiguratorType = this.ConfiguratorType;
            foreach (BrandVersion brandVersion in this)
            {
                BrandVersion newBV = brandVersion.Clone();
                newList.Add(newBV);
            }
            return newList;
        }

        /// <summary>
        /// Lazily yields each entry's BrandID in list order; the list is read only when the result
        /// is enumerated, and changing it during that enumeration throws InvalidOperationException.
        /// </summary>
        public static IEnumerable<int> GetBrandIDs(BrandVersionList List)
        {
            foreach (BrandVersion brandVersion in List)
            {
                yield return brandVersion.BrandID;
            }
        }

        public string GetSerialization()
        {
            StringBuilder sw = new StringBuilder();
            XmlWriterSettings xmlWriterSettings = new XmlWriterSettings();
            xmlWriterSettings.Indent = true;
            xmlWriterSettings.OmitXmlDeclaration = true; // write XML w/o preceding <?xml version="1.0" encoding="utf-8" ?> tag

            System.Xml.XmlWriter writer = XmlWriter.Create(sw, xmlWriterSettings);
            writer.WriteStartElement("BrandVersionList");
            writer.WriteStartElement("PKVersion");
            writer.WriteString(m_iPKVersion.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("ConfiguratorType");
            writer.WriteString(m_iConfiguratorType.ToString());
            writer.WriteEndElement();

            foreach (BrandVersion oBrand in this)
            {
                // WriteRaw embeds each entry's XML unescaped, directly after the two header
                // elements.
                writer.WriteRaw(oBrand.GetSerialization());
            }
            
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return sw.ToString();
        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);

            XmlElement node = doc.DocumentElement;
            // Both header elements are required: a missing one throws NullReferenceException at
            // InnerText, and text that is not a number leaves the value 0.
            XmlNode oPKVersion = node.SelectSingleNode("PKVersion");
            int.TryParse(oPKVersion.InnerText, out m_iPKVersion);

            XmlNode oConfigType = node.SelectSingleNode("ConfiguratorType");
            int.TryParse(oConfigType.InnerText, out m_iConfiguratorType);

            // Only direct BrandVersion children are read; existing entries stay, and loaded ones
            // are appended.
            foreach (XmlNode oNode in node.SelectNodes("BrandVersion"))
            {
                BrandVersion oBrandVersion = new BrandVersion();
                oBrandVersion.LoadSerialization(oNode);
                this.Add(oBrandVersion);
            }
        }
    }
}
