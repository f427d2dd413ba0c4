using System;
using System.Collections.Generic;

using System.ComponentModel;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;


namespace ZALDETIA.GeneralUI
{
	/// <summary>
	/// WinForms list of MOTD-supported applications to tick for a message. Entries are linked to
	/// the available applications by display name, not by ID.
	/// </summary>
	public class ApplicationAssociations : UserControl
	{
		private clsApplicationObject m_oAppObject;
		private ApplicationsList m_lAvailableApplications;
        private Dictionary<Guid, String> m_dCurrentApplications;
        private Dictionary<Guid, Dictionary<Guid, String>> m_dAssociatedApplications;
        private Guid m_gMessageID;

		private System.ComponentModel.IContainer components;
        private GroupBox gbxApplications;
        private CheckedListBox chklstApplications;

        public ApplicationAssociations()
		{
			InitializeComponent();
            m_gMessageID = new Guid();
			m_lAvailableApplications = new ApplicationsList();
            m_dCurrentApplications = new Dictionary<Guid,string>();
            m_dAssociatedApplications = new Dictionary<Guid, Dictionary<Guid, string>>();
		}

        /// <summary>
        /// Initializes the Application Associations control with a list of all available applications in the database which supports
        /// MOTD messages along with all currently associated applications.
        /// </summary>
        /// <param name="AppObject">The <code>clsApplicationObject</code> for this instance of ParadigmPLUS</param>
        /// <param name="CurrentApplicationsToMessage">A dictionary containing the Message ID (Guid) along with dictionaries of 
        /// Application ID (Guid) and Application Name (string).</param>
        /// <param name="AvailableApplications">A list of all applications currently supported within ParadigmPLUS</param>
        public void Initialize(clsApplicationObject AppObject, Dictionary<Guid, Dictionary<Guid, String>> CurrentApplicationsToMessage, ApplicationsList AvailableApplications)
        {
            m_oAppObject = AppObject;
            m_lAvailableApplications = AvailableApplications;
            // Applications of every message are merged into one set, and m_gMessageID keeps the
            // last key. Add throws if the same application ID appears twice, including across
            // repeated Initialize calls, since the set is never cleared.
            foreach (KeyValuePair<Guid, Dictionary<Guid, String>> row in CurrentApplicationsToMessage)
            {
                m_gMessageID = row.Key;
                foreach (KeyValuePair<Guid, string> KVP in CurrentApplicationsToMessage[m_gMessageID])
                {
                    m_dCurrentApplications.Add(KVP.Key, KVP.Value);
                }
            }

            InitializeControls();
        }

        /// <summary>
        /// Returns how many items are currently selected in the associated applications check list box.
        /// </summary>
        public int NumberOfItemsSelected
        {
            get
            {
                return chklstApplications.CheckedItems.Count;
            }
        }

        /// <summary>
        /// Returns a dictionary listing currently selected applications.
        /// </summary>
        /// <param name="MessageID">A Guid representing the current message.</param>
        /// <param name="AvailableApplications">List of Applications currently available in Paradigm.</param>
        public Dictionary<Guid, Dictionary<Guid, string>> AssociatedApplications(Guid MessageID, ApplicationsList AvailableApplications)
        {
            // A null or empty list returns the previous result untouched. The same dictionary
            // instance is returned on every call, so an earlier result is cleared by the next
            // call.
            if (AvailableApplications != null && AvailableApplications.Count > 0)
            {
                m_dAssociatedApplications.Clear(); // Always start with a clean dictionary.
                foreach (Applications app in AvailableApplications)
                {
                    // This must match the Scheduler-to-Calnovio mapping in InitializeControls,
                    // because checked items are matched by display name.
                    string strAppName = app.ApplicationName == "Scheduler" ? "Calnovio" : app.ApplicationName;
                    foreach(String strApp in chklstApplications.CheckedItems)
                    {
                        if (strApp == strAppName)
                        {
                            // The message key is added only when at least one checked name
                            // matches, so with nothing checked the result is empty.
                            if (!m_dAssociatedApplications.ContainsKey(MessageID))
                                m_dAssociatedApplications.Add(MessageID, new Dictionary<Guid,string>());

                            if (!m_dAssociatedApplications[MessageID].ContainsKey(app.ApplicationID))
                                m_dAssociatedApplications[MessageID].Add(app.ApplicationID, strAppName);
                        }
                    }
                }
            }

            return m_dAssociatedApplications;
        }

        /// <summary>
        /// Using the clsApplicationObject and associated Prefs this method
        /// initializes the Associated Applications group box with currently
        /// supported Apps and their current usage.
        /// </summary>
        private void InitializeControls()
        {
            chklstApplications.BeginUpdate();
            chklstApplications.Items.Clear();
            string strAppName = string.Empty;
			// Items follow the order of MOTDSupportedApplications and appear only for names also
			// present in the available list. Each is pre-checked when its ID was associated at
			// Initialize.
			foreach (string strApp in Enum.GetNames(typeof(MOTDSupportedApplications)))
			{
                foreach (Applications a in m_lAvailableApplications)
                {
                    strAppName = a.ApplicationName == "Scheduler" ? "Calnovio" : a.ApplicationName;

                    if (strApp == strAppName) // Calnovio was formerly 'Scheduler'.
                        chklstApplications.Items.Add(strAppName, m_dCurrentApplications.ContainsKey(a.ApplicationID));
                }

			}
            chklstApplications.EndUpdate();
		}

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
                if (components != null)
                {
                    components.Dispose();
                }
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ApplicationAssociations));
            this.gbxApplications = new System.Windows.Forms.GroupBox();
            this.chklstApplications = new System.Windows.Forms.CheckedListBox();
            this.gbxApplications.SuspendLayout();
            this.SuspendLayout();
            // 
            // gbxApplications
            // 
            this.gbxApplications.Controls.Add(this.chklstApplications);
            resources.ApplyResources(this.gbxApplications, "gbxApplications");
            this.gbxApplications.Name = "gbxApplications";
            this.gbxApplications.TabStop = false;
            // 
            // chklstApplications
            // 
            resources.ApplyResources(this.chklstApplications, "chklstApplications");
            this.chklstApplications.CheckOnClick = true;
            this.chklstApplications.FormattingEnabled = true;
            this.chklstApplications.Name = "chklstApplications";
            // 
            // ApplicationAssociations
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.gbxApplications);
            this.Name = "ApplicationAssociations";
            this.gbxApplications.ResumeLayout(false);
            this.ResumeLayout(false);

		}
		#endregion
    }
}
