/*
 * A list of contacts in a user control, with a context menu and toolbar to add, edit, delete,
 * copy, export, import and sync them. A host sets LocalDataAccess and then calls Initialize, which
 * stores the application object and contacts object that every handler uses, so no handler may run
 * before it. DisplayContacts reloads the list from the local data access and is called after each
 * change. Each successful change raises ContactAdded. Import reads zip or CSV files. The sync path
 * is stored as a user preference and is used to pull contacts from a shared database file.
 */
using System;
using System.Collections;
using System.Data.SqlClient;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.Contacts;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.User;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Preferences;
using WeltaRia.WebCommon;
using ZALDETIA.CenterpointUI;
using ZALDETIA.Errorhandler;
using ZALDETIA.HelperClasses;
using WeltaRia.ProgrammingPoints;
using System.Runtime.InteropServices;
using System.Collections.Generic;


namespace WeltaRia
{
	public class ContactUserControl : System.Windows.Forms.UserControl
	{
		/// <summary>
		/// Win32 call used after each resize to hide the list's horizontal scroll bar.
		/// </summary>
		[DllImport("user32.dll")]
		public static extern bool ShowScrollBar(IntPtr hWnd, int wBar, bool bShow);

		/// <summary>
		/// Raised after a successful add, edit, delete, copy or import. Initialize also forwards it
		/// to the programming points.
		/// </summary>
		public delegate void OnContactAdded();
		public event OnContactAdded ContactAdded;

		/// <summary>
		/// Passed as wBar to ShowScrollBar, where 0 is the Win32 value for the horizontal bar.
		/// </summary>
		const uint HORIZONTAL_SCROLLBAR = 0;
		/// <summary>
		/// Set in Initialize from the "DisableAddEditContacts" security check. When true, the
		/// editing menu items are hidden and a double-click does not edit.
		/// </summary>
		private bool m_bInhibitAddEditSec;
		private System.Windows.Forms.ToolBar ContactToolBar;
		private System.Windows.Forms.ToolBarButton ContactTBButton1;
		
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
		
		/// <summary>
		/// Supplied by Initialize. It does the add, edit, delete, load and save work and holds the
		/// sync database location.
		/// </summary>
		private	clsContacts		cContacts;
		/// <summary>
		/// Returns the Contact object
		/// </summary>
		public	clsContacts		Contacts
		{
			get { return cContacts; }
		}
		private System.Windows.Forms.ImageList imageList1;
		private System.Windows.Forms.OpenFileDialog openFileDialog1;
		private System.Windows.Forms.SaveFileDialog saveFileDialog1;
		private System.Windows.Forms.MenuItem menuItemExportContact;
		private System.Windows.Forms.MenuItem menuItemImportContact;
		private System.Windows.Forms.MenuItem menuItemCopyContact;
		private System.Windows.Forms.ColumnHeader colName;
		private System.Windows.Forms.MenuItem mnuSync;
		private System.Windows.Forms.MenuItem mnuSyncSelectSource;
		private System.Windows.Forms.ListView ContactListView;
		private System.Windows.Forms.ContextMenu ContactContextMenu;
		private System.Windows.Forms.MenuItem NewContactMenuItem;
		private System.Windows.Forms.MenuItem EditContactMenuItem;
		private System.Windows.Forms.MenuItem DeleteContactMenuItem;
		/// <summary>
		/// Set only through the LocalDataAccess setter. While it is null the list stays empty and
		/// the popup disables most items.
		/// </summary>
		private ZALDETIA.LocalDataAccess.clsDataAccess cDA;
		private ZALDETIA.ApplicationObject.clsApplicationObject	m_oAppObject;
		private Button btnUpdate;
		/// <summary>
		/// Becomes true once the "ContactSyncSource" preference has been found. Initialize resets
		/// it so the next read of SyncDatabasePath scans the preferences again.
		/// </summary>
		private bool m_ContactSyncDBLocationLoaded;
		private MenuItem menuItemSearch;
		private AProgrammingPoints m_oProgrammingPoints;
		private MenuItem menuItemImportEncyptedFile;
		private MenuItem menuItemImportCSVFile;

		/// <summary>
		/// Refreshes the list and raises ContactAdded only when cContacts.Edit returns true.
		/// </summary>
		private void EditContact(Guid gID)
		{
			if(cContacts.Edit(gID,ParentForm.Icon ,true,false))
			{
				DisplayContacts();
				if (ContactAdded != null)
				{
					ContactAdded();
				}
			}
		}

		/// <summary>
		/// The image list is attached here so that ImageIndex 0, set in DisplayContacts, shows its
		/// first image.
		/// </summary>
		public ContactUserControl()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
			ContactListView.SmallImageList = imageList1;
			ContactListView.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(ContactListView_ItemDrag);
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

		/// <summary>
		/// Loads the full ClientsStruct for the first selected item and starts a copy drag. Drop
		/// targets therefore receive the whole record rather than just the ID kept in the item's
		/// Tag.
		/// </summary>
		private void ContactListView_ItemDrag(object sender, System.Windows.Forms.ItemDragEventArgs e)
		{
			System.Windows.Forms.ListViewItem oLvw = ContactListView.SelectedItems[0];
			if (oLvw != null)
			{
				System.Guid gID = (Guid)oLvw.Tag;
				ClientsStruct oClient = new ClientsStruct();
				oClient.ClientID = gID;
				cDA.GetClientInfo(ref oClient);
				DataObject oData = new DataObject();
				oData.SetData(oClient);
				DoDragDrop(oData, DragDropEffects.Copy);
			}
		}

