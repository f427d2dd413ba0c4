/*
 * Holds a string key, two untyped data objects and a TemporaryDataKeyList. The key defaults to an
 * empty string, and TemporaryDataList.FindBy looks entries up by it.
 */
using System;

namespace ZALDETIA.SchedulerNET
{
    public class TemporaryData
    {
        private String m_Key1 = String.Empty;
        private object m_DataSource;
        private object m_DataSource1;
        private TemporaryDataKeyList m_TemporaryDataKeyList;

        /// <summary>
        /// Creates the key list up front, so TemporaryDataKeyList is non-null unless a caller sets
        /// it to null.
        /// </summary>
        public TemporaryData()
        {
            m_TemporaryDataKeyList = new TemporaryDataKeyList();
        }
        public String Key1
        {
            get { return m_Key1; }
            set { m_Key1 = value; }
        }

        public object DataSource
        {
            get { return m_DataSource; }
            set { m_DataSource = value; }
        }

        public object DataSource1
        {
            get { return m_DataSource1; }
            set { m_DataSource1 = value; }
        }

        public TemporaryDataKeyList TemporaryDataKeyList
        {
            get { return m_TemporaryDataKeyList; }
            set { m_TemporaryDataKeyList = value; }
        }
    }
}
