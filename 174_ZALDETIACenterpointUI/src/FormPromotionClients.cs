/*
 * Shows a promotion's name, dates and description read-only and lets the user move clients between
 * an unassociated list and an associated list before saving the associated set for that promotion.
 * Load fills the header fields and the associated list from the remote data access. Load Clients
 * fills the other list, and Find Clients adds picked clients straight to the associated list.
 * Every move records the client ID in a shared set. OK saves the whole associated list and, when
 * the promotion does not start in the future, sends the recorded IDs for a last-pricing update.
 * Column clicks on both lists share one handler that keeps per-list sort state.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using CenterpointUIResources;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.StockUnits;
using ZALDETIA.GeneralUI;
using WeltaRia.WebCommon;

namespace ZALDETIA.CenterpointUI
{
	public class FormPromotionClients : Form
	{
		HelpProvider hpHelpProvider;
		const string HELP_FILE_NAME = "CenterPoint.chm"; 
		const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/Promotion_Clients_Form.htm"; 

		private IContainer components;
		private GroupBox grpPromotionInformation;
		private TextBox txtName;
		private Label lblName;
		private Label lblEnd;
		private Label lblStart;
		private TextBox txtDescription;
		private Label lblDescription;
		private GroupBox grpClients;
		private GroupBox grpAssociatedClients;
		private Button butAddAssociated;
		private Button butRemoveAssociated;
		private ListView listViewClients;
		private ColumnHeader colClientName;
		private ColumnHeader colIntegrationID;
		private ListView listViewAssociatedClients;
		private ColumnHeader colAssociatedClientName;
		private TextBox txtStopDate;
		private TextBox txtStartDate;
		private Panel pnlBottom;
		private Button butOK;
		private Button butCancel;
		private ColumnHeader colAssociatedIntegrationID;
		private Panel panelFindClients;
		private Panel panelLoadClients;
		private Button buttonLoadClients;
		private Button buttonFindClients;

		clsApplicationObject AppObject;

		ZALDETIA.CommonLibrary.Promotion m_oPromotion;

		/// <summary>
		/// Last clicked column and direction for listViewClients; passed by ref into
		/// HandleClientColumnClick, which updates them on each header click.
		/// </summary>
		int m_iColumnClients;
		SortOrder m_eSortOrderClients;

		int m_iColumnAssociatedClients;
		SortOrder m_eSortOrderAssociatedClients;

		/// <summary>
		/// Value type per column, indexed by the clicked column number, so it needs one entry for
		/// each list column; both columns hold strings.
		/// </summary>
		Type[] m_oTypes;

        /// <summary>
        /// Used as a set: values are always null and only the keys matter. Writing through the
        /// indexer overwrites an existing key, so a client moved several times is recorded once,
        /// and one moved in and back out stays recorded.
        /// </summary>
        private SortedList<Guid, object> oModifiedClients = new SortedList<Guid, object>();

		public FormPromotionClients(Icon icon, clsApplicationObject AppObject, ZALDETIA.CommonLibrary.Promotion Promotion )
		{
			InitializeComponent();

			this.hpHelpProvider = new System.Windows.Forms.HelpProvider();
			this.HelpButton = true;
			this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
			this.hpHelpProvider.SetShowHelp(this, true);

			this.Icon = icon;

			this.AppObject = AppObject;
			m_oPromotion = Promotion;

			//Set column clicker up
			m_iColumnAssociatedClients = 0;
			m_iColumnClients = 0;
			m_eSortOrderAssociatedClients = SortOrder.Ascending;
			m_eSortOrderClients = SortOrder.Ascending;
			m_oTypes = new Type[2];
			m_oTypes[0] = typeof(string);
			m_oTypes[1] = typeof(string);

			// Both lists share one handler, which tells them apart by sender.
			listViewAssociatedClients.ColumnClick += new ColumnClickEventHandler(ClientList_ColumnClick);
			listViewClients.ColumnClick += new ColumnClickEventHandler(ClientList_ColumnClick);
		}

		/// <summary>
		/// Removes the first item whose Tag carries this client ID; returning at once ends the loop
		/// before the collection changes underneath it. Items with a null Tag are skipped.
		/// </summary>
		private void RemoveClientFromList(Guid clientID, ListView listView)
		{
			foreach (ListViewItem item in listView.Items)
			{
				if (item.Tag != null && ((ClientDataLimited)item.Tag).ClientID == clientID)
				{
					listView.Items.Remove(item);
					return;
				}
			}
		}

		/// <summary>
		/// Copies a search result into a ClientDataLimited so every item's Tag has the type the
		/// casts elsewhere in the form expect.
		/// </summary>
		private void AddClientToList(ClientSearchInformation clientInfo, ListView listView)
		{
			ClientDataLimited clientData = new ClientDataLimited();
			clientData.ClientID = clientInfo.ClientID;
			clientData.ClientName = clientInfo.ClientName;
			clientData.IntegrationID = clientInfo.IntegrationID;

			ListViewItem item = new ListViewItem();
			item.Text = clientData.ClientName;
			item.SubItems.Add(clientData.IntegrationID);
			item.Tag = clientData;

			listView.Items.Add(item);
		}

		/// <summary>
		/// Overload for data that is already ClientDataLimited; that same object becomes the Tag.
		/// </summary>
		private void AddClientToList(ClientDataLimited oClientInfo, ListView ListView)
		{
			ListViewItem item = new ListViewItem();
			item.Text = oClientInfo.ClientName; 
			item.SubItems.Add(oClientInfo.IntegrationID); 
			item.Tag = oClientInfo;

			ListView.Items.Add(item);
		}

		/// <summary>
		/// Linear scan of the items, matching on the ClientID in each Tag.
		/// </summary>
		private bool ListViewContainsClient(Guid clientID, ListView listView)
		{
			bool bClientAlreadyInList = false;

			foreach (ListViewItem item in listView.Items)
			{
				if (item.Tag != null && ((ClientDataLimited)item.Tag).ClientID == clientID)
				{
					bClientAlreadyInList = true;
					break;
				}
			}

			return bClientAlreadyInList;
		}


		private void butAddAssociated_Click(object sender, EventArgs e)
		{
			if (listViewClients.SelectedItems != null && listViewClients.SelectedItems.Count > 0)
			{
				foreach (ListViewItem item in listViewClients.SelectedItems)
				{
					if (item != null)
					{
						// The same ListViewItem object is moved, so it must leave one list before
						// joining the other; a ListViewItem cannot sit in two lists at once.
						listViewClients.Items.Remove(item);
						listViewAssociatedClients.Items.Add(item);

                        //Remember that it has been modified
                        oModifiedClients[((ClientDataLimited)item.Tag).ClientID] = null;
					}
				}
				// Re-sorts with the list's current sorter so moved items land in order.
				listViewAssociatedClients.Sort();
			}
		}

		private void butRemoveAssociated_Click(object sender, EventArgs e)
		{
			if (listViewAssociatedClients.SelectedItems != null && listViewAssociatedClients.SelectedItems.Count > 0)
			{
				foreach (ListViewItem item in listViewAssociatedClients.SelectedItems)
				{
					if (item != null)
					{
						listViewAssociatedClients.Items.Remove(item);
						listViewClients.Items.Add(item);

                        //Remember that it has been modified
                        oModifiedClients[((ClientDataLimited)item.Tag).ClientID] = null;
					}
				}
				listViewClients.Sort();
			}
		}

		private void butOK_Click(object sender, EventArgs e)
		{
			# region Gather the data
			// Builds the complete associated set, not just the changes, each entry pairing a
			// client with this promotion's ID.
			PromotionClientList oPromotionClientList = new PromotionClientList();
			int iPromotionID = m_oPromotion.ID;

			foreach(ListViewItem oAssociatedClients in listViewAssociatedClients.Items)
			{
				ClientDataLimited oClientData = (ClientDataLimited)oAssociatedClients.Tag;
				PromotionClient oPromotionClient = new PromotionClient();
				oPromotionClient.ClientID = oClientData.ClientID;
				oPromotionClient.PromotionID = iPromotionID;
				
				oPromotionClientList.Add(oPromotionClient);
			}
			#endregion

			#region Flush to DB
			// On failure the dialog stays open and the pricing update is skipped.
			if (!AppObject.RemoteDataAccessSQL.SavePromotionClients(iPromotionID, oPromotionClientList))
			{
				MessageBox.Show(Strings.FailedToSaveClientsForThePromotion);
				return;
			}

            //Set the client last pricing update if this promotion affects currently selected clients and the promotion start date is today or before
            if (oModifiedClients.Keys.Count > 0 && !m_oPromotion.StartsInFuture())
            {
                List<Guid> modifiedClients = new List<Guid>();
                foreach (Guid client in oModifiedClients.Keys)
                {
                    modifiedClients.Add(client);
                }
                AppObject.RemoteDataAccessSQL.UpdateClientLastPricingUpdate(0, modifiedClients);
            }
			#endregion

			// Setting DialogResult marks OK for the caller; Cancel gets its result from the
			// button's DialogResult set in the designer.
			DialogResult = DialogResult.OK;
			this.Close();
		}

		private void ClientList_ColumnClick(object sender, ColumnClickEventArgs e)
		{
			if (sender == listViewAssociatedClients)
			{
				// Passing the fields by ref lets the handler keep separate sort state for each
				// list.
				HandleClientColumnClick(ref m_iColumnAssociatedClients, ref m_eSortOrderAssociatedClients, listViewAssociatedClients, e.Column);
			}
			else
			{
				HandleClientColumnClick(ref m_iColumnClients, ref m_eSortOrderClients, listViewClients, e.Column);
			}
		}

		private void FormPromotionClients_Load(object sender, EventArgs e)
		{
			#region Populate GUI paritally with data we already know
			//General info banner
			txtName.Text = m_oPromotion.Name;
			txtStartDate.Text = m_oPromotion.StartDate.ToShortDateString();
			txtStopDate.Text = m_oPromotion.StopDate.ToShortDateString();

			string sDescription = m_oPromotion.Description;
			// Line breaks become spaces, so "a\r\nb" is shown as "a  b" with two spaces.
			sDescription = sDescription.Replace('\r', ' ');
			sDescription = sDescription.Replace('\n', ' ');
			txtDescription.Text = sDescription;
			#endregion

			#region Populate the GUI usign the data gathered on the networks
			//Associated clients
			ClientDataLimitedList oClientSelectionListSQL = AppObject.RemoteDataAccessSQL.GetPromotionClientList(m_oPromotion.ID);
			// Only the associated list is filled here; the unassociated list stays empty until
			// Load Clients is clicked.
			foreach(ClientDataLimited oClientInfo in oClientSelectionListSQL)
			{
				AddClientToList(oClientInfo, listViewAssociatedClients);
			}
			#endregion
		}

		/// <summary>
		/// Clicking the current column flips the direction and a new column starts ascending.
		/// Example: column 0 ascending, click 0 gives descending, then click 1 gives column 1
		/// ascending.
		/// </summary>
		private void HandleClientColumnClick(ref int ExistingColumn, ref SortOrder ExistingSortOrder, ListView ListView, int NewColumn)
		{
			Type oType = m_oTypes[NewColumn];

			if (NewColumn != ExistingColumn)
			{
				ExistingColumn = NewColumn;
				ExistingSortOrder = SortOrder.Ascending;
			}
			else
			{
				if (ExistingSortOrder == SortOrder.Ascending)
				{
					ExistingSortOrder = SortOrder.Descending;
				}
				else
				{
					ExistingSortOrder = SortOrder.Ascending;
				}
			}

			// Assigning a new comparer replaces the old one and makes the ListView sort again.
			ListView.ListViewItemSorter = new ListViewItemComparer(NewColumn, ExistingSortOrder, oType);
		}

		private void buttonLoadClients_Click(object sender, EventArgs e)
		{
			Cursor.Current = Cursors.WaitCursor;
			ClientDataLimitedList clients = AppObject.RemoteDataAccessSQL.GetClientsNamesAndIntegrationIDs(null);
			foreach(ClientDataLimited clientData in clients)
			{
				// Clients already in either list are skipped, so repeated clicks add no duplicates
				// and associated clients are not offered again. Loading does not mark anything
				// modified.
				if (!ListViewContainsClient(clientData.ClientID, listViewAssociatedClients) && !ListViewContainsClient(clientData.ClientID, listViewClients))
				{
					AddClientToList(clientData, listViewClients);
				}
			}
			Cursor.Current = Cursors.Default;
		}

		private void buttonFindClients_Click(object sender, EventArgs e)
		{
			frmSelectClient clientSearch = new frmSelectClient(AppObject.AppConfig, Icon, AppObject.RemoteDataAccessSQL, true, true, false);
			if (clientSearch.ShowDialog(this) == DialogResult.OK)
			{
				foreach (ClientSearchInformation clientInfo in clientSearch.SelectedClientNameGuids)
				{
					// Clients already associated are skipped. Others are added, taken out of the
					// unassociated list if present, and recorded as modified.
					if (!ListViewContainsClient(clientInfo.ClientID, listViewAssociatedClients))
					{
						AddClientToList(clientInfo, listViewAssociatedClients);
						RemoveClientFromList(clientInfo.ClientID, listViewClients);
                        oModifiedClients[clientInfo.ClientID] = null;
					}
				}
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Layout, text and sizes come from the form's resources. The unassociated list has its
		/// width held at 282 by equal minimum and maximum sizes, and both lists start with
		/// ascending Sorting.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormPromotionClients));
			this.grpPromotionInformation = new System.Windows.Forms.GroupBox();
			this.txtStopDate = new System.Windows.Forms.TextBox();
			this.txtStartDate = new System.Windows.Forms.TextBox();
			this.txtDescription = new System.Windows.Forms.TextBox();
			this.lblDescription = new System.Windows.Forms.Label();
			this.lblEnd = new System.Windows.Forms.Label();
			this.txtName = new System.Windows.Forms.TextBox();
			this.lblName = new System.Windows.Forms.Label();
			this.lblStart = new System.Windows.Forms.Label();
			this.grpClients = new System.Windows.Forms.GroupBox();
			this.listViewClients = new System.Windows.Forms.ListView();
			this.colClientName = new System.Windows.Forms.ColumnHeader();
			this.colIntegrationID = new System.Windows.Forms.ColumnHeader();
			this.panelLoadClients = new System.Windows.Forms.Panel();
			this.buttonLoadClients = new System.Windows.Forms.Button();
			this.grpAssociatedClients = new System.Windows.Forms.GroupBox();
			this.listViewAssociatedClients = new System.Windows.Forms.ListView();
			this.colAssociatedClientName = new System.Windows.Forms.ColumnHeader();
			this.colAssociatedIntegrationID = new System.Windows.Forms.ColumnHeader();
			this.panelFindClients = new System.Windows.Forms.Panel();
			this.buttonFindClients = new System.Windows.Forms.Button();
			this.butAddAssociated = new System.Windows.Forms.Button();
			this.butRemoveAssociated = new System.Windows.Forms.Button();
			this.pnlBottom = new System.Windows.Forms.Panel();
			this.butOK = new System.Windows.Forms.Button();
			this.butCancel = new System.Windows.Forms.Button();
			this.grpPromotionInformation.SuspendLayout();
			this.grpClients.SuspendLayout();
			this.panelLoadClients.SuspendLayout();
			this.grpAssociatedClients.SuspendLayout();
			this.panelFindClients.SuspendLayout();
			this.pnlBottom.SuspendLayout();
			this.SuspendLayout();
			// 
			// grpPromotionInformation
			// 
			this.grpPromotionInformation.Controls.Add(this.txtStopDate);
			this.grpPromotionInformation.Controls.Add(this.txtStartDate);
			this.grpPromotionInformation.Controls.Add(this.txtDescription);
			this.grpPromotionInformation.Controls.Add(this.lblDescription);
			this.grpPromotionInformation.Controls.Add(this.lblEnd);
			this.grpPromotionInformation.Controls.Add(this.txtName);
			this.grpPromotionInformation.Controls.Add(this.lblName);
			this.grpPromotionInformation.Controls.Add(this.lblStart);
			resources.ApplyResources(this.grpPromotionInformation, "grpPromotionInformation");
			this.grpPromotionInformation.Name = "grpPromotionInformation";
			this.grpPromotionInformation.TabStop = false;
			// 
			// txtStopDate
			// 
			resources.ApplyResources(this.txtStopDate, "txtStopDate");
			this.txtStopDate.Name = "txtStopDate";
			this.txtStopDate.ReadOnly = true;
			this.txtStopDate.TabStop = false;
			// 
			// txtStartDate
			// 
			resources.ApplyResources(this.txtStartDate, "txtStartDate");
			this.txtStartDate.Name = "txtStartDate";
			this.txtStartDate.ReadOnly = true;
			this.txtStartDate.TabStop = false;
			// 
			// txtDescription
			// 
			resources.ApplyResources(this.txtDescription, "txtDescription");
			this.txtDescription.Name = "txtDescription";
			this.txtDescription.ReadOnly = true;
			this.txtDescription.TabStop = false;
			// 
			// lblDescription
			// 
			resources.ApplyResources(this.lblDescription, "lblDescription");
			this.lblDescription.Name = "lblDescription";
			// 
			// lblEnd
			// 
			resources.ApplyResources(this.lblEnd, "lblEnd");
			this.lblEnd.Name = "lblEnd";
			// 
			// txtName
			// 
			resources.ApplyResources(this.txtName, "txtName");
			this.txtName.Name = "txtName";
			this.txtName.ReadOnly = true;
			this.txtName.TabStop = false;
			// 
			// lblName
			// 
			resources.ApplyResources(this.lblName, "lblName");
			this.lblName.Name = "lblName";
			// 
			// lblStart
			// 
			resources.ApplyResources(this.lblStart, "lblStart");
			this.lblStart.Name = "lblStart";
			// 
			// grpClients
			// 
			resources.ApplyResources(this.grpClients, "grpClients");
			this.grpClients.Controls.Add(this.listViewClients);
			this.grpClients.Controls.Add(this.panelLoadClients);
			this.grpClients.Name = "grpClients";
			this.grpClients.TabStop = false;
			// 
			// listViewClients
			// 
			this.listViewClients.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colClientName,
            this.colIntegrationID});
			resources.ApplyResources(this.listViewClients, "listViewClients");
			this.listViewClients.FullRowSelect = true;
			this.listViewClients.MaximumSize = new System.Drawing.Size(282, 600);
			this.listViewClients.MinimumSize = new System.Drawing.Size(282, 260);
			this.listViewClients.Name = "listViewClients";
			this.listViewClients.Sorting = System.Windows.Forms.SortOrder.Ascending;
			this.listViewClients.UseCompatibleStateImageBehavior = false;
			this.listViewClients.View = System.Windows.Forms.View.Details;
			// 
			// colClientName
			// 
			resources.ApplyResources(this.colClientName, "colClientName");
			// 
			// colIntegrationID
			// 
			resources.ApplyResources(this.colIntegrationID, "colIntegrationID");
			// 
			// panelLoadClients
			// 
			this.panelLoadClients.Controls.Add(this.buttonLoadClients);
			resources.ApplyResources(this.panelLoadClients, "panelLoadClients");
			this.panelLoadClients.Name = "panelLoadClients";
			// 
			// buttonLoadClients
			// 
			resources.ApplyResources(this.buttonLoadClients, "buttonLoadClients");
			this.buttonLoadClients.Name = "buttonLoadClients";
			this.buttonLoadClients.UseVisualStyleBackColor = true;
			this.buttonLoadClients.Click += new System.EventHandler(this.buttonLoadClients_Click);
			// 
			// grpAssociatedClients
			// 
			resources.ApplyResources(this.grpAssociatedClients, "grpAssociatedClients");
			this.grpAssociatedClients.Controls.Add(this.listViewAssociatedClients);
			this.grpAssociatedClients.Controls.Add(this.panelFindClients);
			this.grpAssociatedClients.MinimumSize = new System.Drawing.Size(288, 319);
			this.grpAssociatedClients.Name = "grpAssociatedClients";
			this.grpAssociatedClients.TabStop = false;
			// 
			// listViewAssociatedClients
			// 
			this.listViewAssociatedClients.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colAssociatedClientName,
            this.colAssociatedIntegrationID});
			resources.ApplyResources(this.listViewAssociatedClients, "listViewAssociatedClients");
			this.listViewAssociatedClients.FullRowSelect = true;
			this.listViewAssociatedClients.Name = "listViewAssociatedClients";
			this.listViewAssociatedClients.Sorting = System.Windows.Forms.SortOrder.Ascending;
			this.listViewAssociatedClients.UseCompatibleStateImageBehavior = false;
			this.listViewAssociatedClients.View = System.Windows.Forms.View.Details;
			// 
			// colAssociatedClientName
			// 
			resources.ApplyResources(this.colAssociatedClientName, "colAssociatedClientName");
			// 
			// colAssociatedIntegrationID
			// 
			resources.ApplyResources(this.colAssociatedIntegrationID, "colAssociatedIntegrationID");
			// 
			// panelFindClients
			// 
			this.panelFindClients.Controls.Add(this.buttonFindClients);
			resources.ApplyResources(this.panelFindClients, "panelFindClients");
			this.panelFindClients.Name = "panelFindClients";
			// 
			// buttonFindClients
			// 
			resources.ApplyResources(this.buttonFindClients, "buttonFindClients");
			this.buttonFindClients.Name = "buttonFindClients";
			this.buttonFindClients.UseVisualStyleBackColor = true;
			this.buttonFindClients.Click += new System.EventHandler(this.buttonFindClients_Click);
			// 
			// butAddAssociated
			// 
			resources.ApplyResources(this.butAddAssociated, "butAddAssociated");
			this.butAddAssociated.Name = "butAddAssociated";
			this.butAddAssociated.UseVisualStyleBackColor = true;
			this.butAddAssociated.Click += new System.EventHandler(this.butAddAssociated_Click);
			// 
			// butRemoveAssociated
			// 
			resources.ApplyResources(this.butRemoveAssociated, "butRemoveAssociated");
			this.butRemoveAssociated.Name = "butRemoveAssociated";
			this.butRemoveAssociated.UseVisualStyleBackColor = true;
			this.butRemoveAssociated.Click += new System.EventHandler(this.butRemoveAssociated_Click);
			// 
			// pnlBottom
			// 
			this.pnlBottom.Controls.Add(this.butOK);
			this.pnlBottom.Controls.Add(this.butCancel);
			resources.ApplyResources(this.pnlBottom, "pnlBottom");
			this.pnlBottom.Name = "pnlBottom";
			// 
			// butOK
			// 
			resources.ApplyResources(this.butOK, "butOK");
			this.butOK.Name = "butOK";
			this.butOK.UseVisualStyleBackColor = true;
			this.butOK.Click += new System.EventHandler(this.butOK_Click);
			// 
			// butCancel
			// 
			this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			resources.ApplyResources(this.butCancel, "butCancel");
			this.butCancel.Name = "butCancel";
			this.butCancel.UseVisualStyleBackColor = true;
			// 
			// FormPromotionClients
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.pnlBottom);
			this.Controls.Add(this.butRemoveAssociated);
			this.Controls.Add(this.butAddAssociated);
			this.Controls.Add(this.grpAssociatedClients);
			this.Controls.Add(this.grpClients);
			this.Controls.Add(this.grpPromotionInformation);
			this.MinimizeBox = false;
			this.Name = "FormPromotionClients";
			this.Load += new System.EventHandler(this.FormPromotionClients_Load);
			this.grpPromotionInformation.ResumeLayout(false);
			this.grpPromotionInformation.PerformLayout();
			this.grpClients.ResumeLayout(false);
			this.panelLoadClients.ResumeLayout(false);
			this.grpAssociatedClients.ResumeLayout(false);
			this.panelFindClients.ResumeLayout(false);
			this.pnlBottom.ResumeLayout(false);
			this.ResumeLayout(false);

		}
	}
}
