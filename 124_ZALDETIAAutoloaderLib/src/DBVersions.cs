using System;
using System.Collections;
using System.Collections.Generic;

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>
    /// Holds version records keyed by their Guid Key, with at most one per key.
    /// </summary>
    public class DBVersions
    {
        Hashtable m_oVersionRecords;

        public DBVersions()
		{
            m_oVersionRecords = new Hashtable();
		}

        /// <summary>
        /// The last record added for a key wins. The record is filed under its Key at this moment;
        /// changing Key afterwards does not move it.
        /// </summary>
        public void AddVersionRecord(DBVersionsRecord oRecord)
        {
            //If there is a version with that key value then remove it.
            //Note:  This is used when you want to minimize the number of updates that a workstation down
            //       has to do.  By creating computer type specific keys.
            if (m_oVersionRecords.Contains(oRecord.Key))
            {
                m_oVersionRecords.Remove(oRecord.Key);
            }

            m_oVersionRecords.Add(oRecord.Key, oRecord);
        }

        /// <summary>
        /// Returns every record with a version for the table, in Hashtable order, which is not the
        /// order they were added.
        /// </summary>
        public List<DBVersionsRecord> GetAllTableVersions(string TableName)
        {
            List<DBVersionsRecord> oRecords = new List<DBVersionsRecord>();

            foreach (Guid key in m_oVersionRecords.Keys)
            {
                DBVersionsRecord oRecord = (DBVersionsRecord)m_oVersionRecords[key];

                if (oRecord.GetVersionRecordForTable(TableName) != null)
                {
                    oRecords.Add(oRecord);
                }
            }

            return oRecords;
        }

        /// <summary>
        /// A record matches when its FilterType has every flag bit of the requested FilterType set.
        /// Guid.Empty is always in the result exactly once, even without a record for it.
        /// </summary>
        public List<Guid> GetAllFiltersInTable(SQLToAccessFilterType FilterType)
        {
            List<Guid> oFilters = new List<Guid>();

            foreach (Guid key in m_oVersionRecords.Keys)
            {
                if ((((DBVersionsRecord)m_oVersionRecords[key]).FilterType & FilterType) == FilterType)
                {
                    oFilters.Add(key);
                }
            }
            
            if (!oFilters.Contains(Guid.Empty))
            {
                oFilters.Add(Guid.Empty);
            }

            return oFilters;
        }

        /// <summary>
        /// Returns the version, -1 if no version found matching the keys.
        /// </summary>
        /// <param name="Key">The key to look up the version information in.</param>
        /// <param name="TableName">The name of the table to look for the version information.</param>
        /// <returns>Returns the acutal version of the Table, -1 if not found</returns>
        public int GetTableVersion(Guid Key, string TableName)
        {
            // A missing key and a missing table both give -1, so callers cannot tell them apart.
            int iRtnValue = -1; 

            if (m_oVersionRecords.Contains(Key))
            {
                iRtnValue = ((DBVersionsRecord)m_oVersionRecords[Key]).GetVersionForTable(TableName);
            }

            return iRtnValue;
        }
    }
}
