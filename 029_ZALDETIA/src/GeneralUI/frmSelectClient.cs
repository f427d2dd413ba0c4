/*
 * Searches for clients by integration ID, name, bill-to and a fourth extra field, and lets the
 * user pick one or several of the results. The search can also be narrowed to the children of a
 * chosen parent client. The constructor builds the title, labels, columns and panel layout from
 * the application configuration. Initialized then records the user's role and, for
 * non-manufacturers, runs a wildcard search at once. SearchForClients sends manufacturer searches
 * to the SQL access object and other searches to the remote access object, and stores each result
 * in its list item's Tag. Select or double-click closes the form with OK, and callers read the
 * choice through the property that matches the multiselect mode.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary.StockUnits;
using ZALDETIA.IDataAccess;
using ZALDETIA.RemoteDataAccess;
using ZALDETIA.GeneralUI.GeneralUIResources;
using ZALDETIA.CommonLibrary;

using System.Diagnostics.CodeAnalysis;
using System.Reflection;
using ZALDETIA.GeneralUI.Properties;

namespace ZALDETIA.GeneralUI
{
	public partial class frmSelectClient : Form
	{
		HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/User_Management/Select_Clients_Form.htm";

		#region Declarations
		private ARemoteDataAccessSQL m_oRDASQL;
		private ClientSearchInformation m_oClientSearchInformation;
		private ClientSearchInformation m_oRestrictByParentClient;
		private bool m_bOnlyAllowParentClients;
		private bool m_bAllowMultiselect;
		private bool m_bIsManufacturer;
		private Guid m_UserID;
		private IRemoteDataAccess m_RemoteDataAccess;
		private clsApplicationConfiguration m_oAppConfig;
		private ClientSearchOptions m_oCSO;
		#endregion

		/// <summary>
		/// Builds the title from the select text, then the parent text when only parent clients are
		/// allowed, then the plural or singular client name depending on multiselect.
		/// </summary>
		public frmSelectClient(clsApplicationConfiguration AppConfig, Icon Icon, ARemoteDataAccessSQL RDASQL, bool AllowRestrictByParentClient, bool AllowMultiselect, bool OnlyAllowParentClients)
		{
			InitializeComponent();
			hpHelpProvider = new HelpProvider();
			this.HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);
			this.Icon = Icon;
			m_oRDASQL = RDASQL;

			string strText = Strings.FormTitleSelect;
			if (OnlyAllowParentClients)
			{
				strText += Strings.FormTitleParent;
			}
			strText += AllowMultiselect ? AppConfig.SystemNameClientPlural : AppConfig.SystemNameClientSingular;

			this.Text = strText;

			if (AllowRestrictByParentClient)
			{
				// The caller's request is overridden by the data source, so the parent-restriction
				// panel shows only when it was requested and parent-child relationships are in
				// use.
				AllowRestrictByParentClient = this.m_oRDASQL.AreParentChildClientRelationshipsUsed();
			}
			this.pnlRestrictByParentClient.Visible = AllowRestrictByParentClient;
			this.grpRestrictByParentClient.Text = string.Format(Strings.RestrictByParent + " {0}", AppConfig.SystemNameClientSingular.ToLower());
			this.grpClients.Text = AppConfig.SystemNameClientPlural;
			this.lblParentClient.Text = string.Format(Strings.LableParentClient + " {0}", AppConfig.SystemNameClientSingular.ToLower());
			this.lblClientName.Text = string.Format(Strings.LableClientName, AppConfig.SystemNameClientSingular);
			this.clmClientName.Text = string.Format(Strings.ColumnClientName, AppConfig.SystemNameClientSingular);
			this.lvClients.MultiSelect = AllowMultiselect;
			this.m_bOnlyAllowParentClients = OnlyAllowParentClients;
			this.m_bAllowMultiselect = AllowMultiselect;
			this.m_oAppConfig = AppConfig;

			if (m_oAppConfig.ClientSearchConfiguration.ClientSearchFields.Count > 0)
			{
				this.pnlCustomSearch.Visible = true;
				// If the configuration has no field for this column, the enum name is used
				// instead. The same text labels both the search box and the list column it adds.
				var billToLabel = m_oAppConfig.ClientSearchConfiguration.GetField(ZALDETIA.ApplicationConfiguration.ClientSearchColumn.BillTo)?.Name ?? ZALDETIA.ApplicationConfiguration.ClientSearchColumn.BillTo.ToString();
				this.lblBillTo.Text = billToLabel + ":";
				this.lvClients.Columns.Add(billToLabel, 135, HorizontalAlignment.Left);

				var extraField4Label = m_oAppConfig.ClientSearchConfiguration.GetField(ZALDETIA.ApplicationConfiguration.ClientSearchColumn.ExtraField4)?.Name ?? ZALDETIA.ApplicationConfiguration.ClientSearchColumn.ExtraField4.ToString();
				this.lblExtraField4.Text = extraField4Label + ":";
				lvClients.Columns.Add(extraField4Label, 135, HorizontalAlignment.Left);
			}
			else
			{
				this.pnlCustomSearch.Visible = false;
				// Shrinking the form and the search panel by the hidden panel's height closes the
				// gap it would leave. List items still carry bill-to and extra-field subitems, but
				// no columns show them.
				this.Height -= pnlCustomSearch.Height;
				pnlSearch.Height -= pnlCustomSearch.Height;
			}

			// These defaults treat the user as a manufacturer until Initialized is called, so
			// searches go through m_oRDASQL and the null remote access object is never touched.
			m_bIsManufacturer = true;
			m_UserID = Guid.Empty;
			m_RemoteDataAccess = null;
		}

		/// <summary>
		/// Must run before any non-manufacturer search, because that path calls m_RemoteDataAccess.
		/// The automatic search passes "*" as the name, so it counts as search criteria.
		/// </summary>
		public void Initialized(bool isManufacturer, Guid userID, IRemoteDataAccess remoteDataAccess)
		{
			m_bIsManufacturer = isManufacturer;
			m_UserID = userID;
			m_RemoteDataAccess = remoteDataAccess;

			if (!isManufacturer)
			{
				// Search for clients automatically
				SearchForClients(string.Empty, "*", "", "");
			}
		}

		#region Properties
		/// <summary>
		/// Holds a value only after Select or a double-click closes the form with a row chosen;
		/// before that it returns null. Throws in multiselect mode.
		/// </summary>
		public ClientSearchInformation SelectedClientNameGuid
		{
			get
			{
				if (this.m_bAllowMultiselect)
				{
					throw new Exception("Cannot use SelectedClientNameGuid property with multiselect. Use the SelectedClientNameGuid property instead.");
				}
				return this.m_oClientSearchInformation;
			}
		}

		/// <summary>
		/// This is an iterator, so the single-select exception is raised when enumeration starts,
		/// not when the property is read. It also reflects the list view selection at that moment.
		/// </summary>
		public IEnumerable<ClientSearchInformation> SelectedClientNameGuids
		{
			get
			{
				if (!this.m_bAllowMultiselect)
				{
					throw new Exception("Cannot use SelectedClientNameGuids property without multiselect. Use the SelectedClientNameGuids property instead.");
				}
				if (this.lvClients.SelectedItems != null && this.lvClients.SelectedItems.Count > 0)
				{
					foreach (ListViewItem item in this.lvClients.SelectedItems)
					{
						yield return (ClientSearchInformation)item.Tag;
					}
				}
			}
		}
		#endregion

		#region Events
		private void btnSearch_Click(object sender, EventArgs e)
		{
			SearchForClients(txtIntegrationID.Text, txtClientName.Text, txtBillTo.Text, txtExtraField4.Text);
		}

		/// <summary>
		/// Clears earlier results before validating, so a search with no criteria leaves the list
		/// empty and shows an error instead.
		/// </summary>
		private void SearchForClients(string iIntegrationID, string clientName,string billTo,string ExtralField)
		{
			lvClients.Items.Clear();
			m_oCSO = new ClientSearchOptions();
			m_oCSO.IntegrationIDSearchString = iIntegrationID;
			m_oCSO.NameSearchString = clientName;
			m_oCSO.BillToSearchString = billTo;
			m_oCSO.ExtraField4SearchString = ExtralField;
			m_oCSO.OnlyParentClients = m_bOnlyAllowParentClients;
			// A parent chosen through the nested dialog stays in force for every later search.
			if (m_oRestrictByParentClient != null)
			{
				m_oCSO.RestrictByParentClient = m_oRestrictByParentClient.ClientID;
			}

			// A parent restriction alone counts as criteria, even when all text boxes are empty.
			bool gotSearchCriteria =
				!String.IsNullOrEmpty(m_oCSO.IntegrationIDSearchString) ||
				!String.IsNullOrEmpty(m_oCSO.NameSearchString) ||
				!String.IsNullOrEmpty(m_oCSO.BillToSearchString) ||
				!String.IsNullOrEmpty(m_oCSO.ExtraField4SearchString) ||
				m_oRestrictByParentClient != null;

			string strError = gotSearchCriteria ? String.Empty : Strings.NoSearchCriteriaSpecified;
			// An empty string clears any error left by an earlier attempt.
			errorProvider1.SetError(label1, strError);

			if (!gotSearchCriteria)
			{
				return;
			}

			// The manufacturer path replaces this list with the returned one, while the other path
			// fills this instance in place.
			ClientSearchInformationList results = new ClientSearchInformationList();
			if (m_bIsManufacturer)
			{
				// Manufacturer user - no restriction by the user's own parentage
				results = m_oRDASQL.GetClientSearchResults(m_oCSO);
			}
			else
			{
				// Client/Sub-Client users are automatically restricted by their parentage
				m_oCSO.IsManufacturer = m_bIsManufacturer;
				m_oCSO.UserID = m_UserID;

				m_RemoteDataAccess.GetClientSearchResults(m_oCSO, results);
			}

			foreach (ClientSearchInformation csi in results)
			{
				// Subitem order matches the columns: integration ID, name, then the bill-to and
				// extra-field columns added in the constructor.
				ListViewItem lviTemp = new ListViewItem(new string[] { csi.IntegrationID, csi.ClientName, csi.BillTo, csi.ExtraField4 });
				// The Tag carries the full result object back to the selection handlers and the
				// SelectedClientNameGuids property.
				lviTemp.Tag = csi;
				lvClients.Items.Add(lviTemp);
			}
		}

		private void btnClose_Click(object sender, EventArgs e)
		{
			this.Close();
		}

		private void btnSelect_Click(object sender, EventArgs e)
		{
			// With nothing selected the click is ignored and the form stays open. In multiselect
			// mode nothing is stored here, because the property reads the list view directly.
			if (this.lvClients.SelectedItems.Count > 0)
			{
				if (!m_bAllowMultiselect)
				{
					if (lvClients.SelectedItems[0] != null)
					{
						m_oClientSearchInformation = (ClientSearchInformation)lvClients.SelectedItems[0].Tag;
					}
				}
				this.DialogResult = DialogResult.OK;
				this.Close();
			}
		}

		private void lvClients_DoubleClick(object sender, EventArgs e)
		{
			if (this.lvClients.SelectedItems.Count > 0)
			{
				if (!m_bAllowMultiselect)
				{
					if (lvClients.SelectedItems[0] != null)
					{
						m_oClientSearchInformation = (ClientSearchInformation)lvClients.SelectedItems[0].Tag;
					}
				}
				this.DialogResult = DialogResult.OK;
				this.Close();
			}
		}

		private void btnSelectParentClient_Click(object sender, EventArgs e)
		{
			// The nested form has no parent panel, is single-select and lists only parent clients.
			// It is never Initialized, so it searches as a manufacturer through m_oRDASQL.
			frmSelectClient frm = new frmSelectClient(m_oAppConfig, this.Icon, m_oRDASQL, false, false, true);
			if (frm.ShowDialog(this) == DialogResult.OK)
			{
				m_oRestrictByParentClient = frm.SelectedClientNameGuid;
				txtParentClient.Text = m_oRestrictByParentClient.ClientName;
			}
			// A form shown with ShowDialog is not disposed on Close, so it is released here after
			// its selection has been read.
			frm.Dispose();
		}

		/// <summary>
		/// When the user hits enter within the form, we want to trigger the same search functionality that occurs when they hit the Search button
		/// </summary>
		private void btnIntegrationID_Or_ClientName_KeyDown(object sender, KeyEventArgs e)
		{
			// This handler is shared by the search text boxes. Return runs the same search as the
			// Search button, using the current text of all boxes.
			if (e.KeyCode == Keys.Return)
			{
				btnSearch.Focus();
				btnSearch_Click(sender, e);
			}
		}
		#endregion
	}
}
