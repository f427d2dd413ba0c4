/*
 * A Windows Forms dialog for choosing which pay terms are associated with one client, saved
 * through the remote data access object. Initialize loads every pay term and the client's flags,
 * then builds four name/ID lists. Each list is sorted with one name comparer so BinarySearch can
 * test membership. The combo box picks which associated list fills the right list box. The add and
 * remove handlers move entries between lists and redraw, and Save writes only the
 * client-associated list.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data;

using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.AdministrativeUI.AdministrativeUIresources;

namespace ZALDETIA.AdministrativeUI
{
	public class formClientPayTerms : System.Windows.Forms.Form
	{
		#region Controls and Variables

		private System.Windows.Forms.HelpProvider hpHelpProvider;


		// Help related constants used for linking to correct help file
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/Client_Management/Pay_Terms.htm";
		private System.Windows.Forms.Button butCancel;
		private System.Windows.Forms.Button butSave;
		private System.Windows.Forms.Panel pnlAddRemoveButtons;
		private System.Windows.Forms.Button butRemoveAll;
		private System.Windows.Forms.Button butRemove;
		private System.Windows.Forms.Button butAdd;
		private System.Windows.Forms.Button butAddAll;
		private System.Windows.Forms.ListBox lstAssociatedPayTerms;
		private System.Windows.Forms.ListBox lstAvailablePayTerms;
		private System.Windows.Forms.ComboBox cboAssociatedPayTerms;
		private System.Windows.Forms.GroupBox grpAvailablePayTerms;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		private ARemoteDataAccessSQL m_RDA;
		private Guid m_gClientID;

		/// <summary>
		/// Used for every Sort and BinarySearch here; a list must be sorted with this comparer
		/// before BinarySearch on it gives a correct answer.
		/// </summary>
		private NameGUIDComparerByName m_NameGuidComparer;
		/// <summary>
		/// Pay terms in neither associated list; shown in the left list box.
		/// </summary>
		private NameGUIDList m_listAvailable;
		/// <summary>
		/// Pay terms explicitly tied to the client; the only list butSave_Click persists.
		/// </summary>
		private NameGUIDList m_listClientAssociated;
		private NameGUIDList m_listAlwaysVisible;
		/// <summary>
		/// Union of the client-associated and always-visible lists, with no duplicates, since
		/// always-visible terms are added only when missing from the client list.
		/// </summary>
		private NameGUIDList m_listAllAssociated;

		/// <summary>
		/// These values must match the order of the three items loaded into cboAssociatedPayTerms.
		/// </summary>
		private const int ALL_ASSOCIATED_PAY_TERMS_COMBO_INDEX = 0;
		private const int CLIENT_ASSOCIATED_PAY_TERMS_COMBO_INDEX = 1;
		private const int ALWAYS_VISIBLE_PAY_TERMS_COMBO_INDEX = 2;

		#endregion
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

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(formClientPayTerms));
			this.butCancel = new System.Windows.Forms.Button();
			this.butSave = new System.Windows.Forms.Button();
			this.pnlAddRemoveButtons = new System.Windows.Forms.Panel();
			this.butRemoveAll = new System.Windows.Forms.Button();
			this.butRemove = new System.Windows.Forms.Button();
			this.butAdd = new System.Windows.Forms.Button();
			this.butAddAll = new System.Windows.Forms.Button();
			this.lstAssociatedPayTerms = new System.Windows.Forms.ListBox();
			this.lstAvailablePayTerms = new System.Windows.Forms.ListBox();
			this.cboAssociatedPayTerms = new System.Windows.Forms.ComboBox();
			this.grpAvailablePayTerms = new System.Windows.Forms.GroupBox();
			this.pnlAddRemoveButtons.SuspendLayout();
			this.grpAvailablePayTerms.SuspendLayout();
			this.SuspendLayout();
			// 
			// butCancel
			// 
			this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			resources.ApplyResources(this.butCancel, "butCancel");
			this.butCancel.Name = "butCancel";
			// 
			// butSave
			// 
			resources.ApplyResources(this.butSave, "butSave");
			this.butSave.Name = "butSave";
			this.butSave.Click += new System.EventHandler(this.butSave_Click);
			// 
			// pnlAddRemoveButtons
			// 
			this.pnlAddRemoveButtons.Controls.Add(this.butRemoveAll);
			this.pnlAddRemoveButtons.Controls.Add(this.butRemove);
			this.pnlAddRemoveButtons.Controls.Add(this.butAdd);
			this.pnlAddRemoveButtons.Controls.Add(this.butAddAll);
			resources.ApplyResources(this.pnlAddRemoveButtons, "pnlAddRemoveButtons");
			this.pnlAddRemoveButtons.Name = "pnlAddRemoveButtons";
			// 
			// butRemoveAll
			// 
			resources.ApplyResources(this.butRemoveAll, "butRemoveAll");
			this.butRemoveAll.Name = "butRemoveAll";
			this.butRemoveAll.Click += new System.EventHandler(this.butRemoveAll_Click);
			// 
			// butRemove
			// 
			resources.ApplyResources(this.butRemove, "butRemove");
			this.butRemove.Name = "butRemove";
			this.butRemove.Click += new System.EventHandler(this.butRemove_Click);
			// 
			// butAdd
			// 
			resources.ApplyResources(this.butAdd, "butAdd");
			this.butAdd.Name = "butAdd";
			this.butAdd.Click += new System.EventHandler(this.butAdd_Click);
			// 
			// butAddAll
			// 
			resources.ApplyResources(this.butAddAll, "butAddAll");
			this.butAddAll.Name = "butAddAll";
			this.butAddAll.Click += new System.EventHandler(this.butAddAll_Click);
			// 
			// lstAssociatedPayTerms
			// 
			resources.ApplyResources(this.lstAssociatedPayTerms, "lstAssociatedPayTerms");
			this.lstAssociatedPayTerms.Name = "lstAssociatedPayTerms";
			// 
			// lstAvailablePayTerms
			// 
			resources.ApplyResources(this.lstAvailablePayTerms, "lstAvailablePayTerms");
			this.lstAvailablePayTerms.Name = "lstAvailablePayTerms";
			// 
			// cboAssociatedPayTerms
			// 
			this.cboAssociatedPayTerms.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboAssociatedPayTerms.FormattingEnabled = true;
			this.cboAssociatedPayTerms.Items.AddRange(new object[] {
            resources.GetString("cboAssociatedPayTerms.Items"),
            resources.GetString("cboAssociatedPayTerms.Items1"),
            resources.GetString("cboAssociatedPayTerms.Items2")});
			resources.ApplyResources(this.cboAssociatedPayTerms, "cboAssociatedPayTerms");
			this.cboAssociatedPayTerms.Name = "cboAssociatedPayTerms";
			this.cboAssociatedPayTerms.SelectedIndexChanged += new System.EventHandler(this.cboAssociatedPayTerms_SelectedIndexChanged);
			// 
			// grpAvailablePayTerms
			// 
			this.grpAvailablePayTerms.Controls.Add(this.lstAvailablePayTerms);
			resources.ApplyResources(this.grpAvailablePayTerms, "grpAvailablePayTerms");
			this.grpAvailablePayTerms.Name = "grpAvailablePayTerms";
			this.grpAvailablePayTerms.TabStop = false;
			// 
			// formClientPayTerms
			// 
			this.AcceptButton = this.butSave;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.butCancel;
			this.Controls.Add(this.grpAvailablePayTerms);
			this.Controls.Add(this.cboAssociatedPayTerms);
			this.Controls.Add(this.butCancel);
			this.Controls.Add(this.butSave);
			this.Controls.Add(this.pnlAddRemoveButtons);
			this.Controls.Add(this.lstAssociatedPayTerms);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.MaximizeBox = false;
			this.Name = "formClientPayTerms";
			this.pnlAddRemoveButtons.ResumeLayout(false);
			this.grpAvailablePayTerms.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		#region Constructor

		public formClientPayTerms(ARemoteDataAccessSQL RDA, Guid ClientID, Icon icon)
		{
			InitializeComponent();       
 
			// Help Provider initialization
			hpHelpProvider = new HelpProvider();
			this.HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword (this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator (this, HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp (this, true);

			// Both must be set before Initialize, which queries pay terms through m_RDA for this
			// client.
			m_RDA              = RDA;
			m_gClientID        = ClientID;
			this.Icon = icon;

			Initialize();
		}

		#endregion
		
		#region Event Handlers

		/// <summary>
		/// Entries in the available list are never in either associated list, so appending them to
		/// both cannot create duplicates; re-sorting restores the BinarySearch order.
		/// </summary>
		private void butAddAll_Click(object sender, System.EventArgs e)
		{
			foreach (NameGUID ng in m_listAvailable)
			{
				m_listClientAssociated.Add(ng);
				m_listAllAssociated.Add(ng);
			}
			m_listClientAssociated.Sort(m_NameGuidComparer);
			m_listAllAssociated.Sort(m_NameGuidComparer);

			m_listAvailable.Clear();

			DisplayLists();
			lstAvailablePayTerms.SelectedIndex = -1;
			lstAssociatedPayTerms.SelectedIndex = -1;
		}

		/// <summary>
		/// Does nothing when no available item is selected. The new item is then selected on the
		/// right, which shows only when the current view lists it.
		/// </summary>
		private void butAdd_Click(object sender, System.EventArgs e)
		{
			NameGUID ng = (NameGUID)lstAvailablePayTerms.SelectedItem;
			if (ng == null)
				return;

			m_listAvailable.Remove(ng);
			m_listClientAssociated.Add(ng);
			m_listAllAssociated.Add(ng);
			m_listClientAssociated.Sort(m_NameGuidComparer);
			m_listAllAssociated.Sort(m_NameGuidComparer);

			DisplayLists();
			lstAvailablePayTerms.SelectedIndex = -1;
			lstAssociatedPayTerms.SelectedItem = ng;
  		}

		/// <summary>
		/// Behaviour depends on the view and on whether the term is always visible. Example: in the
		/// all-associated view, an always-visible term that is not client-associated is refused.
		/// One that is client-associated leaves only the client list, stays in the all-associated
		/// list, and is not returned to available. A term that is not always visible returns to
		/// available, leaves both associated lists, and is selected on the left.
		/// </summary>
		private void butRemove_Click(object sender, System.EventArgs e)
		{
			NameGUID ng = (NameGUID)lstAssociatedPayTerms.SelectedItem;
			if (ng == null)
				return;

			bool IsAllAssociatedSelected = (cboAssociatedPayTerms.SelectedIndex == ALL_ASSOCIATED_PAY_TERMS_COMBO_INDEX);
			bool IsAlwaysVisiblePayTerms = (m_listAlwaysVisible.BinarySearch(ng, m_NameGuidComparer) >= 0);

			if (IsAllAssociatedSelected & IsAlwaysVisiblePayTerms)
				if (m_listClientAssociated.BinarySearch(ng, m_NameGuidComparer) < 0)
				{
					MessageBox.Show(AdministrativeUIresources.Strings.ThisPayTermIsAlwaysVisibleItCannotBeRemoved, 
						AdministrativeUIresources.Strings.CannotRemovePayTerm, MessageBoxButtons.OK);
					return;
				}

			RemoveEntryFromSortedList(ng, m_listClientAssociated);
			// Always-visible terms never go back to the available list, because they stay in the
			// all-associated list.
			if (!IsAlwaysVisiblePayTerms)
			{
				m_listAvailable.Add(ng);
				m_listAvailable.Sort(m_NameGuidComparer);

				RemoveEntryFromSortedList(ng, m_listAllAssociated);	
			}

			if (IsAllAssociatedSelected & IsAlwaysVisiblePayTerms)
			{
				MessageBox.Show(AdministrativeUIresources.Strings.ThisAlwaysVisiblePayTermHasBeenRemovedFromTheListOfClientAssociatedPayTerms, 
					AdministrativeUIresources.Strings.RemovedPayTerm, MessageBoxButtons.OK);
				return;
			}

			DisplayLists();
			NameGUID ngGoAbove = null;
			if (!IsAlwaysVisiblePayTerms)
				ngGoAbove = ng;

			lstAvailablePayTerms.SelectedItem = ngGoAbove;
			lstAssociatedPayTerms.SelectedIndex = -1;

		}

		/// <summary>
		/// Only terms that are not always visible go back to available and leave the all-associated
		/// list. The client list is cleared after the loop, because changing it while the foreach
		/// runs over it would throw.
		/// </summary>
		private void butRemoveAll_Click(object sender, System.EventArgs e)
		{
			foreach (NameGUID ng in m_listClientAssociated)
				if (m_listAlwaysVisible.BinarySearch(ng, m_NameGuidComparer) < 0)
				{
					m_listAvailable.Add(ng);
					RemoveEntryFromSortedList(ng, m_listAllAssociated);
				}
			m_listClientAssociated.Clear();
			m_listAvailable.Sort(m_NameGuidComparer);

			DisplayLists();
			lstAvailablePayTerms.SelectedIndex = -1;
			lstAssociatedPayTerms.SelectedIndex = -1;
		}

		/// <summary>
		/// Always-visible terms that are not client-associated are not part of the saved list.
		/// </summary>
		private void butSave_Click(object sender, System.EventArgs e)
		{
			m_RDA.SaveClientToPayTerms(m_gClientID, m_listClientAssociated);
			DialogResult = DialogResult.OK;
		}
  		/// <summary>
  		/// The always-visible view is read-only: all four move buttons are disabled while it is
  		/// selected.
  		/// </summary>
  		private void cboAssociatedPayTerms_SelectedIndexChanged(object sender, System.EventArgs e)
 		{
			bool IsAlwaysVisiblePayTermList = (cboAssociatedPayTerms.SelectedIndex == ALWAYS_VISIBLE_PAY_TERMS_COMBO_INDEX);
			butAdd.Enabled		  = !IsAlwaysVisiblePayTermList;
			butAddAll.Enabled	  = !IsAlwaysVisiblePayTermList;
			butRemove.Enabled	  = !IsAlwaysVisiblePayTermList;
			butRemoveAll.Enabled  = !IsAlwaysVisiblePayTermList;

			DisplayCurrentAssociatedList();
  		}
		#endregion

		#region Private Methods

		/// <summary>
		/// GetPayTerms(null) supplies the full set of pay terms used to work out the available
		/// list.
		/// </summary>
		private void Initialize()
		{
			m_NameGuidComparer = new NameGUIDComparerByName();

			PayTermsList AllPayTermsList          = m_RDA.GetPayTerms(null);
			PayTermsList ClientPayTermsList       = new PayTermsList();
			PayTermsList AlwaysVisiblePayTermList = new PayTermsList();

			foreach (PayTerms PayTerms in m_RDA.GetPayTerms(m_gClientID))
			{	// GetPayTerms(m_gClientID) returns all Pay Terms + associated with client property
				if (PayTerms.IsClientAssociated)
					ClientPayTermsList.Add(PayTerms);

				if (PayTerms.AlwaysVisible)
					AlwaysVisiblePayTermList.Add(PayTerms);
			}

			m_listClientAssociated = new NameGUIDList();
			m_listAlwaysVisible	   = new NameGUIDList();
			m_listAllAssociated    = new NameGUIDList();
			NameGUIDList listAll   = new NameGUIDList();

			PopulateNameGUIDList(ClientPayTermsList, m_listClientAssociated);
			PopulateNameGUIDList(AlwaysVisiblePayTermList, m_listAlwaysVisible);
			PopulateNameGUIDList(AllPayTermsList, listAll);

			m_listClientAssociated.Sort(m_NameGuidComparer);
			m_listAlwaysVisible.Sort(m_NameGuidComparer);

			// Builds the union. Example: with client list {A, B} and always-visible list {B, C},
			// the result is {A, B, C}, because B is skipped as already present.
			foreach (NameGUID ng in m_listClientAssociated)
				m_listAllAssociated.Add(ng);
			foreach (NameGUID ng in m_listAlwaysVisible)
				if (m_listClientAssociated.BinarySearch(ng, m_NameGuidComparer) < 0)
					m_listAllAssociated.Add(ng);
			m_listAllAssociated.Sort(m_NameGuidComparer);
		
			// Available means every pay term not in the all-associated list, matched through the
			// comparer rather than by ID.
			m_listAvailable = new NameGUIDList();
			foreach (NameGUID ng in listAll)
				if (m_listAllAssociated.BinarySearch(ng, m_NameGuidComparer) < 0)
					m_listAvailable.Add(ng);
			m_listAvailable.Sort(m_NameGuidComparer);

			// Setting the index raises SelectedIndexChanged, which draws the associated list box,
			// so only the available list is drawn explicitly.
			cboAssociatedPayTerms.SelectedIndex = ALL_ASSOCIATED_PAY_TERMS_COMBO_INDEX;
			DisplayAvailableList();
		}
		/// <summary>
		/// The list must already be sorted with m_NameGuidComparer; an entry that is not found is
		/// ignored.
		/// </summary>
		private void RemoveEntryFromSortedList(NameGUID g, NameGUIDList SortedList)
		{
			int Index = SortedList.BinarySearch(g, m_NameGuidComparer);
			if (Index >= 0)
				SortedList.RemoveAt(Index);
		}
		/// <summary>
		/// The pay-terms code becomes the display name, so sorting and matching go by code.
		/// </summary>
		private void PopulateNameGUIDList(PayTermsList Source, NameGUIDList Destination)
		{
			foreach (PayTerms cat in Source)
			{
				NameGUID ng = new NameGUID();
				ng.ID       = cat.PayTermsID;
				ng.Name     = cat.PayTermsCode;

				Destination.Add(ng);
			}
		}
		private void DisplayLists()
		{
			DisplayAvailableList();
			DisplayCurrentAssociatedList();
		}
		/// <summary>
		/// Draws nothing when the combo has no selection (index -1).
		/// </summary>
		private void DisplayCurrentAssociatedList()
		{
			if (cboAssociatedPayTerms.SelectedIndex == ALWAYS_VISIBLE_PAY_TERMS_COMBO_INDEX)
				DisplayAlwaysVisibleList();
			else if (cboAssociatedPayTerms.SelectedIndex == ALL_ASSOCIATED_PAY_TERMS_COMBO_INDEX)
				DisplayAllAssociatedList();
			else if (cboAssociatedPayTerms.SelectedIndex == CLIENT_ASSOCIATED_PAY_TERMS_COMBO_INDEX)
				DisplayClientAssociatedList();
		}
		private void DisplayAvailableList()
		{
			DisplayList(lstAvailablePayTerms, m_listAvailable);
		}
		private void DisplayClientAssociatedList()
		{
			DisplayList(lstAssociatedPayTerms, m_listClientAssociated);
		}
		private void DisplayAllAssociatedList()
		{
			DisplayList(lstAssociatedPayTerms, m_listAllAssociated);
		}
		private void DisplayAlwaysVisibleList()
		{
			DisplayList(lstAssociatedPayTerms, m_listAlwaysVisible);
		}
		/// <summary>
		/// The NameGUID objects themselves are added as items, so SelectedItem casts back to
		/// NameGUID in the handlers. BeginUpdate and EndUpdate keep the list box from repainting
		/// for each item.
		/// </summary>
		private void DisplayList(ListBox ListBox, NameGUIDList NameGUIDList)
		{
			ListBox.BeginUpdate();

			ListBox.Items.Clear();
			foreach (NameGUID ng in NameGUIDList)
				ListBox.Items.Add(ng);

			ListBox.EndUpdate();
		}
		#endregion
	}
}
