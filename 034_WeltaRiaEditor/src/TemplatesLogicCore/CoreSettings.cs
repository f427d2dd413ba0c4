/*
 * Holds process-wide settings for the Rule Builder: a Paradigm+ SQL Server connection string, a
 * connection object rebuilt from it, the current template settings and an internal-options flag.
 * Callers reach one shared instance through CurrentSystemSettings. Changing the connection string
 * or the template raises SettingModified and then PropertyChanged, so listeners and bound views
 * see each change. Auto-save requests from the current template are routed back here and saved
 * with the stored connection string.
 */
#define DEBUG

using System;
using System.Data;
using System.Data.OleDb;
using System.Data.SqlClient;
using System.ComponentModel;

namespace WeltaRiaEditor.TemplatesLogicCore
{
    /// <summary>
    /// Core settings shared by the Rule Builder: the Paradigm+ database connection and the current template settings.
    /// </summary>
    public class CoreSettings : INotifyPropertyChanged
    {
        #region Paradigm+ configuration
        private string m_sParadigmPlusConnectionString = "";
        /// <summary>
        /// Connection string for external applications to the Paradigm+ database.
        /// </summary>
        public string ParadigmPlusConnectionString
        {
            get
            {
                return m_sParadigmPlusConnectionString;
            }
            set
            {
                // Assigning the same string does nothing: no new connection is built and no events
                // fire.
                if (m_sParadigmPlusConnectionString != value)
                {
                    // An old connection is closed before being replaced only if it is open; the
                    // new SqlConnection is only constructed, and nothing in this class opens it.
                    if (m_oParadigmPlusConnection != null)
                    {
                        if (m_oParadigmPlusConnection.State == ConnectionState.Open)
                        {
                            m_oParadigmPlusConnection.Close();
                            m_oParadigmPlusConnection = null;
                        }
                    }
                    m_sParadigmPlusConnectionString = value;

                    m_oParadigmPlusConnection = new SqlConnection(m_sParadigmPlusConnectionString);

                    // Both events fire only after the new connection exists, so handlers can
                    // already read ParadigmPlusConnection.
                    OnSettingModified();
                    OnPropertyChanged("ParadigmPlusConnectionString");
                }
            }
        }

        /// <summary>
        /// Database connection for Paradigm+, created from the connection string
        /// </summary>
        public SqlConnection ParadigmPlusConnection
        {
            get
            {
                return m_oParadigmPlusConnection;
            }
        }

        private SqlConnection m_oParadigmPlusConnection;

        /// <summary>
        /// Raised with empty EventArgs after a connection-string or template change;
        /// ShowInternalOptions changes do not raise it.
        /// </summary>
        public event EventHandler SettingModified;
        protected virtual void OnSettingModified()
        {
            if (SettingModified != null)
                SettingModified(this, new EventArgs());
        }

        /// <summary>
        /// Global static singleton copy of core settings.
        /// </summary>
        public static CoreSettings CurrentSystemSettings = new CoreSettings();

        private bool bShowInternalOptions;
        public bool ShowInternalOptions
        {
            get
            {
                return bShowInternalOptions;
            }
            set
            {
                // Unlike the other settings, a change here raises neither SettingModified nor
                // PropertyChanged, so bindings are not told of it.
                if (bShowInternalOptions != value)
                {
                    bShowInternalOptions = value;
                }
            }
        }

        #region Template settings
        private TemplateSettings.TemplateSettings oCurrentTemplateSettings = new TemplateSettings.TemplateSettings();
        /// <summary>
        /// The template settings for the currently-loaded template in the Rule Builder
        /// </summary>
        public TemplateSettings.TemplateSettings CurrentTemplateSettings
        {
            get
            {
                return oCurrentTemplateSettings;
            }
            set
            {
                // The AutoSaveRequested subscription moves from the old template to the new one,
                // so only the current template can trigger saves; null is accepted on either side.
                if (oCurrentTemplateSettings != value)
                {
                    if (oCurrentTemplateSettings !=null)
                        oCurrentTemplateSettings.AutoSaveRequested -= new EventHandler(oCurrentTemplateSettings_AutoSaveRequested);
                    oCurrentTemplateSettings = value;
                    if (oCurrentTemplateSettings != null)
                        oCurrentTemplateSettings.AutoSaveRequested += new EventHandler(oCurrentTemplateSettings_AutoSaveRequested);
                    OnSettingModified();
                    OnPropertyChanged("CurrentTemplateSettings");
                }
            }
        }

        /// <summary>
        /// Saves CurrentTemplateSettings rather than the sender, and passes the connection string,
        /// not the shared connection object.
        /// </summary>
        void oCurrentTemplateSettings_AutoSaveRequested(object sender, EventArgs e)
        {
            CurrentTemplateSettings.SaveToDatabase(this.ParadigmPlusConnectionString);
        }
        #endregion

        #endregion

        /// <summary>
        /// Closes and drops the shared connection only when it is open; a closed connection stays
        /// referenced.
        /// </summary>
        protected void Dispose()
		{
            if (m_oParadigmPlusConnection != null)
            {
                if (m_oParadigmPlusConnection.State == ConnectionState.Open)
                {
                    m_oParadigmPlusConnection.Close();
                    m_oParadigmPlusConnection = null;
                }
            }

		}

        #region Events
        /// <summary>
        /// Fired with the property name after ParadigmPlusConnectionString or
        /// CurrentTemplateSettings changes.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;

        protected virtual void OnPropertyChanged(string PropertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(PropertyName));
            }
        }

        #endregion
    }
}
