/*
 * Maps back-end name strings to integer brand IDs and stores that map as XML. The XML has a
 * BrandIDNameMapping root with one Mapping element per entry, carrying the name and ID as
 * BackendName and BrandID attributes. Serialize writes those attribute names in exactly that
 * spelling, and Deserialize accepts them in any letter case.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Linq;
using System.Text;

namespace ZALDETIA.AutoloaderLib.Shared
{
    public class BrandIDNameMapping : Dictionary<string, int>
    {
        /// <summary>
        /// Adds to whatever the dictionary already holds. A Mapping whose name is already a key is
        /// skipped, so the first ID seen for a name is kept.
        /// </summary>
        public void Deserialize(string xml)
        {
            if (string.IsNullOrEmpty(xml))
                return;
            XDocument doc = XDocument.Parse(xml);

            if (doc != null)
            {
                // These are declared outside the loop. A Mapping that lacks one of the attributes
                // therefore reuses the value from the previous Mapping, or the empty name and ID 0
                // if it is the first.
                string backEndName = string.Empty;
                int brandID = 0;

                foreach (XElement node in doc.Element("BrandIDNameMapping").Elements("Mapping"))
                {
                    foreach (XAttribute nodeAttribute in node.Attributes())
                    {
                        if (nodeAttribute.Name.LocalName.Equals("BackendName", StringComparison.InvariantCultureIgnoreCase))
                            backEndName = nodeAttribute.Value;
                        if (nodeAttribute.Name.LocalName.Equals("BrandID", StringComparison.InvariantCultureIgnoreCase))
                            brandID = int.Parse(nodeAttribute.Value);
                    }
                    if (!this.ContainsKey(backEndName))
                        this.Add(backEndName, brandID);
                }
            }
        }

        /// <summary>
        /// Writes entries in the dictionary's enumeration order, indented and with no XML
        /// declaration. Keys use the default case-sensitive string comparison, so names that differ
        /// only in case are separate entries.
        /// </summary>
        public string Serialize()
        {
            StringBuilder sb = new StringBuilder();
            var settings = new System.Xml.XmlWriterSettings { Indent = true, OmitXmlDeclaration = true };
            using (XmlWriter writer = XmlWriter.Create(sb, settings))
            {
                writer.WriteStartElement("BrandIDNameMapping");

                foreach (string backendName in this.Keys)
                {
                    writer.WriteStartElement("Mapping");
                    writer.WriteStartAttribute("BackendName");
                    writer.WriteString(backendName);
                    writer.WriteEndAttribute();
                    writer.WriteStartAttribute("BrandID");
                    writer.WriteString(this[backendName].ToString());
                    writer.WriteEndAttribute();
                    writer.WriteEndElement();
                }

                writer.WriteEndElement();
            }
            return sb.ToString();
        }
    }
}
