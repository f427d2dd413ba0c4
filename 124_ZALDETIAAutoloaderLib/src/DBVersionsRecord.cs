using System;
using System.Collections.Generic;
using System.Linq;

namespace ZALDETIA.AutoloaderLib
{
    public class DBVersionsRecord
    {
        /// <summary>
        /// Keyed by table name with case-sensitive string comparison, holding one DBTableVersion
        /// per name.
        /// </summary>
        System.Collections.Hashtable m_oTableVersions;

        /// <summary>
        /// Creates a standard version record.  Used with the All Workstation key, only one record for this type of table can exist in the DBVersions object.
        /// </summary>
        public DBVersionsRecord()
        {
            Key = Guid.Empty;
            FilterType = SQLToAccessFilterType.None;
            m_oTableVersions = new System.Collections.Hashtable();
        }

        /// <summary>
        /// Creates a Version record with an actual key.
        /// Note:  This is used when you want to minimize the number of updates that a workstation down
        /// has to do.  By creating computer type specific keys.
        /// </summary>
        /// <param name="Key">The key to reference the version record.</param>
        public DBVersionsRecord(Guid Key)
        {
            this.Key = Key;
            FilterType = SQLToAccessFilterType.None;
            m_oTableVersions = new System.Collections.Hashtable();
        }

        public SQLToAccessFilterType FilterType
        {
            get;
            set;
        }

        /// <summary>
        /// DBVersions files the record under this value when it is added, so set it before adding.
        /// </summary>
        public Guid Key
        {
            get;
            set;
        }

        /// <summary>
        /// Re-adding a table name replaces the earlier entry, whether the new version is higher or
        /// lower.
        /// </summary>
        public void AddTableVersion(DBTableVersion oVersion)
        {
            if (m_oTableVersions.Contains(oVersion.TableName))
            {
                m_oTableVersions.Remove(oVersion.TableName);
            }
            m_oTableVersions.Add(oVersion.TableName, oVersion);
        }

        /// <summary>
        /// Returns null rather than throwing when the table has no entry.
        /// </summary>
        public DBTableVersion GetVersionRecordForTable(string TableName)
        {
            if (m_oTableVersions.Contains(TableName))
            {
                return (DBTableVersion)m_oTableVersions[TableName];
            }
            return null;
        }

        /// <summary>
        /// Returns the actual version of the table requested.
        /// </summary>
        /// <param name="TableName">The name of the table.</param>
        /// <returns>Returns the version of the table, -1 if not found</returns>
        public int GetVersionForTable(string TableName)
        {
            int iRtnValue = -1;

            if (m_oTableVersions.Contains(TableName))
            {
                iRtnValue = ((DBTableVersion)m_oTableVersions[TableName]).Version;
            }

            return iRtnValue;
        }

    }
}
