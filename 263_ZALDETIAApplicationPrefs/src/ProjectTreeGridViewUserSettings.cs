/*
 * Holds a user's project tree grid views, stored as CenterpointViewDB entries, along with the ID
 * of the default view, and saves both to versioned XML. AddCenterpointView replaces a stored view
 * that has the same ID or adds a new one. GetCenterpointView converts a stored entry back to a
 * CenterpointView. The serialization methods wrap the list's own XML and DefaultViewID under one
 * root, and loading takes effect only when the saved version equals the current one.
 */
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.ApplicationPrefs
{
    public class ProjectTreeGridViewUserSettings
    {
        public ProjectTreeGridViewUserSettings()
        {
            CenterPointViews = new CenterpointViewDBList();
            DefaultViewID = 0;
        }
        private const int m_iCurrentSerializationVersion = 1;
        /// <summary>
        /// Set by the last load to the parsed version, or to 0 if the attribute is not numeric; -1
        /// means nothing has been loaded yet.
        /// </summary>
        private int m_iSavedSerializationVersion = -1;

        public int DefaultViewID { get; set; }
        public CenterpointViewDBList CenterPointViews { get; set; }

        /// <summary>
        /// When an entry with the same ViewID exists, it is removed, the converted view is added in
        /// its place, and the method returns without the sorting step below. Each branch returns
        /// right after changing the collection, so no foreach goes on enumerating a list it has
        /// just modified.
        /// </summary>
        public void AddCenterpointView(CenterpointView view, bool saveSorting)
        {
            foreach (CenterpointViewDB db in CenterPointViews)
            {
                if (db.ViewID == view.ViewID)
                {
                    CenterPointViews.Remove(db);
                    CenterPointViews.Add(view.ConvertToCenterpointViewDB(true, saveSorting));
                    return;
                }
            }

            CenterPointViews.Add(view.ConvertToCenterpointViewDB(true, saveSorting));

            // Re-save another view without its sorting so that views don't end up sharing the same criteria.
            if (saveSorting)
            {
                // Only the first view with a different ID is rewritten; when the newly added view
                // is the only one stored, nothing changes.
                foreach (CenterpointViewDB db in CenterPointViews)
                {
                    if (db.ViewID != view.ViewID)
                    {
                        CenterpointView convert = db.ConvertToCenterpointView();
                        CenterPointViews.Remove(db);
                        CenterPointViews.Add(convert.ConvertToCenterpointViewDB(true, false));
                        return;
                    }
                }
            }
        }

        /// <summary>
        /// Returns the first match converted to a CenterpointView, or null when no stored entry has
        /// that ID.
        /// </summary>
        public CenterpointView GetCenterpointView(int viewID)
        {
            foreach (CenterpointViewDB db in CenterPointViews)
            {
                if (db.ViewID == viewID)
                {
                    return db.ConvertToCenterpointView();
                }
            }
            return null;
        }

        #region Serialization Methods
        public string GetSerialization()
        {
            System.IO.StringWriter oWriter = new System.IO.StringWriter();
            System.Xml.XmlWriter oXmlWriter = System.Xml.XmlWriter.Create(oWriter, XmlSettingHelper.GetSettings());

            oXmlWriter.WriteStartElement("ProjectTreeGridViewUserSettings");
            oXmlWriter.WriteAttributeString("SerializationVersion", m_iCurrentSerializationVersion.ToString());

            oXmlWriter.WriteStartElement("DefaultViewID");
            oXmlWriter.WriteString(DefaultViewID.ToString());
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("CenterPointViews");
            // The list's XML is inserted raw inside the CenterPointViews element and read back
            // from that element's InnerXml on load.
            oXmlWriter.WriteRaw(CenterPointViews.GetSerialization(true));
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteEndElement();
            oXmlWriter.Flush();
            oXmlWriter.Close();
            return oWriter.ToString();
        }

        public void LoadSerialization(string sXML)
        {
            System.Xml.XmlDocument xmlDoc = new System.Xml.XmlDocument();
            xmlDoc.LoadXml(sXML);
            LoadSerialization(xmlDoc.DocumentElement);
        }

        /// <summary>
        /// Requires a SerializationVersion attribute on the root. On any version other than 1,
        /// DefaultViewID and CenterPointViews keep their current values. When the version matches,
        /// DefaultViewID must be integer text, or int.Parse throws.
        /// </summary>
        public void LoadSerialization(System.Xml.XmlNode rootNode)
        {
            int.TryParse(rootNode.Attributes["SerializationVersion"].Value, out m_iSavedSerializationVersion);
            if (m_iSavedSerializationVersion == m_iCurrentSerializationVersion)
            {
                DefaultViewID = int.Parse(rootNode.SelectSingleNode("DefaultViewID").InnerText);
                CenterPointViews.LoadSerialization(rootNode.SelectSingleNode("CenterPointViews").InnerXml);
            }
        }
        #endregion
    }
}
