/*
 * Reads archive and source database settings from the direct child elements of an XML node and
 * exposes them as read-only strings, then builds connection strings for the archive from them.
 * Both constructors pass through LoadXml, which fills the private fields once; nothing changes
 * them afterward. ArchiveDatabaseConnectionString passes ArchiveConnectionString and
 * ArchiveCenterpointDatabase to NewConnectionStringSpecificDatabase, which rewrites the database
 * setting inside the connection string. Server names are stored wrapped in square brackets, and
 * several older property and element names resolve to the same two database fields.
 */
using System;
using System.Xml;
using System.Data.SqlClient;

namespace ZALDETIA.ApplicationConfiguration
{
    public class ArchiveConfiguraton
    {
        /// <summary>
        /// Each field stays null when its element is absent from the XML, and the properties return
        /// that null unchanged.
        /// </summary>
        private string m_sDisplayName;
        private string m_sArchiveConnectionString;
        private string m_sCenterpointDatabase;
        private string m_sSourceServerName;
        private string m_sArchiveCenterpointDatabase;
        private string m_sArchiveServerName;

        #region Constructors
        /// <summary>
        /// Parses the whole string and reads the children of its root element; malformed XML makes
        /// XmlDocument.LoadXml throw an XmlException, so no instance is created.
        /// </summary>
        public ArchiveConfiguraton(string sXML)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);

