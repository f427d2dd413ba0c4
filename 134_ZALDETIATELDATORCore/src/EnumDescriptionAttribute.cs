/*
 * Attaches a display string to an enum member; EnumHelper.GetDescription reads it back by
 * reflection.
 */
using System;

namespace ZALDETIA.TELDATORCore
{
    public class EnumDescriptionAttribute : System.Attribute
    {
        private string m_strDescription;

        public EnumDescriptionAttribute(string strPrinterName)
        {
            // An empty string here makes ToList skip the member.
            m_strDescription = strPrinterName;
        }

        public string Description
        {
            get
            {
                return m_strDescription;
            }
        }
    }
}
