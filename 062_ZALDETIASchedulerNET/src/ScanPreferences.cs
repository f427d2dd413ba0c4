using System;
using System.Collections.Generic;

namespace ZALDETIA.SchedulerNET
{
    public class ScanPreferences
    {
        private string gValue = string.Empty;

        public string Value
        {
            get { return gValue; }
            set { gValue = value; }
        }

        private string gName = string.Empty;

        public string Name
        {
            get { return gName; }
            set { gName = value; }
        }
    }

    /// <summary>
    /// This is used only for Scanning Preferences
    /// </summary>
    public class ScanPreferencesList : List<ScanPreferences>
    {
        private ScanPreferencesEnum m_ScanPreferencesEnum;

        /// <summary>
        /// Builds the form a preference name must take to match a stored Name. Trims, escapes XML
        /// reserved characters, drops characters not allowed in an element name and doubles
        /// backslashes. For example, " Paper Size (A4)/Tray " becomes "PaperSizeA4Tray". A null
        /// argument throws at Trim.
        /// </summary>
        public string EscapeXMLStartElement(string strValue)
        {
            strValue = strValue.Trim();
            //characters that are reserved within XML that you need to escape
            // ampersand must be first or your output string will have double-escaped chars
            strValue = strValue.Replace("&", "&amp;");
            strValue = strValue.Replace("<", "&lt;");
            strValue = strValue.Replace(">", "&gt;");
            strValue = strValue.Replace("\"", "&quot;");
            strValue = strValue.Replace("'", "&apos;");
            //characters not allowed in an element name are removed, the backslash is doubled
            strValue = strValue.Replace(" ", "");
            strValue = strValue.Replace("(", "");
            strValue = strValue.Replace(")", "");
            strValue = strValue.Replace("/", "");
            strValue = strValue.Replace("\\", "\\\\");
            strValue = strValue.Replace(",", "");
            strValue = strValue.Replace("#", "");
            strValue = strValue.Replace(":", "");
            return strValue;
        }

        /// <summary>
        /// returns the instance of the requested scanning preference
        /// </summary>
        /// <param name="Name">Name of the setting to return</param>
        /// <returns>instance of the scanning preference</returns>
        public ScanPreferences this[string Name]
        {
            get
            {
                // Only the requested name is escaped; stored Names are compared as they are. A
                // preference only matches if its Name was saved in escaped form.
                Name = EscapeXMLStartElement(Name);

                // The match ignores case, and the first match in list order wins. If no entry
                // matches, the result is null and not an exception.
                for (int i = 0; i < this.Count; i++)
                {
                    ScanPreferences oScanPreferences = this[i];
                    if (oScanPreferences.Name.ToLower() == Name.ToLower())
                    {
                        return oScanPreferences;
                    }
                }

                return null;
            }
        }

        public ScanPreferencesEnum ScanPreferencesEnum
        {
            get { return m_ScanPreferencesEnum; }
            set { m_ScanPreferencesEnum = value; }
        }
    }
}
