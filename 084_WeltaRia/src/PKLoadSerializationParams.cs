namespace WeltaRia
{
    using System.Xml;
    using ZALDETIA.CommonLibrary.Preferences;

    /// <summary>
    /// This class is used to contain parameters used in loading a windows salestool XML
    /// </summary>
    public class PKLoadSerializationParams
    {
        private bool m_bUpdatePK;
        private clsPreferencesList m_alPreferences;
        private XmlNode m_oInputXML;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="objectData">a reference to the root node of some serialization
        ///     i.e. Project, windowset</param>
        /// <param name="pkUpdate">if this is being loaded to a live project</param>
        /// <param name="preferences">preferences to load</param>
        public PKLoadSerializationParams(XmlNode objectData, bool pkUpdate, clsPreferencesList preferences)
        {
            this.m_oInputXML = objectData;
            this.m_bUpdatePK = pkUpdate;
            this.m_alPreferences = preferences;
        }

        /// <summary>
        /// Constructor (parameterless)
        /// </summary>
        public PKLoadSerializationParams() : this(null, false, new clsPreferencesList())
        {
        }

        /// <summary>
        /// Gets or sets a reference to the root node of some serialization
        /// i.e. Project, Windowset, etc...
        /// </summary>
       
        public XmlNode InputXML
        {
            get
            {
                return m_oInputXML;
            }
            set
            {
                m_oInputXML = value;
            }
        }

        /// <summary>
        /// Gets or sets whether or not this is a live project
        /// </summary>
       
        public bool UpdatePK
        {
            get
            {
                return m_bUpdatePK;
            }
            set
            {
                m_bUpdatePK = value;
            }
        }

        /// <summary>
        /// Gets or sets any preferences to load
        /// </summary>
        
        public clsPreferencesList Preferences
        {
            get
            {
                return m_alPreferences;
            }
            set
            {
                m_alPreferences = value;
            }
        }
    }
}
