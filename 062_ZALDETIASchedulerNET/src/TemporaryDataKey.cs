/*
 * Holds five string keys and an untyped result. TemporaryDataKeyList.FindBy compares these keys to
 * find an entry and hand back its result.
 */
using System;

namespace ZALDETIA.SchedulerNET
{
    public class TemporaryDataKey
    {
        /// <summary>
        /// Keys start as String.Empty rather than null, which matters to the equality checks in
        /// TemporaryDataKeyList.FindBy.
        /// </summary>
        private String m_Key1 = String.Empty;
        private String m_Key2 = String.Empty;
        private String m_Key3 = String.Empty;
        private String m_Key4 = String.Empty;
        private String m_Key5 = String.Empty;
        /// <summary>
        /// Defaults to an empty string rather than null, so an unset result is still a non-null
        /// object.
        /// </summary>
        private object m_DataResult = string.Empty;

        public TemporaryDataKey()
        {
      
        }
        public String Key1
        {
            get{return m_Key1;}
            set{m_Key1=value;}
        }

        public String Key2
        {
            get{return m_Key2;}
            set{m_Key2=value;}
        }

        public String Key3
        {
            get{return m_Key3;}
            set{m_Key3=value;}
        }

        public String Key4
        {
            get{return m_Key4;}
            set{m_Key4=value;}
        }

        public String Key5
        {
            get{return m_Key5;}
            set{m_Key5=value;}
        }

        public object DataResult
        {
            get { return m_DataResult; }
            set { m_DataResult = value; }
        }

    }
}
