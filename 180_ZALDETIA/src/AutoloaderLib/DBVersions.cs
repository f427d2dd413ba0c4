/*
 * Holds table version numbers grouped into records keyed by Guid. DBVersions stores
 * DBVersionsRecord objects by key, and each record stores DBTableVersion entries by table name.
 * Queries look up a version by key and table, find the records that carry a given table, or select
 * keys by filter-type flags. Adding a record or table version under an existing key replaces the
 * earlier one.
 */
using System;
using System.Collections.Generic;

namespace ZALDETIA.AutoloaderLib
{
    public class DBVersions
    {
        /// <summary>
        /// Maps a Guid key to its DBVersionsRecord; Hashtable enumeration order is unspecified, so
        /// the lists built below come back in no fixed order.
        /// </summary>
        private System.Collections.Hashtable m_oVersionRecords;

        public DBVersions()
        {
            m_oVersionRecords = new System.Collections.Hashtable();
        }

        public void AddVersionRecord(DBVersionsRecord oRecord)
        {
            if (m_oVersionRecords.Contains(oRecord.Key))
                m_oVersionRecords.Remove(oRecord.Key);

            m_oVersionRecords.Add(oRecord.Key, oRecord);
        }

        public List<DBVersionsRecord> GetAllTableVersions(string TableName)
        {
            List<DBVersionsRecord> scFilters = new List<DBVersionsRecord>();

            foreach (Guid key in m_oVersionRecords.Keys)
            {
                DBVersionsRecord DBVR = (DBVersionsRecord)m_oVersionRecords[key];
                if (DBVR.GetVersionRecordForTable(TableName) != null)
                    scFilters.Add(DBVR);
            }
            return scFilters;
        }

        /// <summary>
        /// A record matches when its FilterType contains every bit of the requested flags; for
        /// example, asking for flag B returns records with B and with A|B, but not with A alone.
        /// Guid.Empty is added when not already present, even if no record exists under it.
        /// </summary>
        public List<Guid> GetAllFiltersInTable(SQLToAccessFilterType FilterType)
        {
            List<Guid> scFilters = new List<Guid>();

            foreach (Guid key in m_oVersionRecords.Keys)
            {
                DBVersionsRecord DBVR = (DBVersionsRecord)m_oVersionRecords[key];
                if ((DBVR.FilterType & FilterType) == FilterType)
                    scFilters.Add(key);
            }
            if (!scFilters.Contains(Guid.Empty))
                scFilters.Add(Guid.Empty);

            return scFilters;
        }

        /// <summary>
        /// Returns -1 when the key is unknown or the record has no entry for the table.
        /// </summary>
        public int GetTableVersion(Guid Key, string TableName)
        {
            int retVersion = -1;
            if (m_oVersionRecords.Contains(Key))
            {
                DBVersionsRecord DBVR = (DBVersionsRecord)m_oVersionRecords[Key];
                retVersion = DBVR.GetVersionForTable(TableName);
            }

            return retVersion;
        }
    }

    public class DBVersionsRecord
    {
        /// <summary>
        /// Maps a table name to its DBTableVersion; names are matched with the string's default
        /// case-sensitive equality.
        /// </summary>
        private System.Collections.Hashtable m_oTableVersions;

        public DBVersionsRecord()
        {
            // A record created this way has the Guid.Empty key and no filter flags until they are
            // set.
            this.Key = Guid.Empty;
            this.FilterType = SQLToAccessFilterType.None;
            m_oTableVersions = new System.Collections.Hashtable();
        }
        public DBVersionsRecord(Guid Key)
        {
            this.Key = Key;
            this.FilterType = SQLToAccessFilterType.None;
            m_oTableVersions = new System.Collections.Hashtable();
        }

        public SQLToAccessFilterType FilterType { set; get; }

        public Guid Key { set; get; }

        public void AddTableVersion(DBTableVersion oVersion)
        {
            if (m_oTableVersions.Contains(oVersion.TableName))
                m_oTableVersions.Remove(oVersion.TableName);

            m_oTableVersions.Add(oVersion.TableName, oVersion);
        }

        public DBTableVersion GetVersionRecordForTable(string TableName)
        {
            if (m_oTableVersions.Contains(TableName))
            {
                DBTableVersion DBTV = (DBTableVersion)m_oTableVersions[TableName];
                return DBTV;
            }

            return null;
        }

        /// <summary>
        /// Returns -1 when the table has no entry, the same value DBVersions.GetTableVersion gives
        /// for an unknown key.
        /// </summary>
        public int GetVersionForTable(string TableName)
        {
            int retVersion = -1;
            if (m_oTableVersions.Contains(TableName))
            {
                DBTableVersion DBTV = (DBTableVersion)m_oTableVersions[TableName];
                retVersion = DBTV.Version;
            }

            return retVersion;
        }
    }

    public class DBTableVersion
    {
        private string m_sTableName;
        public string TableName
        {
            get { return m_sTableName; }
            set { m_sTableName = value; }
        }
        private int m_iVersion;
        public int Version
        {
            get { return m_iVersion; }
            set { m_iVersion = value; }
        }
        public DBTableVersion(string TableName, int Version)
        {
            this.m_sTableName = TableName;
            this.m_iVersion = Version;
        }
    }

}