		/// <summary>
		/// Each rule is applied in turn, and a later one overrides an earlier one. The security
		/// check sets the base visibility, retail mode then hides export and import, and
		/// server-contacts mode hides the editing items and shows Search. Example: shared contacts
		/// enabled and a stored path of "x.sdf" makes btnUpdate visible.
		/// </summary>
		public void Initialize(ZALDETIA.ApplicationObject.clsApplicationObject AppObject, AProgrammingPoints programmingPoints, clsContacts ContactsObject)
		{
			m_ContactSyncDBLocationLoaded = false;
			cContacts	= ContactsObject;
			// A null or empty singular name leaves the button text from resources.
			if (AppObject.AppConfig.SystemNameContactSingular != null && AppObject.AppConfig.SystemNameContactSingular.Length > 0)
			{
				ContactToolBar.Buttons[0].Text	= AppObject.AppConfig.SystemNameContactSingular;
			}

			m_bInhibitAddEditSec = AppObject.User.ValidateSecurity("DisableAddEditContacts");
			NewContactMenuItem.Visible = !m_bInhibitAddEditSec;
			EditContactMenuItem.Visible = !m_bInhibitAddEditSec;
			DeleteContactMenuItem.Visible = !m_bInhibitAddEditSec;
			menuItemCopyContact.Visible = !m_bInhibitAddEditSec;
			menuItemExportContact.Visible = !m_bInhibitAddEditSec;
			menuItemImportContact.Visible = !m_bInhibitAddEditSec;
			ContactToolBar.Enabled = !m_bInhibitAddEditSec;
			// Sync needs both editing rights and shared contacts turned on in the configuration.
			mnuSync.Visible = !m_bInhibitAddEditSec && AppObject.AppConfig.EnableSharedContacts;
			btnUpdate.Visible = AppObject.AppConfig.EnableSharedContacts && SyncDatabasePath.Length > 0;

			// Assigned only now, after the checks above that read AppObject directly.
			// DisplayContacts and the menu handlers depend on this field.
			m_oAppObject = AppObject;
			if (AppObject.AppConfig.RunInRetailMode)
			{
				menuItemExportContact.Visible = false;
				menuItemImportContact.Visible = false;
			}
			// Server-contacts mode needs both the configuration flag and the user's
			// "UseServerContacts" right. DisplayContacts makes the same two-part check.
			if (AppObject.AppConfig.UseServerContacts && AppObject.User.ValidateSecurity("UseServerContacts"))
			{
				EditContactMenuItem.Visible = false;
				DeleteContactMenuItem.Visible = false;
				menuItemCopyContact.Visible = false;
				menuItemExportContact.Visible = false;
				menuItemImportContact.Visible = false;
				mnuSync.Visible = false;
				this.menuItemSearch.Visible = true;
			}
			else
			{
				//if we are not set up to use the server contact search screen, hide that menu item
				this.menuItemSearch.Visible = false;
			}

			m_oProgrammingPoints = programmingPoints;
			this.menuItemImportEncyptedFile.Text = "Import from " + AppObject.AppConfig.ApplicationName;
			// The programming points receive the context menu and this control, so they can add
			// their own items.
			AfterContactControlLoadParameters oParameter = new AfterContactControlLoadParameters(cContacts, 
				ContactContextMenu, this, AppObject, ParentForm.Icon);
			if (ContactAdded != null)
			{
				// The delegate passed here is a snapshot of ContactAdded at this moment. Handlers
				// subscribed after Initialize are not forwarded to the parameters.
				oParameter.ContactAdded	+= new AfterContactControlLoadParameters.OnContactAdded(ContactAdded);
			}
			// Lets the programming points ask this control to reload its list.
			oParameter.ContactDisplay += new AfterContactControlLoadParameters.OnContactDisplay(DisplayContacts);
			m_oProgrammingPoints.AfterContactControlLoad(oParameter);
		}

		/// <summary>
		/// defaultData is null from the menu and toolbar, and holds prefilled data from the search
		/// form. cContacts.Add returns Guid.Empty when nothing was added, and then nothing is
		/// refreshed or raised.
		/// </summary>
		public void NewContact(ClientsStruct defaultData)
		{
			if(cContacts.Add(ParentForm.Icon,true,defaultData) != System.Guid.Empty)
			{
				DisplayContacts();
				if (ContactAdded != null)
				{
					ContactAdded();
				}
			}
		}