            this.LoadXml(doc.DocumentElement);
        }

        /// <summary>
        /// Reads the children of the node passed in, so callers must pass the element that directly
        /// contains DisplayName, ArchiveConnectionString and the other settings.
        /// </summary>
        public ArchiveConfiguraton(System.Xml.XmlNode XML)
        {
            LoadXml(XML);
        }
        #endregion Constructors

        /// <summary>
        /// Marked obsolete with error set to true, so any code that reads this property fails to
        /// compile; it returns the same value as ArchiveCenterpointDatabase.
        /// </summary>
        [Obsolete("Use the ArchiveCenterpointDatabase property for the archive data database containing Calnovio data.", true)]
        public string ArchiveSchedulerDatabase
        {
            get
            {
                return this.m_sArchiveCenterpointDatabase;
            }
        }

        [Obsolete("Use the ArchiveCenterpointDatabase property for the archive data database containing Calnovio data.", true)]
        public string ArchiveInventoryDatabase
        {
            get
            {
                return this.m_sArchiveCenterpointDatabase;
            }
        }

        [Obsolete("Use the ArchiveCenterpointDatabase property for the archive data database containing Calnovio data.", true)]
        public string ArchiveFENMERODatabase
        {
            get
            {
                return this.m_sArchiveCenterpointDatabase;
            }
        }

        public string ArchiveCenterpointDatabase
        {
            get
            {
                return m_sArchiveCenterpointDatabase;
            }
        }

        public string ArchiveServerName
        {
            get
            {
                return this.m_sArchiveServerName;
            }
        }

        public string ArchiveConnectionString
        {
            get
            {
                return m_sArchiveConnectionString;
            }
        }

        /// <summary>
        /// Each of the four listed enum values gives the same result: the archive connection string
        /// with its database replaced by ArchiveCenterpointDatabase. A value outside these cases
        /// falls through the switch and returns the empty string set here.
        /// </summary>
        public string ArchiveDatabaseConnectionString(ArchiveDatabaseType DBType)
        {
            string sConnectionString = "";

            switch (DBType)
            {
                case ArchiveDatabaseType.CenterPoint:
                    sConnectionString = NewConnectionStringSpecificDatabase(ArchiveConnectionString, ArchiveCenterpointDatabase);
                    break;
                case ArchiveDatabaseType.CalnoVio:
                    sConnectionString = NewConnectionStringSpecificDatabase(ArchiveConnectionString, ArchiveCenterpointDatabase);
                    break;
                case ArchiveDatabaseType.TrackPoint:
                    sConnectionString = NewConnectionStringSpecificDatabase(ArchiveConnectionString, ArchiveCenterpointDatabase);
                    break;
                case ArchiveDatabaseType.FENMERO:
                    sConnectionString = NewConnectionStringSpecificDatabase(ArchiveConnectionString, ArchiveCenterpointDatabase);
                    break;
            }

            return sConnectionString;
        }

        public string DisplayName
        {
            get
            {
                return this.m_sDisplayName;
            }
        }

        /// <summary>
        /// Like the archive properties above, this one, InventoryDatabase and FENMERODatabase are
        /// compile-time errors to use, and all three read the CenterpointDatabase field.
        /// </summary>
        [Obsolete("Use the CenterpointDatabase property for the database containing Calnovio data.", true)]
        public string SchedulerDatabase
        {
            get
            {
                return this.m_sCenterpointDatabase;
            }
        }

        [Obsolete("Use the CenterpointDatabase property for the database containing Calnovio data.", true)]
        public string InventoryDatabase
        {
            get
            {
                return this.m_sCenterpointDatabase;
            }
        }

        public string CenterpointDatabase
        {
            get
            {
                return m_sCenterpointDatabase;
            }
        }

        [Obsolete("Use the CenterpointDatabase property for the database containing Calnovio data.", true)]
        public string FENMERODatabase
        {
            get
            {
                return this.m_sCenterpointDatabase;
            }
        }

        public string SourceServerName
        {
            get
            {
                return m_sSourceServerName;
            }
        }

        #region Private Methods
        /// <summary>
        /// Looks only at direct children and matches element names exactly and case-sensitively;
        /// unknown names are ignored. Each match overwrites its field, so when an element repeats,
        /// or when both FENMERODatabase and CenterpointDatabase appear, the later one in document
        /// order wins.
        /// </summary>
        private void LoadXml(System.Xml.XmlNode XML)
        {
            foreach (System.Xml.XmlNode elNode in XML.ChildNodes)
            {
                switch (elNode.Name)
                {
                    case "DisplayName":
                        m_sDisplayName = elNode.InnerText;
                        break;
                    case "ArchiveConnectionString":
                        m_sArchiveConnectionString = elNode.InnerText;
                        break;
                    case "FENMERODatabase":
                    case "CenterpointDatabase":
                        this.m_sCenterpointDatabase = elNode.InnerText;
                        break;
                    case "SourceServerName":
                        m_sSourceServerName = elNode.InnerText;
                        // Wraps a non-empty name in brackets, adding only the missing side: "srv"
                        // becomes "[srv]", "[srv" becomes "[srv]", and "[srv]" stays as it is. An
                        // empty element is kept as the empty string without brackets.
                        if (!String.IsNullOrEmpty(m_sSourceServerName))
                        {
                            if (!m_sSourceServerName.StartsWith("[")) m_sSourceServerName = "[" + m_sSourceServerName;
                            if (!m_sSourceServerName.EndsWith("]")) m_sSourceServerName = m_sSourceServerName + "]";
                        }
                        break;
                    case "ArchiveFENMERODatabase":
                    case "ArchiveCenterpointDatabase":
                        this.m_sArchiveCenterpointDatabase = elNode.InnerText;
                        break;
                    case "ArchiveServerName":
                        m_sArchiveServerName = elNode.InnerText;
                        if (!String.IsNullOrEmpty(m_sArchiveServerName))
                        {
                            if (!m_sArchiveServerName.StartsWith("[")) m_sArchiveServerName = "[" + m_sArchiveServerName;
                            if (!m_sArchiveServerName.EndsWith("]")) m_sArchiveServerName = m_sArchiveServerName + "]";
                        }
                        break;
                    default:
                        break;
                }
            }
        }

        /// <summary>
        /// Returns empty when there is no connection string, and returns the input unchanged when
        /// there is no database name, so a missing ArchiveCenterpointDatabase leaves the archive
        /// connection string as configured.
        /// </summary>
        private static string NewConnectionStringSpecificDatabase(string OldConnectionString, string DatabaseName)
        {
            //NOTE: This should work for both ADO.Net and OLE DB Connection Strings
            if (string.IsNullOrEmpty(OldConnectionString))
            {
                return string.Empty;
            }

            if (string.IsNullOrEmpty(DatabaseName))
            {
                return OldConnectionString;
            }

            string sResult = string.Empty;

            // Each ';'-separated setting is rebuilt with a ';' appended. For "Server=s;Database=a"
            // and the name "b", this builds "Server=s;Database=b;" and the trim gives
            // "Server=s;Database=b". A trailing ';' in the input makes an empty last segment, so
            // "Server=s;Database=a;" ends as "Server=s;Database=b;". If neither key is present, no
            // database setting is added.
            foreach (string sSetting in OldConnectionString.Split(new char[] { ';' }))
            {
                // The key is compared after lowercasing and trimming, so " Initial Catalog"
                // matches, but the rebuilt setting keeps the key text exactly as written.
                string sName = sSetting.Split(new char[] { '=' })[0].ToLower().Trim();

                if (sName == "database" || sName == "initial catalog")
                {
                    sResult += sSetting.Split(new char[] { '=' })[0] + "=" + DatabaseName + ";";
                }
                else
                {
                    sResult += sSetting + ";";
                }
            }

            //Remove the trailing ';'
            if (sResult.Length > 0)
            {
                sResult = sResult.Substring(0, sResult.Length - 1);
            }

            return sResult;

        }

        #endregion Private Methods
    }
}
