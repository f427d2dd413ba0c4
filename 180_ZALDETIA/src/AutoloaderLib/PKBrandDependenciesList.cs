/*
 * Holds dependency records for several PK versions, finds one by version number, and converts the
 * whole list to and from XML under a PKBrandDependenciesList root. Each record's own markup is
 * handled by PKBrandDependencies.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
    public class PKBrandDependenciesList : List<PKBrandDependencies>
    {
        /// <summary>
        /// Scans the list in order and returns the first record whose PKVersion matches, or null
        /// when none does. If two records share a version, only the earlier one is ever returned.
        /// </summary>
        public PKBrandDependencies GetPKBrandDependencies(int PKVersion)
        {
            PKBrandDependencies _return = null;
            foreach (var depens in this)
            {
                if (depens.PKVersion == PKVersion)
                {
                    _return = depens;
                    break;
                }
            }
            return _return;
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
            xWriter.WriteStartElement("PKBrandDependenciesList");

            foreach (PKBrandDependencies depens in this)
                xWriter.WriteRaw(depens.GetSerialization());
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

            XmlNodeList nodes = RootNode.SelectNodes("PKBrandDependencies");
            foreach (XmlNode node in nodes)
            {
                // The constructor argument is overwritten by the PKVersion read from the node.
                // Records are appended after any already present, and children not named
                // PKBrandDependencies are ignored.
                PKBrandDependencies version = new PKBrandDependencies(0);
                version.LoadSerialization(node);
                this.Add(version);
            }
        }
    }
}
