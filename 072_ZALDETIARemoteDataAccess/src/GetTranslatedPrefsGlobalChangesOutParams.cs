/*
 * Holds the reply to a translated preferences or global changes request: an XML payload, its
 * locale id, and two lists of locale ids for preferences and for global changes. GetSerialization
 * nests each list as repeated LCID children under its own element and skips empty parts.
 * LoadSerialization(string) parses the text and passes the root to the node overload, which
 * rebuilds both lists from scratch.
 */
namespace ZALDETIA.RemoteDataAccess
{
    using System;
    using System.IO;
    using System.Text;
    using System.Xml;
    using ZALDETIA.CommonLibrary;
    using System.Collections.Generic;

    /// <summary>
    /// GetTranslatedPrefsGlobalChangesOutParams
    /// Serializes the responsibility of getting translated prefs and global changes
    /// </summary>
    public class GetTranslatedPrefsGlobalChangesOutParams
    {
        private string m_sXml;
        private int m_iLCID;
        private List<int> m_lPrefLCIDs;
        private List<int> m_lGCLCIDs;

        public string XML
        {
            get { return m_sXml; }
            set { m_sXml = value; }
        }

        public int LCID
        {
            get { return m_iLCID; }
            set { m_iLCID = value; }
        }

        public List<int> PreferenceLCIDs
        {
            get { return m_lPrefLCIDs; }
            set { m_lPrefLCIDs = value; }
        }

        public List<int> GlobalChangesLCIDs
        {
            get { return m_lGCLCIDs; }
            set { m_lGCLCIDs = value; }
        }

        /// <summary>
        /// ctor
        /// </summary>
        public GetTranslatedPrefsGlobalChangesOutParams()
        {
            m_sXml = string.Empty;
            m_iLCID = -1;
            m_lPrefLCIDs = new List<int>();
            m_lGCLCIDs = new List<int>();
        }
        public GetTranslatedPrefsGlobalChangesOutParams(
            int lcid, 
            string xml,
            List<int> prefLCIDList,
            List<int> globalChangeLCIDList)
        {
            // The lists are kept by reference, not copied; LoadSerialization later swaps in new
            // lists rather than changing these.
            m_iLCID = lcid;
            m_sXml = xml;
            m_lPrefLCIDs = prefLCIDList;
            m_lGCLCIDs = globalChangeLCIDList;
        }

        /// <summary>
        /// string GetSerialization()
        /// </summary>
        /// <returns></returns>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
            {
                writer.WriteStartElement(nameof(GetTranslatedPrefsGlobalChangesOutParams));

                // XML
                if (!string.IsNullOrEmpty(m_sXml))
                {
                    writer.WriteStartElement("XML");
                    writer.WriteString(m_sXml);
                    writer.WriteEndElement();
                }

                // LCID
                if (m_iLCID != -1)
                {
                    writer.WriteStartElement("LCID");
                    writer.WriteString(m_iLCID.ToString());
                    writer.WriteEndElement();
                }

                // Pref LCIDs
                if (m_lPrefLCIDs != null && m_lPrefLCIDs.Count > 0)
                {
                    writer.WriteStartElement("PreferenceLCIDs");
                    foreach(int lcid in m_lPrefLCIDs)
                    {
                        writer.WriteStartElement("LCID");
                        writer.WriteString(lcid.ToString());
                        writer.WriteEndElement();
                    }
                    writer.WriteEndElement();
                }

                // GC LCIDs
                if (m_lGCLCIDs != null && m_lGCLCIDs.Count > 0)
                {
                    writer.WriteStartElement("GlobalChangesLCIDs");
                    foreach(int lcid in m_lGCLCIDs)
                    {
                        writer.WriteStartElement("LCID");
                        writer.WriteString(lcid.ToString());
                        writer.WriteEndElement();
                    }
                    writer.WriteEndElement();
                }

                //complete
                writer.WriteEndElement();  // GetTranslatedPrefsGlobalChangesOutParams
                writer.Flush();
            }

            return sb.ToString();
        }

        public void LoadSerialization(string serializedObject)
        {
            if (String.IsNullOrEmpty(serializedObject))
                return;

            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            doc.LoadXml(serializedObject);
            this.LoadSerialization(doc.DocumentElement);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            // Both lists are replaced before reading, so earlier contents are dropped even when
            // the XML has no list elements.
            m_lPrefLCIDs = new List<int>();
            m_lGCLCIDs = new List<int>();
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    string node_Name = node.Name;
                    switch (node_Name)
                    {

                        // An empty XML element sets the payload to an empty string.
                        case "XML":
                            this.m_sXml = node.InnerText;
                            break;

                        // Only direct children of the root reach this case; the LCID elements
                        // nested in the lists are read by the list cases. A failed parse sets LCID
                        // to 0.
                        case "LCID":
                            Int32.TryParse(node.InnerText, out m_iLCID);
                            break;

                        case "PreferenceLCIDs":
                        // Both spellings are accepted for the preference list; GetSerialization
                        // writes PreferenceLCIDs.
                        case "PreferencesLCIDs":
                            foreach(XmlNode childNode in node)
                            {
                                // Each child's text is parsed whatever the child's name;
                                // non-integer text throws FormatException partway through and
                                // leaves the list partly filled.
                                m_lPrefLCIDs.Add(Int32.Parse(childNode.InnerText));
                            }
                            break;

                        case "GlobalChangesLCIDs":
                            foreach(XmlNode childNode in node)
                            {
                                // Same rule as the preference list: child names are not checked,
                                // and non-integer text throws.
                                m_lGCLCIDs.Add(Int32.Parse(childNode.InnerText));
                            }
                            break;
                    }
                }
            }
        }
    }
}
