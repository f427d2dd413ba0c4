/*
 * Holds per-user settings, a user ID and an optional SCCM flag, and converts them to and from XML
 * in which each setting is an element with its value in a Value attribute. GetSerialization always
 * writes both elements, and LoadSerialization builds and returns a new instance from that XML.
 */
using System;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace ZALDETIA.AutoloaderLib.SharedClasses
{
    public class UserSettings
    {
        public Guid UserID { get; set; }
        public bool? UseSCCM { get; set; }

        public UserSettings()
        {
            UserID = Guid.Empty;
            UseSCCM = null;
        }

        /// <summary>
        /// Does not change this instance, so callers must use the returned object. Null or empty
        /// XML returns an instance with the constructor defaults.
        /// </summary>
        public UserSettings LoadSerialization(string userSettingsXML)
        {
            UserSettings oUserSettings = new UserSettings();
            if (!string.IsNullOrEmpty(userSettingsXML))
            {
                XmlDocument doc = new XmlDocument();
                doc.XmlResolver = null;
                doc.LoadXml(userSettingsXML);
                XmlElement root = doc.DocumentElement;
                bool bSCCM;
                foreach (XmlNode node in root.ChildNodes)
                {
                    if (node.NodeType == XmlNodeType.Element)
                    {
                        //get the info for each element
                        switch (node.Name)
                        {
                            case "UserID":
                                // Reads the first attribute by position, not by the name Value. A
                                // malformed GUID throws FormatException.
                                oUserSettings.UserID = new Guid(GetAttrValue(node, 0));
                                break;
                            case "UseSCCM":
                                // If the parse fails, UseSCCM stays null. For example, a null
                                // UseSCCM is written as Value="" and loads back as null, while
                                // "True" loads as true.
                                if (bool.TryParse(GetAttrValue(node, 0), out bSCCM))
                                {
                                    oUserSettings.UseSCCM = bSCCM;
                                }
                                break;
                        }//End Select
                    }
                }
            }
            return oUserSettings;
        }

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings xmlWriterSettings = new XmlWriterSettings();
            xmlWriterSettings.Indent = true;
            xmlWriterSettings.OmitXmlDeclaration = true;
            xmlWriterSettings.ConformanceLevel = ConformanceLevel.Auto;
            XmlWriter writer = XmlWriter.Create(sb, xmlWriterSettings);

            //write open root tag
            writer.WriteStartElement("UserSettings");

            writer.WriteStartElement("UserID");
            writer.WriteAttributeString("Value", this.UserID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("UseSCCM");
            // ToString on a null bool? yields an empty string, so the attribute is still written,
            // just empty.
            writer.WriteAttributeString("Value", this.UseSCCM.ToString());
            writer.WriteEndElement();

            //write close root tag
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }

        private string GetAttrValue(XmlNode node, int Count)
        {
            // For an element with no attributes, Item(0) returns null and reading Value throws
            // NullReferenceException.
            XmlNamedNodeMap oAttrMap = node.Attributes;
            return oAttrMap.Item(Count).Value;
        }
    }
}
