/*
 * Pairs a table name with an integer version number. Both values are set by the constructor and
 * can be replaced later through the TableName and Version properties.
 */
using System;

namespace ZALDETIA.AutoloaderLib
{
    public class DBTableVersion
    {
        string m_sTableName;
        int m_iVersion;

        public DBTableVersion(string TableName, int Version)
        {
            m_sTableName = TableName;
            m_iVersion = Version;
        }

        public string TableName
        {
            get
            {
                return m_sTableName;
            }
            set
            {
                m_sTableName = value;
            }
        }

        public int Version
        {
            get
            {
                return m_iVersion;
            }
            set
            {
                m_iVersion = value;
            }
        }
    }
}
