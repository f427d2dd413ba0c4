/*
 * A Windows Forms user control that shows and edits a quotation's header: date, name, project,
 * quote type, team member, client and client disclaimer. The host must set AppObject before
 * calling UpdateQuoteHeader. That call copies the quote into the controls, keeps a reference to
 * it, and shapes labels and panels from the application configuration. Edits flow back in two
 * ways: getters read the text boxes, while client, project and disclaimer changes are written
 * straight onto the held quotation. The fSettingText flag mutes QuoteSetDirty while the control
 * fills itself, so only later edits mark the quote dirty.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.IDataAccess;
using ZALDETIA.User;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.QuoteDataControl
{
	public partial class QuoteDataControl : System.Windows.Forms.UserControl, IQuoteDataControl
	{
		/// <summary>
		/// Copied from the quote's user quote number on each header update; nothing in the control
		/// edits it.
		/// </summary>
		private string m_sQuoteNumber = "";
		/// <summary>
		/// Project text captured when the project box gains focus, compared on leave to detect an
		/// edit.
		/// </summary>
		private string m_sPrevProject=string.Empty;

		public event OnQuoteSetDirtyHandler QuoteSetDirty;
		public event OnChangeClientHandler ChangeClient;
		public event OnProjectSearchHandler ProjectSearch;
		public event ProjectData.OnChangeProjectHandler ProjectChanged;
		/// <summary>
		/// True while UpdateQuoteHeader fills the controls; change handlers check it so those
		/// programmatic updates do not raise QuoteSetDirty.
		/// </summary>
		private bool fSettingText;
		private System.Guid			m_gClientID;
		private clsApplicationObject m_oAppObject;
		private ZALDETIA.CommonLibrary.Quotation.clsQuotation			m_oQuote;
		/// <summary>
		/// Client whose disclaimers are currently in the disclaimer combo; LoadClientDisclamers
		/// skips the reload while the quote's client still equals it.
		/// </summary>
		System.Guid _loadedClint = System.Guid.Empty;
		
		public QuoteDataControl()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

		}
		/// <summary>
		/// Reads m_oAppObject throughout, so AppObject must be set first. Steps that select combo
		/// items run inside the fSettingText window so their change events do not dirty the quote.
		/// </summary>
		public void UpdateQuoteHeader(clsQuotation oQuote, int ClientCount)
		{
			fSettingText = true;
			lblQuoteDate.Text = oQuote.CreationDate.ToLongDateString();
			txtQuote.Text = oQuote.QuotationName;
			txtProject.Text = oQuote.ProjectName;
			m_sQuoteNumber = oQuote.UserQuoteNumber;
			txtTeamMember.Text = oQuote.TeamMember;				

			// Every QuoteTypes value is listed, so the loop below finds the quote's type unless it
			// lies outside the enum's defined values, in which case index 0 stays selected.
			LoadQuoteTypes();

			foreach(QuoteTypes qt in comboQuoteType.Items)
			{
				if(qt==oQuote.QuoteType)
				{
					comboQuoteType.SelectedItem = qt;
					break;
				}
			}
			// Held before the disclaimer steps below, which read the quotation through m_oQuote.
			m_oQuote = oQuote;

            if (m_oAppObject.AppConfig.UseClientDisclaimers)
            {
                LoadClientDisclamers();
                SetClientDisclaimer();
            }
						
			// Seeding the field first lets the setter below see no change on any load, so
			// the quote's saved disclaimer is kept rather than reset to -1.
			m_gClientID = oQuote.ClientID;

			ClientID = oQuote.ClientID;

			// Runs after ClientID is set because CanChangeClient tests ClientID.
			butChangeClient.Visible = CanChangeClient(ClientCount,oQuote);
			
			fSettingText = false;

			if (m_oAppObject.AppConfig.SystemNameQuoteName.Length > 0)
			    lblQuote.Text = m_oAppObject.AppConfig.SystemNameQuoteName + ":";
			else
				lblQuote.Text = String.Format(lblQuote.Text, m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);

            if(m_oAppObject.AppConfig.SystemNameProjectName.Length > 0)
                lblProject.Text = m_oAppObject.AppConfig.SystemNameProjectName + ":";

            if(m_oAppObject.AppConfig.SystemNameClientSingular.Length >0)
                lblClientLbl.Text = m_oAppObject.AppConfig.SystemNameClientSingular + ":";
            
			pnlProject.Visible = m_oAppObject.AppConfig.ShowProjectFieldInQuoteSoldToTab;       

			// Retail mode or the team member option swaps the client, project and type panels for
			// the team member panel, moved up to sit just under the quote name box.
			if (m_oAppObject.AppConfig.RunInRetailMode || m_oAppObject.AppConfig.ShowTeamMemberField)
			{
				this.pnlClient.Visible = false;
				this.pnlProject.Visible = false;
				this.pnlQuoteType.Visible = false;
				this.pnlTeamMember.Visible = true;
				this.pnlTeamMember.Location = new Point(this.pnlTeamMember.Location.X, this.txtQuote.Bottom);
			}

			this.panelDisclaimer.Visible = m_oAppObject.AppConfig.UseClientDisclaimers;

			// Zero or less leaves the designer's max length in place.
			if (m_oAppObject.AppConfig.QuoteNameMaxLength > 0)
				this.txtQuote.MaxLength = m_oAppObject.AppConfig.QuoteNameMaxLength;

			if (m_oAppObject.AppConfig.ProjectNameMaxLength > 0)
				this.txtProject.MaxLength = m_oAppObject.AppConfig.ProjectNameMaxLength;

			this.lblQuoteDateLbl.Text = string.IsNullOrEmpty(m_oAppObject.AppConfig.SoldToTabQuoteDateDisplayName) ?
				String.Format(lblQuoteDateLbl.Text, m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps) : m_oAppObject.AppConfig.SoldToTabQuoteDateDisplayName;
			this.lblQuote.Text = String.Format(lblQuote.Text, m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
			this.lblType.Text = String.Format(lblType.Text, m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
		}

		/// <summary>
		/// Checks run in order and the first match returns false; true only when none applies. For
		/// example, a Sold quote is locked, while an AcceptedByBuilder one stays changeable only
		/// for users with the ReOrderQuote right. The first check locks a quote that already has a
		/// client when only one client is available, unless the user may search clients.
		/// </summary>
		private bool CanChangeClient(int ClientCount,clsQuotation Quote)
		{
			if(ClientID != Guid.Empty && ClientCount == 1 && !m_oAppObject.User.ValidateSecurity("UseClientSearchForExternalUsers"))
				return false;
			if(Quote.ChildType == ChildQuoteTypes.EngineerSpec && Quote.ServiceType == ServiceTypes.Searched)
                return false;
            if (m_oAppObject.User.ValidateSecurity("DisallowClientChangeOnQuote"))
               return false;
            if (Quote.QuoteTemplateID != 0)//copied from template or from catalog
               return false;
            switch (Quote.Status)
            {
               case QuoteStatus.Sold:
                  return false;
               case QuoteStatus.AcceptedByBuilder:
               case QuoteStatus.AcceptedByManufacturer:
                  if (!m_oAppObject.User.ValidateSecurity("ReOrderQuote"))
                     return false;
                  break;
            }
           if (m_oAppObject.IsQuoteMissingPK(m_oQuote))
			   return false;
           if (m_oAppObject.User.ValidateSecurity("DisallowClientChangeOnQuoteAfterSave") && !String.IsNullOrEmpty(Quote.QuoteNumber))
               return false;
            return true;
		}
		/// <summary>
		/// Selecting index 0 fires the combo's change event; UpdateQuoteHeader calls this while
		/// fSettingText is true, so that does not dirty the quote.
		/// </summary>
		private void LoadQuoteTypes()
		{
			comboQuoteType.Items.Clear();
			foreach(QuoteTypes qt in Enum.GetValues(typeof(QuoteTypes)))
				comboQuoteType.Items.Add(qt);
			comboQuoteType.SelectedIndex = 0;
		}
		/// <summary>
		/// A disclaimer ID of -1 on a quote with a client means none chosen yet, so the client's
		/// default is fetched; otherwise the quote's stored ID is used. E.g. ID -1 and a default of
		/// 7 selects the combo item with ID 7. Selecting an item fires
		/// comboBoxDisclaimer_SelectedIndexChanged, which writes the ID onto the quote; the
		/// preference is then fetched here for the chosen ID even if no item matched.
		/// </summary>
		private void SetClientDisclaimer()
		{
			int disclaimerPk = -1;
				if(m_oQuote.ClientDisclaimerID == -1 && !(m_oQuote.ClientID == Guid.Empty))
				{
				disclaimerPk = m_oAppObject.DataAccess.GetDefaultDisclaimerForClient(m_oQuote.ClientID);
				} else
				{
				disclaimerPk = m_oQuote.ClientDisclaimerID;
				}

			foreach(NameID nv in comboBoxDisclaimer.Items)
			{
			
				if (nv.ID == disclaimerPk)
				{
					comboBoxDisclaimer.SelectedItem = nv;
					break;
				}
			}
			m_oQuote.DisclaimerPreference = m_oAppObject.DataAccess.GetClientDisclaimer(disclaimerPk);
			
		}

		/// <summary>
		/// Reloads the combo only when the quote has a non-empty client that differs from the
		/// cached one; otherwise the existing items stay.
		/// </summary>
		private void LoadClientDisclamers()
		{
			if (m_oQuote != null && m_oQuote.ClientID != Guid.Empty && _loadedClint != m_oQuote.ClientID)
			{
				comboBoxDisclaimer.BeginUpdate();
				comboBoxDisclaimer.Items.Clear();
				List<NameID> disclaimerItems = m_oAppObject.DataAccess.GetDisclaimersForClientLimitedInfo(m_oQuote.ClientID);
				foreach (NameID nv in disclaimerItems)
				{
					comboBoxDisclaimer.Items.Add(nv);
				}
				comboBoxDisclaimer.EndUpdate();
				_loadedClint = m_oQuote.ClientID;
			}
		}

		public string QuoteDate
		{
			get
			{
				if(lblQuoteDate != null)
					return(lblQuoteDate.Text);
				return("");
			}
		}
		public string QuoteName
		{
			get
			{
				if(txtQuote!=null)
					return(txtQuote.Text);
				return("");
			}
		}
		public string QuoteNumber
		{
			get
			{
				return(m_sQuoteNumber);
			}
		}
		/// <summary>
		/// Falls back to ChildByDesigner when nothing is selected.
		/// </summary>
		public QuoteTypes QuoteType
		{
			get
			{
				if(comboQuoteType != null && comboQuoteType.SelectedItem != null)
					return((QuoteTypes)comboQuoteType.SelectedItem);
				return(QuoteTypes.ChildByDesigner);
			}
		}
		public string ProjectName
		{
			get
			{
				if(txtProject != null)
					return(txtProject.Text);
				return("");
			}
		}

		[Browsable(false), 
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public System.Guid ClientID
		{
			get
			{
				return(m_gClientID);
			}
			// Writes the client straight onto the held quotation and refreshes the client label,
			// so m_oQuote must already be set. When the value differs from the current one, the
			// quote's disclaimer ID is reset to -1 so SetClientDisclaimer picks the new client's
			// default.
			set
			{
				bool clientChanged = false;
				if(m_gClientID!=value)
					clientChanged = true;
				m_gClientID = value;
				m_oQuote.ClientID = m_gClientID;
                lblClient.Text = m_oAppObject.DataAccess.GetClientName(m_gClientID);
                
				//fix for retreival of disclimer. in this calling method while getting default disclaimer
				// it checks for _loadedClient which persists with previous value so make it empty here
				if(clientChanged)
				{
					_loadedClint = Guid.Empty;
					m_oQuote.ClientDisclaimerID = -1;
					LoadClientDisclamers();
					SetClientDisclaimer();
				}
			}
		}

		/// <summary>
		/// Refills the list only if the client differs from the cached one, then reselects the
		/// quote's disclaimer and refreshes its preference.
		/// </summary>
		public void ReloadDisclaimer()
		{
			LoadClientDisclamers();
			SetClientDisclaimer();
		}

		public ZALDETIA.IDataAccess.IDataAccess DataAccess
		{
			set
			{
				
			}
		}
		/// <summary>
		/// Also applies configuration-driven layout, so each assignment re-checks the project
		/// search button.
		/// </summary>
		public clsApplicationObject AppObject
		{
			set
			{
				m_oAppObject = value;
                UpdateFieldsForConfiguration();
			}
		}

		public string TeamMember
		{
			get
			{
				if(txtTeamMember != null)
					return(txtTeamMember.Text);
				return("");
			}
		}

		/// <summary>
		/// Shared by the quote name, project and team member boxes and the quote type combo.
		/// </summary>
		private void TextChangedEvent(object sender, System.EventArgs e)
		{
			if(!fSettingText)
			{
				QuoteSetDirty();
			}
		}

		/// <summary>
		/// Does nothing unless a ProjectSearch handler is attached and project data is not kept per
		/// opportunity. The handler fills the ref values and returns true on a pick; only then are
		/// the quote and project box updated. Setting the project text here runs TextChangedEvent
		/// outside the fSettingText window, so it raises QuoteSetDirty.
		/// </summary>
		private void btnProjSearch_Click(object sender, System.EventArgs e)
		{

            if (this.ProjectSearch != null && !m_oAppObject.AppConfig.ProjectLevelDataForOpportunities)
            {
                int projectID = -1;
                string projectName = string.Empty;
                string OppID = string.Empty;
                ProjectData pInfo= new ProjectData();
                if(m_oQuote!=null && this.ProjectSearch(ref projectID, ref projectName, ref OppID))
                {                            
                    pInfo.ProjectName = projectName;
                    pInfo.ProjectID = projectID;
                    pInfo.OpportunityID = OppID;
                    m_oQuote.ProjectID = projectID;
                    m_oQuote.ProjectInfo= pInfo;
                    this.txtProject.Text = projectName;

                    if (this.ProjectChanged != null)
                        this.ProjectChanged(pInfo);
                }
            }
		}

		/// <summary>
		/// Passes the current client so the handler knows which client is being replaced.
		/// </summary>
		private void butChangeClient_Click(object sender, System.EventArgs e)
		{
			ChangeClient(m_gClientID);
		}

		/// <summary>
		/// Writes the chosen disclaimer onto the quote even during header loading; only the dirty
		/// event is muted then.
		/// </summary>
		private void comboBoxDisclaimer_SelectedIndexChanged(object sender, EventArgs e)
		{
			if(comboBoxDisclaimer.SelectedItem != null && m_oQuote != null)
			{
				m_oQuote.ClientDisclaimerID = ((NameID)comboBoxDisclaimer.SelectedItem).ID;
				m_oQuote.DisclaimerPreference = m_oAppObject.DataAccess.GetClientDisclaimer(((NameID)comboBoxDisclaimer.SelectedItem).ID);
				if (!fSettingText)
				{
					QuoteSetDirty();
				}
			}
		}

		private void txtProject_Enter(object sender, EventArgs e)
		{
            m_sPrevProject = this.txtProject.Text;
		}

		/// <summary>
		/// When the project text changed while focused, resolves its ID. Manufacturer users with a
		/// network ask the remote SQL source. Others try the local store first and, if that yields
		/// a negative ID and the network is up, the remote source. A name that is not found leaves
		/// ID -1 in the quote's project info.
		/// </summary>
		private void txtProject_Leave(object sender, EventArgs e)
		{
            if (m_sPrevProject != this.txtProject.Text && !m_oAppObject.AppConfig.ProjectLevelDataForOpportunities)
            {
                int projectID = -1;
                bool networkAvailable = m_oAppObject.NetworkIsAvailable;
                ProjectData pInfo = new ProjectData(this.txtProject.Text);
                if (networkAvailable && m_oAppObject.User.Manufacturer)
                {
                    projectID = m_oAppObject.RemoteDataAccessSQL.GetProjectID(this.txtProject.Text, String.Empty, m_oAppObject.AppConfig.ProjectLevelDataForOpportunities);
                }
                else
                {
                    projectID = m_oAppObject.LocalDataAccess.GetProjectID(this.txtProject.Text, String.Empty);
                    if (projectID < 0 & networkAvailable)
                        m_oAppObject.RemoteDataAccess.GetProjectID(this.txtProject.Text, String.Empty, ref projectID);

                }
                pInfo.ProjectID = projectID;
                m_oQuote.ProjectID = projectID;
                m_oQuote.ProjectInfo = pInfo;
                if (this.ProjectChanged != null)
                    this.ProjectChanged(pInfo);
            }
		}

        /// <summary>
        /// With project data kept per opportunity, the search button is hidden and disabled and the
        /// project box is widened to the quote name box's width.
        /// </summary>
        private void UpdateFieldsForConfiguration()
        {
            if (m_oAppObject != null && m_oAppObject.AppConfig != null
                && m_oAppObject.AppConfig.ProjectLevelDataForOpportunities)
            {
                this.btnProjSearch.Visible = false;
                btnProjSearch.Enabled = false;
                this.txtProject.Width = txtQuote.Width;
            }
        }

		/// <summary>
		/// Leaves the selection unchanged when the type is not in the combo. Unlike the header
		/// update it does not set fSettingText, so a changed selection raises QuoteSetDirty.
		/// </summary>
		public void SetQuoteType(ZALDETIA.CommonLibrary.Quotation.QuoteTypes quoteType)
		{
			foreach(QuoteTypes qt in comboQuoteType.Items)
			{
				if (qt == quoteType)
				{
					comboQuoteType.SelectedItem = qt;
					return;
				}
			}
		}
		
	}
	/// <summary>
	/// Receives the client ID in effect before the change.
	/// </summary>
	public delegate void OnChangeClientHandler(System.Guid gOldClientID);
	/// <summary>
	/// Returns true when a project was chosen, with its ID, name and opportunity ID passed back
	/// through the ref parameters.
	/// </summary>
	public delegate bool OnProjectSearchHandler(ref int projectID, ref string projectName,ref string opportunityID);
	public delegate void OnQuoteSetDirtyHandler();
}
