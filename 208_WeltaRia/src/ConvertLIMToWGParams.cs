/*
 * Bundles the settings for converting a line item master to a window group into one object, so a
 * caller sets only what it needs and the rest keep the defaults from Reset. The constructor and
 * Reset share those defaults, and Reset returns a used instance to them.
 */
using System;

namespace WeltaRia
{
    /// <summary>
    /// class to contain all the parameters for the convert lim to wg method
    /// </summary>
    public class ConvertLIMToWGParams
    {
        #region private variables

        private Data.IDataAccess m_dataAccess;
        private Boolean m_screensRequired;
        private Boolean m_checkPKUpdate;
        private CommonLibrary.Preferences.clsPreferencesList m_Preferences;
        private WindowGroupContexts m_Context;
        private CommonLibrary.ConfiguratorTypes? m_ParentConfiguratorType;
        private string m_StrPKUpdateMessages;
        private bool m_ForCopy;
        #endregion ///end private variables

        #region public properties

        public Data.IDataAccess DataAccess
        {
            get { return m_dataAccess; }
            set { m_dataAccess = value; }
        }

        public Boolean ScreensRequired
        {
            get { return m_screensRequired; }
            set { m_screensRequired = value; }
        }

        public Boolean CheckPKUpdate
        {
            get { return m_checkPKUpdate; }
            set { m_checkPKUpdate = value; }
        }
        public CommonLibrary.Preferences.clsPreferencesList Preferences
        {
            get { return m_Preferences; }
            set { m_Preferences = value; }
        }
        public WindowGroupContexts Context
        {
            get { return m_Context; }
            set { m_Context = value; }
        }
        public CommonLibrary.ConfiguratorTypes? ParentConfiguratorType
        {
            get { return m_ParentConfiguratorType; }
            set { m_ParentConfiguratorType = value; }
        }

        public string PKUpdateMessages
        {
            get { return m_StrPKUpdateMessages; }
            set { m_StrPKUpdateMessages = value; }
        }

        public bool ForCopy
        {
            get { return m_ForCopy; }
            set { m_ForCopy = value; }
        }
        #endregion ///end public properties

        public ConvertLIMToWGParams()
        {
            // Defaults are set only in Reset, so a new field needs its default there to hold for
            // both new and reset instances.
            this.Reset();
        }

        /// <summary>
        /// resets the values to their defaults
        /// </summary>
        public void Reset()
        {
            this.m_dataAccess = null;
            m_screensRequired = false;
            m_checkPKUpdate = false;
            m_Preferences = null;
            // Context is the only property whose default is neither null nor false; a caller that
            // never sets it gets Quote_Wizard.
            m_Context = WindowGroupContexts.Quote_Wizard;
            // Null means no parent configurator type was given, which the nullable type keeps
            // apart from every real value.
            m_ParentConfiguratorType = null;
            // This starts as null rather than an empty string, so readers of PKUpdateMessages must
            // handle null.
            m_StrPKUpdateMessages = null;
            m_ForCopy = false;
        }

    }
}
