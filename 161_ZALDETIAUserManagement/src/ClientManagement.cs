/*
 * Lists the clients visible to the current user and lets the user add, edit, sort, search, and
 * show or hide deleted clients. Every load goes through RefreshListViewClient, which passes a
 * client id to a thread-pool worker through m_gRefreshclientID: Guid.Empty reloads the whole list,
 * and any other id refreshes only that client's row. While the worker runs, a ZALDETIAThreadBox2
 * dialog blocks the form, and the worker sends each list-view change back to the UI thread with
 * Invoke. m_alClients caches the loaded clients; editing and the deleted-clients checkbox read
 * from it. Under full client control, adding and editing are passed to subscribers of the
 * NewClient and EditClient events; otherwise editing opens a ClientInfo dialog.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using WeltaRia.ProgrammingPoints;
using WeltaRia.WebCommon;
using ZALDETIA.ApplicationConfiguration;

namespace ZALDETIA.UserManagement
{
	public class ClientManagement : System.Windows.Forms.Form
	{
		#region Help Constants
		private HelpProvider hpHelpProvider;
		//Name of the compiled HTML/help file.
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/Client_Management/Client_Management_Form.htm";
		#endregion		

		/// <summary>
		/// Invoked on the UI thread by the worker; the bool selects update-in-place (true) or plain
		/// append (false).
		/// </summary>
		private delegate void AddListViewItemDelgate(ClientData data, bool checkForExistingEntry);
		private delegate void NoParameterDelegate();
		public delegate void OnEditClientHandler(Guid ClientID);
		/// <summary>
		/// Handlers report back through the ref parameters: the id of the client to refresh, and
		/// whether a refresh is wanted at all.
		/// </summary>
		public delegate void OnNewClientHandler(ref Guid ClientID, ref bool RefreshList);

		public event OnEditClientHandler EditClient;
		public event OnNewClientHandler NewClient;
		private int m_iColumn;              // column index being sorted
		private SortOrder m_eSortOrder;     // sort order (ascending / descending)
		/// <summary>
		/// Holds one entry per list column (name, number, attention, credit), indexed by column
		/// number and handed to ListViewItemComparer on a column click.
		/// </summary>
		private Type[] m_oTypes;
		private Guid m_gCurrentUserID;
		/// <summary>
		/// Stays null when GetUserInfo returns nothing; the Load handler then skips the initial
		/// load.
		/// </summary>
		private UserDataMgt m_oCurrentUser;
		/// <summary>
		/// Caches the clients last loaded, in load order; rows find their entry here through the
		/// ClientID stored in each item's Tag.
		/// </summary>
		private ClientDataList m_alClients;
		private clsApplicationConfiguration m_oConfigObject;
		private ZALDETIA.User.clsUser m_oUser;
		private ApplicationObject.clsApplicationObject m_oAppObject;
		/// <summary>
		/// Read by RefreshListViewClientThreaded to choose between a full reload (Guid.Empty) and a
		/// single-client refresh; reset to Guid.Empty once the dialog closes.
		/// </summary>
		private System.Guid m_gRefreshclientID;
		private WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints;

		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.Panel panelBottomButtons;
		private System.Windows.Forms.ListView listViewClients;
		private System.Windows.Forms.ColumnHeader columnHeaderName;
		private System.Windows.Forms.ColumnHeader columnHeaderNumber;
		private System.Windows.Forms.Button buttonEdit;
		private System.Windows.Forms.Button buttonAdd;
		private System.Windows.Forms.ColumnHeader columnHeaderAttention;
		private System.Windows.Forms.Button btnClose;
		private System.Windows.Forms.Panel panelSearch;
		private System.Windows.Forms.Label lblClientName;
		private System.Windows.Forms.Label lblClientNumber;
		private System.Windows.Forms.TextBox txtClientName;
		private System.Windows.Forms.TextBox txtCustomerNumber;
		private System.Windows.Forms.Button btnSearch;
		private System.Windows.Forms.ColumnHeader columnHeaderCredit;
		private System.Windows.Forms.CheckBox cbShowHideDeletedClients;
		private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
		private System.Windows.Forms.SplitContainer splitContainer1;
		private System.Windows.Forms.Button btnRefresh;

		public ClientManagement(Icon icon, Guid userID, clsApplicationConfiguration ConfigObject, ZALDETIA.User.clsUser User, ApplicationObject.clsApplicationObject AppObject, AProgrammingPoints programmingPoints)
		{
			InitializeComponent();
			hpHelpProvider = new HelpProvider();
			HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);

			m_oAppObject = AppObject;
			m_iColumn = 0;
			m_eSortOrder = SortOrder.Ascending;

			//Defines the programming points
			m_oProgrammingPoints = programmingPoints;

			m_oTypes = new Type[4];
			m_oTypes[0] = typeof(String);
			m_oTypes[1] = typeof(String);
			m_oTypes[2] = typeof(bool);
			m_oTypes[3] = typeof(System.Double);


			Icon = icon;
			m_gCurrentUserID = userID;
			m_oConfigObject = ConfigObject;
			m_oUser = User;

			// The search panel sits in splitContainer1.Panel1, so collapsing it hides the search
			// boxes unless search is forced.
			if (!m_oConfigObject.ForceSearchOnClientManagementForm )
			{
				splitContainer1.Panel1Collapsed = true;
			}

			string sSystemNameClientSingular = m_oConfigObject.SystemNameClientSingular;
			lblClientName.Text = String.Format(UserManagementResources.Strings.ClientName, sSystemNameClientSingular);			
			cbShowHideDeletedClients.Text = String.Format(UserManagementResources.Strings.ShowDeletedClients, m_oConfigObject.SystemNameClientPlural);

			UserDataMgt oCurrentUser = ClassLibrary.GetUserInfo(m_oConfigObject, m_oUser);

			// If no user info is found, the column-click and double-click handlers are never
			// attached and the add/edit settings below are skipped.
			if (oCurrentUser != null)
			{
				//Sets the title bar to say what kind of client management form they're getting and the user's name
				this.Text = String.Format(UserManagementResources.Strings.ClientManagementFormTitle, sSystemNameClientSingular, oCurrentUser.UserName);

				//change the top column of the client list to be "Client" or "Customer" which ever their system requires
				listViewClients.Columns[0].Text = sSystemNameClientSingular;

              // Toggle whether the Add buttons are displayed (gives them ability to require
              // use of their sales process for adding a new sales record)
              try
              {
                  bool bShowAddButtons = m_oConfigObject.ShowUserManagementAddButton;
                  buttonAdd.Visible = bShowAddButtons;
              }
              catch
              {
                  // Not important if this fails
              }



              m_oCurrentUser = oCurrentUser;

				//Will leave if the config string is true and the internal user and allow "Add Button" and "Modify button" enabled.
				//Otherwise sales user & custom user cannot add new client.
				if (m_oConfigObject.FullClientControl && m_oUser.Manufacturer)
				{
					buttonAdd.Enabled =  true;
					buttonEdit.Enabled = true;
				}
                else
				{
					buttonAdd.Enabled = false;
					buttonEdit.Enabled = true;
				}


				listViewClients.ColumnClick += new ColumnClickEventHandler(this.listViewClients_ColumnClick);
				listViewClients.DoubleClick += new EventHandler(this.buttonEdit_Click);

				if (!m_oConfigObject.DisplayClientCreditBalance)
				{
					// The column is matched by its header text, so it is hidden (width 0) only
					// when the header reads exactly "Credit Balance".
					foreach (ColumnHeader column in listViewClients.Columns)
					{
						if (column.Text == "Credit Balance")
						{
							column.Width = 0;
							break;
						}
					}
				}

			}

		}

		/// <summary>
		/// Creates a fresh data-access object on each call and needs m_oCurrentUser, which is set
		/// only when the constructor found user info.
		/// </summary>
		public bool IsUserManager()
		{
			IUserManagementDataAccess oDataAccess = ClassLibrary.CreateDataAccess(m_oConfigObject, m_oUser);
			return oDataAccess.IsUserClientManager(m_oCurrentUser);
		}

		/// <summary>
		/// ShowDialog blocks until the worker terminates the box, so m_gRefreshclientID stays set
		/// for the whole run and is cleared only afterwards.
		/// </summary>
		private void RefreshListViewClient(Guid ClientID)
		{
			this.m_gRefreshclientID = ClientID;
			ZALDETIAThreadBox2 oBox = new ZALDETIAThreadBox2("Loading List...", "Loading");
			ThreadPool.QueueUserWorkItem(new WaitCallback(RefreshListViewClientThreaded), oBox);
			oBox.ShowDialog();
			oBox.Dispose();
			oBox = null;
			m_gRefreshclientID = Guid.Empty;
		}

		/// <summary>
		/// Runs on a thread-pool thread; each list-view change goes through Invoke, which is
		/// synchronous, so rows are added in the order the worker sends them.
		/// </summary>
		private void RefreshListViewClientThreaded(object o)
		{
			ZALDETIAThreadBox2.NoParameterDelegate oInitThread = new ZALDETIAThreadBox2.NoParameterDelegate(((ZALDETIAThreadBox2)o).InitializeByDelegateOnly);
			ZALDETIAThreadBox2.NoParameterDelegate oTerminateThread = new ZALDETIAThreadBox2.NoParameterDelegate(((ZALDETIAThreadBox2)o).TerminateByDelegateOnly);
			RunDelegateOnThreadedUI((ZALDETIAThreadBox2)o, oInitThread, null);

			NoParameterDelegate oBeginUpdateList = new NoParameterDelegate(BeginUpdateOfListView);
			NoParameterDelegate oEndUpdateList = new NoParameterDelegate(EndUpdateOfListView);
			AddListViewItemDelgate oAddListViewItem = new AddListViewItemDelgate(AddClientToList);

			IUserManagementDataAccess oDataAccess = ClassLibrary.CreateDataAccess(m_oConfigObject, m_oUser);

			if (m_gRefreshclientID == Guid.Empty)
			{
				// Clears the rows and removes the sorter before refilling, so a full reload shows
				// clients in the order the data layer returns them.
				RunDelegateOnThreadedUI(this, oBeginUpdateList, null);

				// Manufacturer users see restricted data unless both
				// ShowRestrictedClientsForInternalUser and the user's
				// ManufacturerRestrictedClients are true; non-manufacturers never do.
				bool bAccessToRestrictedData = m_oUser.Manufacturer;
				// This functionality allows us to give certain internal users a view that simulates
				// what a client admin sees (when looking at their user management records)
				if (m_oUser.Manufacturer && (m_oConfigObject.ShowRestrictedClientsForInternalUser && m_oUser.ManufacturerRestrictedClients))
				{
					bAccessToRestrictedData = false;
				}


				if (m_oConfigObject.ForceSearchOnClientManagementForm)
				{
					// In search mode, the text box contents act as filters; RefreshList has
					// already validated them.
					m_alClients = oDataAccess.GetClientCorrespondingTo(m_gCurrentUserID, bAccessToRestrictedData, txtClientName.Text, txtCustomerNumber.Text);
				}
				else
				{
					
					m_alClients = oDataAccess.GetClientCorrespondingTo(m_gCurrentUserID, bAccessToRestrictedData);
				}
				for (int i = 0; i < m_alClients.Count; i++)
				{
					ClientData oClient = m_alClients[i];
					RunDelegateOnThreadedUI(this, oAddListViewItem, new object[] { oClient, false });
				}

				RunDelegateOnThreadedUI(this, oEndUpdateList, null);
			}
			else
			{
				// Only the first returned client is used; if the lookup returns nothing, neither
				// the rows nor the cache change.
				ClientDataList oClientDataList = oDataAccess.GetClientInfo(m_gRefreshclientID);
				if (oClientDataList.Count > 0)
				{
					ClientData oClient = oClientDataList[0];
					RunDelegateOnThreadedUI(this, oAddListViewItem, new object[] { oClient, true });
					// Runs on the worker thread itself, not through Invoke.
					UpdateClientArray(oClient);
				}
			}

			// Goes through the box overload, which skips the call if the box is canceled or not
			// yet created.
			RunDelegateOnThreadedUI(((ZALDETIAThreadBox2)o), oTerminateThread, null);
		}

		private void BeginUpdateOfListView()
		{
			listViewClients.BeginUpdate();
			listViewClients.ListViewItemSorter = null;
			listViewClients.Items.Clear();
		}

		private void EndUpdateOfListView()
		{
			listViewClients.EndUpdate();
		}

		/// <summary>
		/// Replaces the cached entry that has the same ClientID at its existing position, or
		/// appends the client if none matches. Example: cache [A, B, C] refreshed with B' finds B
		/// at index 1, removes it, and inserts B' at index 1, giving [A, B', C].
		/// </summary>
		private void UpdateClientArray(ClientData client)
		{
			bool bFoundResult = false;
			ClientData oCurrentClient = null;
			foreach (ClientData oData in m_alClients)
			{
				if (oData.ClientID == client.ClientID)
				{
					oCurrentClient = oData;
					bFoundResult = true;
					break;
				}
			}

			if (bFoundResult && oCurrentClient != null)
			{
				int iNewIndex = m_alClients.IndexOf(oCurrentClient);
				m_alClients.Remove(oCurrentClient);
				m_alClients.Insert(iNewIndex, client);
			}

			if (!bFoundResult)
			{
				m_alClients.Add(client);	//This is a new client so add it
			}
		}

		private void AddClientToList(ClientData data, bool CheckForExistingEntry)
		{
			// Converts the status to StatusTypes by name; Enum.Parse throws if the name is not a
			// StatusTypes member.
			ZALDETIA.CommonLibrary.StatusTypes eStatus = (ZALDETIA.CommonLibrary.StatusTypes)Enum.Parse(typeof(ZALDETIA.CommonLibrary.StatusTypes), data.Status.ToString());
			// Non-deleted clients are always shown; deleted ones are shown only while the checkbox
			// is checked.
			bool bAddToList = (eStatus != StatusTypes.Deleted) || ((eStatus == StatusTypes.Deleted) && cbShowHideDeletedClients.Checked);

			if (!CheckForExistingEntry)
			{
				if (bAddToList)
				{
					ListViewItem oItem = new ListViewItem(data.ClientName);
					oItem.SubItems.Add(data.IntegrationID);
					oItem.SubItems.Add(data.NeedsAttention ? UserManagementResources.Strings.True : UserManagementResources.Strings.False);
					oItem.SubItems.Add(data.CreditBalance.ToString("C"));
					// The ClientID in Tag is how edit and update later find this row's cached
					// ClientData.
					oItem.Tag = data.ClientID;
					switch (eStatus)
					{
						case StatusTypes.Active:
							oItem.Font = new Font(oItem.Font, FontStyle.Regular);
							oItem.ForeColor = SystemColors.ControlText;
							break;
						case StatusTypes.Inactive:
							oItem.Font = new Font(oItem.Font, FontStyle.Italic);
							oItem.ForeColor = SystemColors.GrayText;
							break;
						case StatusTypes.Deleted:
							oItem.Font = new Font(oItem.Font, FontStyle.Strikeout);
							oItem.ForeColor = SystemColors.GrayText;
							break;
					}


					listViewClients.Items.Add(oItem);
				}
			}
			else
			{
				// Update path: rewrites the row whose Tag matches the client id, in place.
				bool bFoundExistingEntry = false;
				ListViewItem oItem = null;
				foreach (ListViewItem item in listViewClients.Items)
				{
					if ((Guid)item.Tag == data.ClientID)
					{
						item.SubItems[0].Text = data.ClientName;
						item.SubItems[1].Text = data.IntegrationID;
						item.SubItems[2].Text = data.NeedsAttention.ToString();
						item.SubItems[3].Text = data.CreditBalance.ToString("C");
						switch (eStatus)
						{
							case StatusTypes.Active:
								item.Font = new Font(item.Font, FontStyle.Regular);
								item.ForeColor = SystemColors.ControlText;
								break;
							case StatusTypes.Inactive:
								item.Font = new Font(item.Font, FontStyle.Italic);
								item.ForeColor = SystemColors.GrayText;
								break;
							case StatusTypes.Deleted:
								item.Font = new Font(item.Font, FontStyle.Strikeout);
								item.ForeColor = SystemColors.GrayText;
								break;
						}

						oItem = item;
						bFoundExistingEntry = true;
						break;
					}
				}

				// A row whose client is now deleted while deleted clients are hidden is removed
				// instead of restyled.
				if (!bAddToList && oItem != null)
				{
					oItem.Remove();
				}

				if (!bFoundExistingEntry)
				{
					// No row exists yet, for example for a newly added client, so the plain append
					// path runs and applies the same visibility rule.
					AddClientToList(data, false);
				}
			}

		}

		/// <summary>
		/// NewClient must have a subscriber. If a handler asks for a refresh but leaves ClientID at
		/// Guid.Empty, the whole list reloads.
		/// </summary>
		private void buttonAdd_Click(object sender, System.EventArgs e)
		{
			Guid ClientID = Guid.Empty;
			bool RefreshList = false;
			NewClient(ref ClientID, ref RefreshList);
			if (RefreshList)
			{
				RefreshListViewClient(ClientID);
			}
		}

		private void buttonRefresh_Click(object sender, EventArgs e)
		{
			RefreshList();
		}

		/// <summary>
		/// Each column index must have an entry in m_oTypes. Clicking the same column flips the
		/// order; clicking a new one starts ascending. Since the form starts on column 0 ascending,
		/// the first click on column 0 sorts descending.
		/// </summary>
		private void listViewClients_ColumnClick(object sender, ColumnClickEventArgs e)
		{
			// Determine whether the column is the same as the last column clicked.
			Type type = m_oTypes[e.Column];
			if (e.Column != m_iColumn)
			{
				// Set the sort column to the new column.
				m_iColumn = e.Column;
				// Set the sort order to ascending by default.
				m_eSortOrder = SortOrder.Ascending;
			}
			else
			{
				// Determine what the last sort order was and change it.
				if (m_eSortOrder == SortOrder.Ascending)
					m_eSortOrder = SortOrder.Descending;
				else
					m_eSortOrder = SortOrder.Ascending;
			}

			// Call the sort method to manually sort.
			listViewClients.ListViewItemSorter = new ListViewItemComparer(e.Column, m_eSortOrder, type);
		}

		/// <summary>
		/// Also attached to the list's DoubleClick in the constructor.
		/// </summary>
		private void buttonEdit_Click(object sender, EventArgs e)
		{
			if (listViewClients.SelectedItems.Count > 0)
			{
				ListViewItem item = listViewClients.SelectedItems[0];
				ClientData oClient = new ClientData();
				foreach (ClientData temp in m_alClients)
				{
					if ((Guid)item.Tag == temp.ClientID)
					{
						oClient = temp;
						break;
					}
				}

				// This path requires the config flag, a manufacturer user, and the
				// ModifyClientRecord right. EditClient must have a subscriber, and that client's
				// row is refreshed afterwards whatever the handler did.
				if ((m_oConfigObject.FullClientControl) && (m_oUser.Manufacturer) && (m_oUser.ValidateSecurity("ModifyClientRecord")))
				{
					EditClient(oClient.ClientID);
					RefreshListViewClient(oClient.ClientID);
				}
                else
				{
					//Open the Client Information form.

					ClientInfo clientInfoForm = new ClientInfo(false, m_oCurrentUser.Manufacturer, m_oCurrentUser, m_oConfigObject, m_oUser, this.Icon, m_oAppObject, m_oProgrammingPoints);

					IUserManagementDataAccess oDataAccess = ClassLibrary.CreateDataAccess(m_oConfigObject, m_oUser);
					// Reloads the client from the data layer instead of using the cached copy, and
					// assumes at least one result.
					oClient = oDataAccess.GetClientInfo(oClient.ClientID)[0];

					clientInfoForm.SetAllInfo(oClient);
					clientInfoForm.SetAllClients(m_alClients);
					if (clientInfoForm.ShowDialog() == DialogResult.OK)
					{
						RefreshListViewClient(oClient.ClientID);
					}
				}
			}
			else
			{
				string sSystemNameClientSingular = m_oConfigObject.SystemNameClientSingular;
				// Falls back to the resource word when the configured name is null or empty.
				if (sSystemNameClientSingular == null || sSystemNameClientSingular.Length == 0)
				{
					sSystemNameClientSingular = UserManagementResources.Strings.Client;
				}

				ZALDETIABox.Show(UserManagementResources.Strings.PleaseSelectA + sSystemNameClientSingular, UserManagementResources.Strings.Error, MessageBoxButtons.OK);
			}


		}

		private void ClientManagement_Load(object sender, System.EventArgs e)
		{
			if (m_oCurrentUser != null)
				RefreshListViewClient(Guid.Empty);
		}

		//Used when calling an Invoke on either the thread box or another Form...;
		//Ensures that when running invoke, that delegate that is being sent doesn't have a reference to 
		//a Status box object
		private void RunDelegateOnThreadedUI(ClientManagement threadedDialog, System.Delegate inputDelegate, params object[] options)
		{
			if (options != null)
				threadedDialog.Invoke(inputDelegate, options);
			else
				threadedDialog.Invoke(inputDelegate);
		}


		private void RunDelegateOnThreadedUI(ZALDETIAThreadBox2 threadedDialog, System.Delegate inputDelegate, object[] options)
		{
			// When the box was canceled or has no UI yet, the call is skipped silently, including
			// the final terminate call.
			if (threadedDialog.UICreated && !threadedDialog.Canceled)
			{
				if (options != null)
					threadedDialog.Invoke(inputDelegate, options);
				else
					threadedDialog.Invoke(inputDelegate);
			}
		}

		private void btnSearch_Click(object sender, System.EventArgs e)
		{
			RefreshList();
		}

		/// <summary>
		/// Without forced search, this always triggers a full reload. With forced search, the name
		/// takes precedence: the number is validated only when the name is empty. A wildcard term
		/// needs at least 3 non-wildcard characters, so a wildcard plus two letters is rejected and
		/// a wildcard plus three is accepted.
		/// </summary>
		private void RefreshList()
		{
			if (m_oConfigObject.ForceSearchOnClientManagementForm)
			{
				string sSearchClientName = txtClientName.Text;
				string sSearchClientNumber = txtCustomerNumber.Text;

				// Whitespace-only entries count as empty here, while the checks below compare only
				// against "".
				if (
					(sSearchClientName == null || sSearchClientName.Trim().Length == 0) &&
					(sSearchClientNumber == null || sSearchClientNumber.Trim().Length == 0)
					)
				{
					ZALDETIABox.Show(UserManagementResources.Strings.YouMustEnterInEitherAClientNameOrACustomerNumberToSearchForYouMayUseAnAsteriskForWildcardSearchesButYouMustHaveAtLeast3CharactersInAdditionToTheAsterisk, UserManagementResources.Strings.UserManagementSearch);
					return;
				}

				bool bSearchByClientName = false;
				if (sSearchClientName != null && sSearchClientName != "")
				{
					bSearchByClientName = true;

					if (!ClassLibrary.ContainsNonWildCardChars(sSearchClientName))
					{
						ZALDETIABox.Show(UserManagementResources.Strings.YouAreNotAllowedToSearchForAllOfTheClientNamesPleaseRefineYourSearch, UserManagementResources.Strings.UserManagementSearch);
						return;
					}

					if (ClassLibrary.ContainsWildCardChars(sSearchClientName) && ClassLibrary.NumberOfNonWildCardChars(sSearchClientName) < 3)
					{
						ZALDETIABox.Show(UserManagementResources.Strings.YouAreNotAllowedToPerformAWildcardSearchForAClientNameWithLessThan3CharactersBesidesTheAsteriskPleaseRefineYourSearch, UserManagementResources.Strings.UserManagementSearch);
						return;
					}
				}

				if (!bSearchByClientName && sSearchClientNumber != null && sSearchClientNumber != "")
				{
					if (!ClassLibrary.ContainsNonWildCardChars(sSearchClientNumber))
					{
						ZALDETIABox.Show(UserManagementResources.Strings.YouAreNotAllowedToSearchForAllOfTheClientNumbersPleaseRefineYourSearch, UserManagementResources.Strings.UserManagementSearch);
						return;
					}

					if (ClassLibrary.ContainsWildCardChars(sSearchClientNumber) && ClassLibrary.NumberOfNonWildCardChars(sSearchClientNumber) < 3)
					{
						ZALDETIABox.Show(UserManagementResources.Strings.YouAreNotAllowedToPerformAWildcardSearchForAClientNumberWithLessThan3CharactersBesidesTheAsteriskPleaseRefineYourSearch, UserManagementResources.Strings.UserManagementSearch);
						return;
					}
				}
			}

			RefreshListViewClient(Guid.Empty);
		}

		/// <summary>
		/// Rebuilds the rows from the cached m_alClients without querying the data layer, so the
		/// visibility rule is applied to the last loaded data.
		/// </summary>
		private void cbShowHideDeletedClients_CheckedChanged(object sender, EventArgs e)
		{
			listViewClients.BeginUpdate();
			listViewClients.Items.Clear();
			foreach (ClientData temp in this.m_alClients)
			{
				this.AddClientToList(temp, false);
			}
			listViewClients.EndUpdate();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// btnClose is the CancelButton with DialogResult.Cancel, so Esc closes the form; the
		/// search panel goes in splitContainer1.Panel1 and the list in Panel2.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ClientManagement));
			this.panelBottomButtons = new System.Windows.Forms.Panel();
			this.cbShowHideDeletedClients = new System.Windows.Forms.CheckBox();
			this.btnClose = new System.Windows.Forms.Button();
			this.buttonEdit = new System.Windows.Forms.Button();
			this.buttonAdd = new System.Windows.Forms.Button();
			this.listViewClients = new System.Windows.Forms.ListView();
			this.columnHeaderName = new System.Windows.Forms.ColumnHeader();
			this.columnHeaderNumber = new System.Windows.Forms.ColumnHeader();
			this.columnHeaderAttention = new System.Windows.Forms.ColumnHeader();
			this.columnHeaderCredit = new System.Windows.Forms.ColumnHeader();
			this.panelSearch = new System.Windows.Forms.Panel();
			this.txtCustomerNumber = new System.Windows.Forms.TextBox();
			this.txtClientName = new System.Windows.Forms.TextBox();
			this.btnSearch = new System.Windows.Forms.Button();
			this.lblClientNumber = new System.Windows.Forms.Label();
			this.lblClientName = new System.Windows.Forms.Label();
			this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
			this.btnRefresh = new System.Windows.Forms.Button();
			this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
			this.splitContainer1 = new System.Windows.Forms.SplitContainer();
			this.panelBottomButtons.SuspendLayout();
			this.panelSearch.SuspendLayout();
			this.flowLayoutPanel1.SuspendLayout();
			this.tableLayoutPanel1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
			this.splitContainer1.Panel1.SuspendLayout();
			this.splitContainer1.Panel2.SuspendLayout();
			this.splitContainer1.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelBottomButtons
			// 
			this.panelBottomButtons.Controls.Add(this.cbShowHideDeletedClients);
			this.panelBottomButtons.Controls.Add(this.btnClose);
			resources.ApplyResources(this.panelBottomButtons, "panelBottomButtons");
			this.panelBottomButtons.Name = "panelBottomButtons";
			// 
			// cbShowHideDeletedClients
			// 
			resources.ApplyResources(this.cbShowHideDeletedClients, "cbShowHideDeletedClients");
			this.cbShowHideDeletedClients.Name = "cbShowHideDeletedClients";
			this.cbShowHideDeletedClients.UseVisualStyleBackColor = true;
			this.cbShowHideDeletedClients.CheckedChanged += new System.EventHandler(this.cbShowHideDeletedClients_CheckedChanged);
			// 
			// btnClose
			// 
			resources.ApplyResources(this.btnClose, "btnClose");
			this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnClose.Name = "btnClose";
			this.btnClose.UseVisualStyleBackColor = true;
			// 
			// buttonEdit
			// 
			resources.ApplyResources(this.buttonEdit, "buttonEdit");
			this.buttonEdit.Name = "buttonEdit";
			this.buttonEdit.UseVisualStyleBackColor = true;
			this.buttonEdit.Click += new System.EventHandler(this.buttonEdit_Click);
			// 
			// buttonAdd
			// 
			resources.ApplyResources(this.buttonAdd, "buttonAdd");
			this.buttonAdd.Name = "buttonAdd";
			this.buttonAdd.UseVisualStyleBackColor = true;
			this.buttonAdd.Click += new System.EventHandler(this.buttonAdd_Click);
			// 
			// listViewClients
			// 
			this.listViewClients.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
				this.columnHeaderName,
				this.columnHeaderNumber,
				this.columnHeaderAttention,
				this.columnHeaderCredit});
			resources.ApplyResources(this.listViewClients, "listViewClients");
			this.listViewClients.FullRowSelect = true;
			this.listViewClients.MultiSelect = false;
			this.listViewClients.Name = "listViewClients";
			this.listViewClients.UseCompatibleStateImageBehavior = false;
			this.listViewClients.View = System.Windows.Forms.View.Details;
			// 
			// columnHeaderName
			// 
			resources.ApplyResources(this.columnHeaderName, "columnHeaderName");
			// 
			// columnHeaderNumber
			// 
			resources.ApplyResources(this.columnHeaderNumber, "columnHeaderNumber");
			// 
			// columnHeaderAttention
			// 
			resources.ApplyResources(this.columnHeaderAttention, "columnHeaderAttention");
			// 
			// columnHeaderCredit
			// 
			resources.ApplyResources(this.columnHeaderCredit, "columnHeaderCredit");
			// 
			// panelSearch
			// 
			this.panelSearch.Controls.Add(this.txtCustomerNumber);
			this.panelSearch.Controls.Add(this.txtClientName);
			this.panelSearch.Controls.Add(this.btnSearch);
			this.panelSearch.Controls.Add(this.lblClientNumber);
			this.panelSearch.Controls.Add(this.lblClientName);
			resources.ApplyResources(this.panelSearch, "panelSearch");
			this.panelSearch.Name = "panelSearch";
			// 
			// txtCustomerNumber
			// 
			resources.ApplyResources(this.txtCustomerNumber, "txtCustomerNumber");
			this.txtCustomerNumber.Name = "txtCustomerNumber";
			// 
			// txtClientName
			// 
			resources.ApplyResources(this.txtClientName, "txtClientName");
			this.txtClientName.Name = "txtClientName";
			// 
			// btnSearch
			// 
			resources.ApplyResources(this.btnSearch, "btnSearch");
			this.btnSearch.Name = "btnSearch";
			this.btnSearch.UseVisualStyleBackColor = true;
			this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
			// 
			// lblClientNumber
			// 
			resources.ApplyResources(this.lblClientNumber, "lblClientNumber");
			this.lblClientNumber.Name = "lblClientNumber";
			// 
			// lblClientName
			// 
			resources.ApplyResources(this.lblClientName, "lblClientName");
			this.lblClientName.Name = "lblClientName";
			// 
			// flowLayoutPanel1
			// 
			this.flowLayoutPanel1.Controls.Add(this.buttonAdd);
			this.flowLayoutPanel1.Controls.Add(this.buttonEdit);
			this.flowLayoutPanel1.Controls.Add(this.btnRefresh);
			resources.ApplyResources(this.flowLayoutPanel1, "flowLayoutPanel1");
			this.flowLayoutPanel1.Name = "flowLayoutPanel1";
			// 
			// btnRefresh
			// 
			resources.ApplyResources(this.btnRefresh, "btnRefresh");
			this.btnRefresh.Name = "btnRefresh";
			this.btnRefresh.UseVisualStyleBackColor = true;
			this.btnRefresh.Click += new System.EventHandler(this.buttonRefresh_Click);
			// 
			// tableLayoutPanel1
			// 
			resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
			this.tableLayoutPanel1.Controls.Add(this.splitContainer1, 0, 0);
			this.tableLayoutPanel1.Controls.Add(this.flowLayoutPanel1, 0, 1);
			this.tableLayoutPanel1.Controls.Add(this.panelBottomButtons, 1, 1);
			this.tableLayoutPanel1.Name = "tableLayoutPanel1";
			this.tableLayoutPanel1.SetColumnSpan(this.splitContainer1, 2);
			// 
			// splitContainer1
			// 
			resources.ApplyResources(this.splitContainer1, "splitContainer1");
			this.splitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
			this.splitContainer1.Name = "splitContainer1";
			this.splitContainer1.Panel1.Controls.Add(this.panelSearch);
			this.splitContainer1.Panel2.Controls.Add(this.listViewClients);
			// 
			// ClientManagement
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.btnClose;
			this.Controls.Add(this.tableLayoutPanel1);
			this.Name = "ClientManagement";
			this.Load += new System.EventHandler(this.ClientManagement_Load);
			this.panelBottomButtons.ResumeLayout(false);
			this.panelBottomButtons.PerformLayout();
			this.panelSearch.ResumeLayout(false);
			this.panelSearch.PerformLayout();
			this.flowLayoutPanel1.ResumeLayout(false);
			this.tableLayoutPanel1.ResumeLayout(false);
			this.splitContainer1.Panel1.ResumeLayout(false);
			this.splitContainer1.Panel2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
			this.splitContainer1.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		#endregion
	}

}
