/*
 * Plant record with an ID, a name and an integer value, which default to 0, an empty string and 0.
 */
using System;

namespace ZALDETIA.SchedulerNET
{
    public class Plant
    {
        private int m_ID = 0;
        private String m_Name = "";
        private int m_Value = 0;

        public int ID
        {
            get { return m_ID; }
            set { m_ID = value; }
        }

        public String Name
        {
            get { return m_Name; }
            set { m_Name = value; }
        }

        public int Value
        {
            get { return m_Value; }
            set { m_Value = value; }
        }

        /// <summary>
        /// Builds a separate Plant with the same three values, so changing the copy leaves the
        /// original unchanged.
        /// </summary>
        public Plant CloneMe()
        {
            Plant oTemp = new Plant();
            oTemp.ID = ID;
            oTemp.Name = Name;
            oTemp.Value = Value;
            return oTemp;
        }
    }
}
