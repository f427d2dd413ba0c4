/*
 * Holds a saved layout made of a size, a location, a maximized flag and a list of per-tab
 * preferences. Each tab preference stores a CurrentTab value, six strings and three sizes. All
 * members are simple read-write properties with no logic, so their meaning comes only from the
 * code that fills and reads them.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.SchedulerNET.Preference
{
    public class CalnovioPreference
    {
        private Size m_Size;
        private Point m_Location;
        private List<TabPreference> m_Tabs;

        /// <summary>
        /// Only the tab list is created here; Size and Point are structs, so they start as empty
        /// values of 0 by 0, and Maximized starts false.
        /// </summary>
        public CalnovioPreference()
        {
            m_Tabs = new List<TabPreference>();
        }
        #region Accessors
        /// <summary>
        /// The setter can replace the list, including with null, so code reading Tabs should not
        /// assume it still holds the list created in the constructor.
        /// </summary>
        public List<TabPreference> Tabs
        {
            get { return m_Tabs; }
            set { m_Tabs = value; }
        }

        public Point Location
        {
            get { return m_Location; }
            set { m_Location = value; }
        }
        public Size Size
        {
            get { return m_Size; }
            set { m_Size = value; }
        }
        public bool Maximized { get; set; }        
        #endregion
    }

    public class TabPreference
    {
        /// <summary>
        /// m_CurrentTab starts at the default value of the CurrentTab type; the strings start empty
        /// rather than null and the sizes start at 0 by 0.
        /// </summary>
        private CurrentTab m_CurrentTab;
        private string m_String = String.Empty;
        private string m_String1 = String.Empty;
        private string m_String2 = String.Empty;
        private string m_String3 = String.Empty;
        private string m_String4 = String.Empty;
        private string m_String5 = String.Empty;
        private Size m_Size1;
        private Size m_Size2;
        private Size m_Size3;

        #region Accessors        
        public CurrentTab CurrentTab
        {
            get { return m_CurrentTab; }
            set { m_CurrentTab = value; }
        }
        public string String
        {
            get { return m_String; }
            set { m_String = value; }
        }
        public string String1
        {
            get { return m_String1; }
            set { m_String1 = value; }
        }
        public string String2
        {
            get { return m_String2; }
            set { m_String2 = value; }
        }
        public string String3
        {
            get { return m_String3; }
            set { m_String3 = value; }
        }
        public string String4
        {
            get { return m_String4; }
            set { m_String4 = value; }
        }
        public string String5
        {
            get { return m_String5; }
            set { m_String5 = value; }
        }
        public Size Size1
        {
            get { return m_Size1; }
            set { m_Size1 = value; }
        }
        public Size Size2
        {
            get { return m_Size2; }
            set { m_Size2 = value; }
        }
        public Size Size3
        {
            get { return m_Size3; }
            set { m_Size3 = value; }
        }           
        #endregion
    }
}