		/// <summary>
		/// The list is always cleared. It is refilled only in local mode, so in server-contacts
		/// mode it stays empty.
		/// </summary>
		public void DisplayContacts()
		{
			ContactListView.Items.Clear();
			if (!m_oAppObject.AppConfig.UseServerContacts || !m_oAppObject.User.ValidateSecurity("UseServerContacts"))
			{
				// Unlike Initialize, this visibility depends only on whether a stored sync path
				// exists.
				btnUpdate.Visible = SyncDatabasePath.Length > 0;
				if (cDA != null)
				{
					// The EnableSharedContacts setting is passed straight through as
					// GetAllContacts' flag.
					bool bOnlyShowChangedContacts = m_oAppObject.AppConfig.EnableSharedContacts;

					foreach (NameGUID oNG in (ArrayList)cDA.GetAllContacts(bOnlyShowChangedContacts))
					{
						ListViewItem oLvwi = new ListViewItem();
						oLvwi.Text = oNG.Name;
						// The Tag holds the contact's Guid. The edit, delete, copy, export and
						// drag handlers cast it back.
						oLvwi.Tag = oNG.ID;
						oLvwi.ImageIndex = 0;
						ContactListView.Items.Add(oLvwi);
					}
				}
			}
		}
		/// <summary>
		/// Write-only. It must be set before Initialize for btnUpdate's visibility and the sync
		/// path lookup to use the data access.
		/// </summary>
		public clsDataAccess LocalDataAccess
		{
			set { cDA = value; }
		}

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ContactUserControl));
			this.EditContactMenuItem = new System.Windows.Forms.MenuItem();
			this.DeleteContactMenuItem = new System.Windows.Forms.MenuItem();
			this.ContactListView = new System.Windows.Forms.ListView();
			this.colName = new System.Windows.Forms.ColumnHeader();
			this.ContactContextMenu = new System.Windows.Forms.ContextMenu();
			this.NewContactMenuItem = new System.Windows.Forms.MenuItem();
			this.menuItemExportContact = new System.Windows.Forms.MenuItem();
			this.menuItemImportContact = new System.Windows.Forms.MenuItem();
			this.menuItemImportEncyptedFile = new System.Windows.Forms.MenuItem();
			this.menuItemImportCSVFile = new System.Windows.Forms.MenuItem();
			this.menuItemCopyContact = new System.Windows.Forms.MenuItem();
			this.mnuSync = new System.Windows.Forms.MenuItem();
			this.mnuSyncSelectSource = new System.Windows.Forms.MenuItem();
			this.menuItemSearch = new System.Windows.Forms.MenuItem();
			this.ContactTBButton1 = new System.Windows.Forms.ToolBarButton();
			this.ContactToolBar = new System.Windows.Forms.ToolBar();
			this.imageList1 = new System.Windows.Forms.ImageList(this.components);
			this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
			this.saveFileDialog1 = new System.Windows.Forms.SaveFileDialog();
			this.btnUpdate = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// EditContactMenuItem
			// 
			this.EditContactMenuItem.Index = 1;
			resources.ApplyResources(this.EditContactMenuItem, "EditContactMenuItem");
			this.EditContactMenuItem.Click += new System.EventHandler(this.EditContact_Click);
			// 
			// DeleteContactMenuItem
			// 
			this.DeleteContactMenuItem.Index = 2;
			resources.ApplyResources(this.DeleteContactMenuItem, "DeleteContactMenuItem");
			this.DeleteContactMenuItem.Click += new System.EventHandler(this.DeleteContact_Click);
			// 
			// ContactListView
			// 
			this.ContactListView.AutoArrange = false;
			this.ContactListView.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
			this.colName});
			this.ContactListView.ContextMenu = this.ContactContextMenu;
			resources.ApplyResources(this.ContactListView, "ContactListView");
			this.ContactListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
			this.ContactListView.Name = "ContactListView";
			this.ContactListView.ShowItemToolTips = true;
			this.ContactListView.UseCompatibleStateImageBehavior = false;
			this.ContactListView.View = System.Windows.Forms.View.Details;
			this.ContactListView.Resize += new System.EventHandler(this.ContactListView_Resize);
			this.ContactListView.DoubleClick += new System.EventHandler(this.ContactListView_OnDoubleClick);
			// 
			// colName
			// 
			resources.ApplyResources(this.colName, "colName");
			// 
			// ContactContextMenu
			// 
			this.ContactContextMenu.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
			this.NewContactMenuItem,
			this.EditContactMenuItem,
			this.DeleteContactMenuItem,
			this.menuItemExportContact,
			this.menuItemImportContact,
			this.menuItemCopyContact,
			this.mnuSync,
			this.menuItemSearch});
			this.ContactContextMenu.Popup += new System.EventHandler(this.ContactContextMenu_Popup);
			// 
			// NewContactMenuItem
			// 
			this.NewContactMenuItem.Index = 0;
			resources.ApplyResources(this.NewContactMenuItem, "NewContactMenuItem");
			this.NewContactMenuItem.Click += new System.EventHandler(this.NewContact_Click);
			// 
			// menuItemExportContact
			// 
			this.menuItemExportContact.Index = 3;
			resources.ApplyResources(this.menuItemExportContact, "menuItemExportContact");
			this.menuItemExportContact.Click += new System.EventHandler(this.menuItem1_Click);
			// 
			// menuItemImportContact
			// 
			this.menuItemImportContact.Index = 4;
			this.menuItemImportContact.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
			this.menuItemImportEncyptedFile,
			this.menuItemImportCSVFile});
			resources.ApplyResources(this.menuItemImportContact, "menuItemImportContact");
			// 
			// menuItemImportEncyptedFile
			// 
			this.menuItemImportEncyptedFile.Index = 0;
			resources.ApplyResources(this.menuItemImportEncyptedFile, "menuItemImportEncyptedFile");
			this.menuItemImportEncyptedFile.Click += new System.EventHandler(this.menuItemImportEncyptedFile_Click);
			// 
			// menuItemImportCSVFile
			// 
			this.menuItemImportCSVFile.Index = 1;
			resources.ApplyResources(this.menuItemImportCSVFile, "menuItemImportCSVFile");
			this.menuItemImportCSVFile.Click += new System.EventHandler(this.menuItemImportCSVFile_Click);
			// 
			// menuItemCopyContact
			// 
			this.menuItemCopyContact.Index = 5;
			resources.ApplyResources(this.menuItemCopyContact, "menuItemCopyContact");
			this.menuItemCopyContact.Click += new System.EventHandler(this.menuItemCopyContact_Click);
			// 
			// mnuSync
			// 
			this.mnuSync.Index = 6;
			this.mnuSync.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
			this.mnuSyncSelectSource});
			resources.ApplyResources(this.mnuSync, "mnuSync");
			// 
			// mnuSyncSelectSource
			// 
			this.mnuSyncSelectSource.Index = 0;
			resources.ApplyResources(this.mnuSyncSelectSource, "mnuSyncSelectSource");
			this.mnuSyncSelectSource.Click += new System.EventHandler(this.mnuSyncSelectSource_Click);
			// 
			// menuItemSearch
			// 
			this.menuItemSearch.Index = 7;
			resources.ApplyResources(this.menuItemSearch, "menuItemSearch");
			this.menuItemSearch.Click += new System.EventHandler(this.menuItemSearch_Click);
			// 
			// ContactTBButton1
			// 
			this.ContactTBButton1.DropDownMenu = this.ContactContextMenu;
			this.ContactTBButton1.Name = "ContactTBButton1";
			this.ContactTBButton1.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton;
			resources.ApplyResources(this.ContactTBButton1, "ContactTBButton1");
			// 
			// ContactToolBar
			// 
			resources.ApplyResources(this.ContactToolBar, "ContactToolBar");
			this.ContactToolBar.Buttons.AddRange(new System.Windows.Forms.ToolBarButton[] {
			this.ContactTBButton1});
			this.ContactToolBar.Name = "ContactToolBar";
			this.ContactToolBar.ButtonClick += new System.Windows.Forms.ToolBarButtonClickEventHandler(this.ContactToolBar_ButtonClick);
			// 
			// imageList1
			// 
			this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
			this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
			this.imageList1.Images.SetKeyName(0, "");
			// 
			// saveFileDialog1
			// 
			this.saveFileDialog1.FileName = "doc1";
			// 
			// btnUpdate
			// 
			resources.ApplyResources(this.btnUpdate, "btnUpdate");
			this.btnUpdate.Name = "btnUpdate";
			this.btnUpdate.UseVisualStyleBackColor = true;
			this.btnUpdate.Click += new System.EventHandler(this.btnUpdate_Click);
			// 
			// ContactUserControl
			// 
			this.Controls.Add(this.btnUpdate);
			this.Controls.Add(this.ContactListView);
			this.Controls.Add(this.ContactToolBar);
			this.Name = "ContactUserControl";
			resources.ApplyResources(this, "$this");
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		#endregion

		/// <summary>
		/// Runs each time the menu opens, so the enabled state follows the current selection. Sync
		/// is enabled only while the network is available.
		/// </summary>
		private void ContactContextMenu_Popup(object sender, System.EventArgs e)
		{
			mnuSync.Enabled = m_oAppObject.NetworkIsAvailable;
			if (cDA != null)
			{
				if (ContactListView.SelectedItems.Count == 0)
				{
					DeleteContactMenuItem.Enabled = false;
					EditContactMenuItem.Enabled = false;
					menuItemCopyContact.Enabled = false;
					menuItemExportContact.Enabled = false;
				}
				else
				{
					DeleteContactMenuItem.Enabled = true;
					EditContactMenuItem.Enabled = true;
					menuItemCopyContact.Enabled = true;
					menuItemExportContact.Enabled = true;
				}
			}
			else
			{
				NewContactMenuItem.Enabled = false;
				DeleteContactMenuItem.Enabled = false;
				EditContactMenuItem.Enabled = false;
				menuItemCopyContact.Enabled = false;
				menuItemExportContact.Enabled = false;
				menuItemImportContact.Enabled = false;
			}
		}

		/// <summary>
		/// Edits the first selected item unless editing was blocked by security in Initialize.
		/// </summary>
		private void ContactListView_OnDoubleClick(object sender, System.EventArgs e)
		{
			if (m_bInhibitAddEditSec)
				return;
			if (ContactListView.SelectedItems.Count > 0)
				EditContact_Click(sender, e);
		}

		private void NewContact_Click(object sender, System.EventArgs e)
		{
			NewContact(null);
		}

		/// <summary>
		/// Uses the first selected item. EditContact already refreshes on success, and the call
		/// after it refreshes the list even when the edit returns false.
		/// </summary>
		private void EditContact_Click(object sender, System.EventArgs e)
		{
			System.Windows.Forms.ListViewItem oLvwi = ContactListView.SelectedItems[0];
			EditContact((Guid)oLvwi.Tag);
			DisplayContacts();
		}

		/// <summary>
		/// Deletes the first selected item only. The list refreshes and the event is raised only
		/// when cContacts.Delete reports success.
		/// </summary>
		private void DeleteContact_Click(object sender, System.EventArgs e)
		{
			System.Windows.Forms.ListViewItem oLvwi = ContactListView.SelectedItems[0];
			if (cContacts.Delete((Guid)oLvwi.Tag,true))
			{
				DisplayContacts();
				if (ContactAdded != null)
				{
					ContactAdded();
				}
			}
		}

		#region Export / Import contacts
		/// <summary>
		/// Any toolbar button click adds a new contact. The dropdown arrow shows the same context
		/// menu.
		/// </summary>
		private void ContactToolBar_ButtonClick(object sender, System.Windows.Forms.ToolBarButtonClickEventArgs e)
		{
			NewContact(null);
		}

		/// <summary>
		/// Export handler: collects the Guid Tag of every selected item, so several contacts can be
		/// exported together.
		/// </summary>
		private void menuItem1_Click(object sender, System.EventArgs e)
		{
			if (ContactListView.SelectedItems.Count > 0)
			{
				ArrayList alContacts = new ArrayList();
				foreach (ListViewItem lvItem in ContactListView.SelectedItems)
				{
					alContacts.Add(lvItem.Tag);
				}
				this.ExportContacts(alContacts);
			}
		}

		/// <summary>
		/// Acts only when exactly one item is selected. A fresh Guid makes Save store a second
		/// contact rather than overwrite the first. Example: a 45-character name becomes 53
		/// characters with "Copy Of " and is cut to its first 50.
		/// </summary>
		private void menuItemCopyContact_Click(object sender, System.EventArgs e)
		{
			if (ContactListView.SelectedItems.Count == 1)
			{
				System.Windows.Forms.ListViewItem oLvwi = ContactListView.SelectedItems[0];
				ClientsStruct oContact = new ClientsStruct();
				if (cContacts.Load((Guid)oLvwi.Tag, ref oContact, true))
				{
					oContact.ClientID = System.Guid.NewGuid();
					oContact.ShipName = "Copy Of " + oContact.ShipName;
					if (oContact.ShipName.Length > 50)
						oContact.ShipName = oContact.ShipName.Substring(0,50);
					// Keeps the billing name matched to the new shipping name when the two are
					// linked.
					if (oContact.BillingSameAsShipping)
					{
						oContact.BillName = oContact.ShipName;
					}
					if (cContacts.Save(ref oContact, true, false))
					{
						DisplayContacts();
						if (ContactAdded != null)
						{
							ContactAdded();
						}
					}
				}
			}
		}


		/// <summary>
		/// IDs that fail to load are skipped, so the file may hold fewer contacts than were
		/// selected. The XML from CreateExportXML is zipped and written to the chosen file. Any
		/// exception is shown in an ErrorHandler dialog.
		/// </summary>
		private void ExportContacts(ArrayList ContactIDs)
		{
			try
			{
				saveFileDialog1.DefaultExt = "zip";
				saveFileDialog1.AddExtension = true;
				saveFileDialog1.OverwritePrompt = true;
				saveFileDialog1.RestoreDirectory = true;
				saveFileDialog1.FileName = "contacts.zip";
				openFileDialog1.Filter = "All Files (*.*)|*.*";
				
				if(saveFileDialog1.ShowDialog(this) == DialogResult.OK)
				{
					
					ArrayList alContacts = new ArrayList();
					foreach (System.Guid gID in ContactIDs)
					{
						ClientsStruct oContact = new ClientsStruct();
						if (cContacts.Load(gID, ref oContact, true))
						{
							alContacts.Add(oContact);
						}
					}
					byte[] zipData = ZALDETIA.CommonLibrary.Zip.ZipData(CreateExportXML(alContacts), "ZIP_PASSWORD_PLACEHOLDER");
					WriteFile(zipData,saveFileDialog1.FileName);
				}
			}
			catch(Exception ex)
			{
				new ErrorHandler(ex).ShowDialog(this); 
			}
		}
		/// <summary>
		/// An imported contact matches an existing one by ShipName. Yes updates the existing
		/// contact under its ID. No saves the import under a new Guid as a separate contact. With
		/// no match, the contact is saved with the ID it had in the file. The list refreshes and
		/// the event is raised once after the whole loop.
		/// </summary>
		private void menuItemImportEncyptedFile_Click(object sender, System.EventArgs e)
		{
			try
			{
				openFileDialog1.CheckFileExists = true;
				openFileDialog1.DefaultExt = "zip";
				openFileDialog1.RestoreDirectory = true;
				openFileDialog1.Filter = "All Files (*.*)|*.*";

				if (openFileDialog1.ShowDialog(this) == DialogResult.OK)
				{
					// The wait cursor is restored in the finally block, even when the import
					// throws.
					Cursor.Current = Cursors.WaitCursor;
					ArrayList alContacts = ZALDETIA.HelperClasses.ContactsHelper.LoadContactsZipFile(GetFile(openFileDialog1.FileName));
					for (int i=0; i < alContacts.Count; i++)
					{
						ClientsStruct oContact = (ClientsStruct)alContacts[i];
						if (cContacts.HaveContactName(oContact.ShipName))
						{
							if(ZALDETIABox.Show(CenterpointResources.Strings.TheContact + oContact.ShipName + CenterpointResources.Strings.AlreadyExistsWouldYouLikeToUpdateTheExistingContactIfYouChooseNoThisContactWillBeAddedAsANewContact, CenterpointResources.Strings.Import, MessageBoxButtons.YesNo) == DialogResult.Yes)
							{
								oContact.ClientID = cContacts.GetContactID(oContact.ShipName);
								cContacts.Edit(ref oContact, true, false);
							}
							else
							{
								oContact.ClientID = System.Guid.NewGuid();
								cContacts.Save(ref oContact, true, false);
							}
						}
						else
						{
							cContacts.Save(ref oContact, true, false);
						}
					}
					DisplayContacts();
					if (ContactAdded != null)
					{
						ContactAdded();
					}
				}
			}
			catch(Exception ex)
			{
				new ErrorHandler(ex).ShowDialog(this); 
			}
			finally
			{
				Cursor.Current = Cursors.Default;
			}

		}
		/// <summary>
		/// Each contact's own serialization is written raw inside one "contacts" root element. The
		/// writer therefore neither escapes nor checks it. An empty list produces just the empty
		/// root.
		/// </summary>
		private string CreateExportXML(System.Collections.ArrayList alContacts)
		{
			StringBuilder oXML = new StringBuilder();
			System.Xml.XmlWriter oXmlWriter = System.Xml.XmlWriter.Create(oXML, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());
			oXmlWriter.WriteStartElement("contacts");
			foreach (ClientsStruct oClient in alContacts)
			{
				oXmlWriter.WriteRaw(oClient.GetSerialization());
			}
			oXmlWriter.WriteEndElement();
			oXmlWriter.Flush();
			oXmlWriter.Close();
			return oXML.ToString();
		}

		/// <summary>
		/// SetLength(0) clears an existing file first. Without it, a shorter export written with
		/// OpenOrCreate would keep the old file's trailing bytes.
		/// </summary>
		private void WriteFile(byte[] data, string FileName)
		{
			FileStream fs = new FileStream(FileName, System.IO.FileMode.OpenOrCreate);
			fs.SetLength(0);
			BinaryWriter oWriter = new BinaryWriter(fs);
			oWriter.Write(data);
			oWriter.Close();
			fs.Close();
		}

		/// <summary>
		/// The buffer is sized to the file's length. Convert.ToInt32 throws OverflowException when
		/// the length exceeds int.MaxValue.
		/// </summary>
		private byte[] GetFile(string FileAndPath)
		{
			byte[] buffer = null;

			FileStream fs = new FileStream(FileAndPath, System.IO.FileMode.Open);
			System.IO.BinaryReader br = new System.IO.BinaryReader(fs);
			buffer = new byte[fs.Length];
			br.Read(buffer, 0, Convert.ToInt32(fs.Length));
			br.Close();
			fs.Close();
			return buffer;

		}
		#endregion

		/// <summary>
		/// Keeps the single column 10 pixels narrower than the list, for example 190 when the list
		/// is 200 wide.
		/// </summary>
		private void ContactListView_Resize(object sender, System.EventArgs e)
		{
			colName.Width = ContactListView.Width - 10;
			ListViewShowScrollBar();
		}

		private void ListViewShowScrollBar()
		{
			IntPtr hWnd = (IntPtr) ContactListView.Handle;
			ShowScrollBar(hWnd, (int)HORIZONTAL_SCROLLBAR, false);

		}

		/// <summary>
		/// The file filter follows the local provider: .mdb for OleDb and .sdf otherwise. The
		/// dialog starts at the current path. The chosen path is stored even when the user declines
		/// the copy.
		/// </summary>
		private void mnuSyncSelectSource_Click(object sender, System.EventArgs e)
		{
            string sPlural = m_oAppObject.AppConfig.SystemNameContactPlural;
            int iContactCount = 0;
			if (m_oAppObject.LocalDataAccess.DataProviderType == DataProviderType.OleDb)
			{
				openFileDialog1.Filter = "Database (*.mdb)|*.mdb|All files (*.*)|*.*";
			}
			else
			{
				openFileDialog1.Filter = "Database (*.sdf)|*.sdf|All files (*.*)|*.*";
			}

			openFileDialog1.FileName = this.SyncDatabasePath;
			if (openFileDialog1.ShowDialog(this) == DialogResult.OK)
			{
				// Counts the contacts in the chosen file so the prompt can show the number.
				iContactCount = m_oAppObject.LocalDataAccess.GetContactCount(openFileDialog1.FileName);
				SyncDatabasePath = openFileDialog1.FileName;

				if (DialogResult.Yes == MessageBox.Show(CenterpointResources.Strings.ThereAre + iContactCount.ToString() + " " + sPlural + CenterpointResources.Strings.CurrentlyInTheDatabaseWouldYouLikeToCopyTheseToYourLocalDatabase, sPlural, MessageBoxButtons.YesNo))
				{
					SyncContacts();
				}
			}
		}
		/// <summary>
		/// The first read scans the user preferences for "ContactSyncSource" and caches the value
		/// in cContacts. When the preference is absent it returns "" and scans again on the next
		/// read.
		/// </summary>
		private string SyncDatabasePath
		{
			get
			{
				if (!m_ContactSyncDBLocationLoaded && cDA != null)
				{
					foreach(clsPreferences oPreference in (ArrayList)cDA.GetUserPreferencesAll())
					{
					if (oPreference.Name == "ContactSyncSource")
					{
							cContacts.ContactSyncDBLocation = oPreference.AnswerValue;
							m_ContactSyncDBLocationLoaded = true;
							return cContacts.ContactSyncDBLocation;
						}
					}
					return "";
				}
				return cContacts.ContactSyncDBLocation;
			}
			set
			{
				// Writes only when the value changes. It updates the existing preference or
				// appends a new one, then saves the whole list.
				if (cContacts.ContactSyncDBLocation != value)
				{
					cContacts.ContactSyncDBLocation = value;
					clsPreferences oPreference = null;
					clsPreferencesList oList = cDA.GetUserPreferencesAll();
					foreach(clsPreferences oPrefChecker in (ArrayList)oList)
					{
						if (oPrefChecker.Name == "ContactSyncSource")
						{
							oPreference = oPrefChecker;
							break;
						}
					}
					if (oPreference == null)
					{
						oPreference = new clsPreferences();
						oPreference.Name = "ContactSyncSource";
						oPreference.AnswerName = "";
						oPreference.AnswerValue = value;
						((ArrayList)oList).Add(oPreference);
					}
					else
					{
						oPreference.AnswerValue = value;
					}
					cDA.SavePreferences(oList);
				}
			}
		}

		/// <summary>
		/// Does nothing until a data access object has been set.
		/// </summary>
		private void btnUpdate_Click(object sender, System.EventArgs e)
		{
			if (cDA != null)
				SyncContacts();
		}
		/// <summary>
		/// Users referenced on either side are resolved and added first. The stale contacts are
		/// then synced and the shared contacts fetched. Because &amp;= does not short-circuit, both
		/// steps always run, and a failure in either one triggers the combined message.
		/// </summary>
		private void SyncContacts()
		{
			string sPlural = m_oAppObject.AppConfig.SystemNameContactPlural;
			if (!System.IO.File.Exists(SyncDatabasePath))
			{
				ZALDETIABox.Show(CenterpointResources.Strings.UnableToSync + sPlural + CenterpointResources.Strings.TheSharedDatabse + SyncDatabasePath + CenterpointResources.Strings.CouldNotBeFound, sPlural);
				return;
			}
			Cursor.Current = Cursors.WaitCursor;
			bool bSucceeded = true;
			string sSyncStaleSharedErrorMsg;
			string sGetSharedErrorMsg;


			List<Guid> lLocalUserNeeded = new List<Guid>();
			List<Guid> lSourceUserNeeded = new List<Guid>();
			clsUserList oLocalUserNeeded = new clsUserList();
			clsUserList oSourceUserNeeded = new clsUserList();
					
			// Fills the IDs of users needed on each side. An empty list leaves that side's user
			// list as the new empty list created above.
			cDA.GetNeededUserIDsForContactSync(SyncDatabasePath, out lLocalUserNeeded, out lSourceUserNeeded);
			if (lLocalUserNeeded.Count > 0)
				oLocalUserNeeded = GetUsersList(lLocalUserNeeded);
			if (lSourceUserNeeded.Count > 0)
				oSourceUserNeeded = GetUsersList(lSourceUserNeeded);

			cDA.AddUsersForContactSync(SyncDatabasePath, oLocalUserNeeded, oSourceUserNeeded);

			bSucceeded &= cDA.SyncStaleContacts(SyncDatabasePath, out sSyncStaleSharedErrorMsg);
			bSucceeded &= cDA.GetSharedContacts(SyncDatabasePath, false, null, out sGetSharedErrorMsg);
			DisplayContacts();
			Cursor.Current = Cursors.Default;
			if (!bSucceeded)
			{

				// The message gets a section only for each step whose error text is non-empty.
				StringBuilder oWorking = new StringBuilder();
				oWorking.AppendLine(CenterpointResources.Strings.ThereWasAnErrorSyncingShared + sPlural + CenterpointResources.Strings.PleaseContactYourSystemAdministrator);
				oWorking.AppendLine(CenterpointResources.Strings.ErrorMessage);
				if (!String.IsNullOrEmpty(sSyncStaleSharedErrorMsg))
				{
					oWorking.AppendLine(CenterpointResources.Strings.UnableToSyncStale + sPlural + ".");
					oWorking.AppendLine(sSyncStaleSharedErrorMsg);
				}

				if (!String.IsNullOrEmpty(sGetSharedErrorMsg))
				{
					oWorking.AppendLine(CenterpointResources.Strings.UnableToGetShared + sPlural + ".");
					oWorking.AppendLine(sGetSharedErrorMsg);
				}
				ZALDETIABox.Show(oWorking.ToString(), sPlural);
			}
			
		}

		/// <summary>
		/// Resolves user IDs for SyncContacts into a user list.
		/// </summary>
		private clsUserList GetUsersList(List<Guid> lUserIDs)
		{
			clsUserList oUsers = new clsUserList();
			// Manufacturer users are fetched in one call. Otherwise each user is looked up
			// separately, and users whose lookup does not return Success are left out.
			if (m_oAppObject.User.Manufacturer)
			{
				oUsers = m_oAppObject.RemoteDataAccessSQL.GetUsersFromIDs(lUserIDs);
			}
			else
			{
				foreach (Guid gUser in lUserIDs)
				{
					clsUser oUser = new clsUser();
					oUser.UserID = gUser;
					if (m_oAppObject.RemoteDataAccess.GetUser(ref oUser) == ReturnCodes.Success)
					{
						oUsers.Add(oUser);
					}
				}
			}

			return oUsers;
		}


		/// <summary>
		/// The handlers are attached only while the modal search form is open. Add and edit
		/// requests from it go through the same methods as the menu.
		/// </summary>
		private void menuItemSearch_Click(object sender, EventArgs e)
		{
			FormContactSearch fcs = new FormContactSearch(ParentForm.Icon,
				m_oAppObject, false, true, true, true, true, true);
			fcs.AddNewContact += new FormContactSearch.OnAddContact(fcs_AddNewContact);
			fcs.EditExistingContact += new FormContactSearch.OnEditContact(fcs_EditExistingContact);
			fcs.ShowDialog(this);
			fcs.AddNewContact -= new FormContactSearch.OnAddContact(fcs_AddNewContact);
			fcs.EditExistingContact -= new FormContactSearch.OnEditContact(fcs_EditExistingContact);
		}

		private void fcs_EditExistingContact(Guid contactID)
		{
			EditContact(contactID);
		}

		private void fcs_AddNewContact(FormContactSearch owner, ClientsStruct defaultData)
		{
			NewContact(defaultData);
		}

		/// <summary>
		/// All valid rows go to ImportContacts in one call. Rows with the wrong field count are
		/// only counted and reported afterwards.
		/// </summary>
		private void menuItemImportCSVFile_Click(object sender, EventArgs e)
		{
			try
			{
				openFileDialog1.CheckFileExists = true;
				openFileDialog1.DefaultExt = "csv";
				openFileDialog1.RestoreDirectory = true;
				openFileDialog1.Filter = "CSV Files (*.csv)|*.csv";

				if (openFileDialog1.ShowDialog(this) == DialogResult.OK)
				{
					Cursor.Current = Cursors.WaitCursor;
					int iInvalidCount = 0;
					ArrayList alContacts = LoadContactFromCSV(openFileDialog1.FileName, out iInvalidCount);
					cContacts.ImportContacts(alContacts);
					if (iInvalidCount > 0)
					{
						MessageBox.Show(string.Format(CenterpointResources.Strings.ThereAreNumberInvalidContactsInYourCSVFileTheseContactsWereNotImPortedPleaseVerifyYourFileIsCorect,
							iInvalidCount.ToString(), m_oAppObject.AppConfig.SystemNameContactPlural.ToLower()), CenterpointResources.Strings.Import, MessageBoxButtons.OK, MessageBoxIcon.Error);
					}
					DisplayContacts();
					if (ContactAdded != null)
					{
						ContactAdded();
					}
				}
			}
			catch (Exception ex)
			{
				new ErrorHandler(ex).ShowDialog(this);
			}
			finally
			{
				Cursor.Current = Cursors.Default;
			}
		}

		/// <summary>
		/// Each line is split on every comma and must give exactly 15 fields. A quoted comma
		/// changes the count and marks the line invalid, as does an empty line, which gives a
		/// single field. A header line with 15 columns would be imported as a contact.
		/// </summary>
		private ArrayList LoadContactFromCSV(string sFilePath, out int iInvalidCount)
		{
			ArrayList alContacts = new ArrayList();
			System.IO.StreamReader file = new System.IO.StreamReader(sFilePath);
			iInvalidCount = 0;
			string sLine;
			while ((sLine = file.ReadLine()) != null)
			{
				string[] arrFields = sLine.Split(',');
				if (arrFields.Length != 15)
				{
					iInvalidCount = iInvalidCount + 1;
					continue;
				}
				ClientsStruct oClient = new ClientsStruct();
				// Fields are mapped by position, from name and address through phones, customer
				// info and integration ID, to email last.
				oClient.ShipName = arrFields[0];
                oClient.ShipAddr1 = arrFields[1];
                oClient.ShipAddr2 = arrFields[2];
                oClient.Lot = arrFields[3];
                oClient.ShipZip = arrFields[4];
                oClient.ShipCity = arrFields[5];
                oClient.ShipCounty = arrFields[6];
                oClient.ShipState = arrFields[7];
                oClient.ShipCountry = arrFields[8];
                oClient.ShipPhone = arrFields[9];
                oClient.ShipMobilePhone = arrFields[10];
                oClient.ShipFax = arrFields[11];
                oClient.ShipCustomerInfo = arrFields[12];
                oClient.IntegrationID = arrFields[13];
				oClient.ShipEmail = arrFields[14];
				alContacts.Add(oClient);
			}
			file.Close();
			return alContacts;
		}		
	}
}
