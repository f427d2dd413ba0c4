/*
 * Holds a request for translated preference or global-change XML: a configuration Guid, a locale
 * id and a flag choosing preferences. It converts these to and from an XML element named after the
 * class. The parameterless constructor sets Guid.Empty, -1 and true. GetSerialization omits
 * ConfigID and LCID while they hold those first two values, so a default object serializes to its
 * isPreference element alone. LoadSerialization(string) parses the text and hands the root to the
 * node overload.
 */
namespace ZALDETIA.RemoteDataAccess
{
    using System;
    using System.IO;
    using System.Text;
    using System.Xml;
    using ZALDETIA.CommonLibrary;

    /// <summary>
    /// GetTranslatedPrefsGlobalChangesInParams
    /// Serializes the responsibility of getting translated prefs and global changes
    /// </summary>
    public class GetTranslatedPrefsGlobalChangesInParams
    {
        private Guid m_gConfigID;
        private int m_iLCID;
        private bool m_bGetPreferenceXML;

        public Guid ConfigID
        {
            get { return m_gConfigID; }
            set { m_gConfigID = value; }
        }

        public int LCID
        {
            get { return m_iLCID; }
            set { m_iLCID = value; }
        }

        public bool isPreference
        {
            get { return m_bGetPreferenceXML; }
            set { m_bGetPreferenceXML = value; }
        }

        /// <summary>
        /// ctor
        /// </summary>
        public GetTranslatedPrefsGlobalChangesInParams()
        {
            m_gConfigID = System.Guid.Empty;
            m_iLCID = -1;
            m_bGetPreferenceXML = true;
        }
        public GetTranslatedPrefsGlobalChangesInParams(System.Guid configID, int lcid, bool getPreferenceXml)
        {
            m_gConfigID = configID;
            m_iLCID = lcid;
            m_bGetPreferenceXML = getPreferenceXml;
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
                // The root name comes from nameof, so renaming the class changes the XML written;
                // the loader never checks the root's name.
                writer.WriteStartElement(nameof(GetTranslatedPrefsGlobalChangesInParams));

                if (m_gConfigID != Guid.Empty)
                {
                    writer.WriteStartElement("ConfigID");
                    writer.WriteString(m_gConfigID.ToString());
                    writer.WriteEndElement();
                }
                if (m_iLCID != -1)
                {
                    writer.WriteStartElement("LCID");
                    writer.WriteString(m_iLCID.ToString());
                    writer.WriteEndElement();
                }
                // Always written, as "True" or "False" from bool.ToString, which Boolean.TryParse
                // reads back.
                writer.WriteStartElement("isPreference");
                writer.WriteString(m_bGetPreferenceXML.ToString());
                writer.WriteEndElement();

                //complete
                writer.WriteEndElement();  // GetTranslatedPrefsGlobalChangesInParams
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
            // A null rootNode throws NullReferenceException here. Absent elements leave their
            // fields unchanged.
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    switch (node.Name)
                    {
                        case "ConfigID":
                            // Text that is not a Guid throws FormatException.
                            m_gConfigID = new Guid(node.InnerText);
                            break;

                        case "LCID":
                            // TryParse writes the field directly, so text that fails to parse sets
                            // LCID to 0, not -1, and the object then serializes LCID as 0.
                            Int32.TryParse(node.InnerText, out m_iLCID);
                            break;

                        case "isPreference":
                            // Likewise, text that fails to parse sets the flag to false.
                            Boolean.TryParse(node.InnerText, out m_bGetPreferenceXML);
                            break;
                    }
                }
            }
        }
    }
}
