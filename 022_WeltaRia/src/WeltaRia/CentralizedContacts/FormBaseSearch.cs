/*
 * Implements a modal contact search dialog. The user types criteria into a property control, a
 * search runs through an injected IDataAccess, the matches fill a list view, and the user picks
 * one of them. The caller must set DataAccess before the form loads, because the Load handler
 * builds the criteria from m_oDataAccess.GetSearchParms(). Each criterion item carries its
 * SearchParm in Tag, and DoSearch reads it back from there. Each result row carries its
 * ClientsStruct in Tag, which OK or a double-click copies into Contact. AppObject relabels the
 * shipping headers and removes hidden billing columns, and row filling skips billing values whose
 * column is gone.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using DorroTo.PropControl;
using ZALDETIA.Errorhandler;

namespace WeltaRia.CentralizedContacts
{
	public class FormBaseSearch : System.Windows.Forms.Form,ISearchForm
	{
		private System.Windows.Forms.HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/The_File_Menu/Search_Form.htm";    
		/// <summary>
		/// Index of the last sorted column; defaults to 0.
		/// </summary>
		private int m_iColumn;
		/// <summary>
		/// Starts as SortOrder.None, so the first click on column 0 takes the toggle branch and
		/// still sorts ascending.
		/// </summary>
		private SortOrder m_eSortOrder;
		/// <summary>
		/// Per-column value types handed to the comparer, indexed by the clicked column's display
		/// index; filled in the Load handler.
		/// </summary>
		private Type[] m_oTypes;
		private CentralizedContactsConfiguration m_oConfigSettings;
		private IDataAccess m_oDataAccess;
		/// <summary>
		/// Set only by BtnOK_Click; stays null until a row is confirmed.
		/// </summary>
		private ClientsStruct m_oContact;

		private System.Windows.Forms.Panel panel4;
		private System.Windows.Forms.Button BtnCancel;
		private System.Windows.Forms.Button BtnOK;
		private System.Windows.Forms.Panel panel5;
		private System.Windows.Forms.Panel panel6;
		private System.Windows.Forms.ListView listViewSearch;
		private System.Windows.Forms.Panel panel7;
		private System.Windows.Forms.Panel panel8;
		private DorroTo.PropControl.PropControl propControlSearch;
		private System.Windows.Forms.Button butSearch;
		private System.Windows.Forms.ColumnHeader chIntegrationID;
		private System.Windows.Forms.ColumnHeader chBillName;
		private System.Windows.Forms.ColumnHeader chBillAdd1;
		private System.Windows.Forms.ColumnHeader chBillAdd2;
		private System.Windows.Forms.ColumnHeader chBillCity;
		private System.Windows.Forms.ColumnHeader chBillState;
		private System.Windows.Forms.ColumnHeader chBillZip;
		private System.Windows.Forms.ColumnHeader chShipName;
		private System.Windows.Forms.ColumnHeader chShipAdd1;
		private System.Windows.Forms.ColumnHeader chShipAdd2;
		private System.Windows.Forms.ColumnHeader chShipCity;
		private System.Windows.Forms.ColumnHeader chShipState;
		private System.Windows.Forms.ColumnHeader chShipZip;
		private System.Windows.Forms.ColumnHeader chBillCounty;
		private System.Windows.Forms.ColumnHeader chBillCountry;
		private System.Windows.Forms.ColumnHeader chShipCounty;
		private System.Windows.Forms.ColumnHeader chShipCountry;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Attaches the help provider to the form itself, so F1 or the caption help button opens
		/// the configured topic.
		/// </summary>
		public FormBaseSearch()
		{
			InitializeComponent();
			hpHelpProvider = new HelpProvider();

			this.HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true); 
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				// Detaches the handler that FormBaseSearch_Load attached.
				this.propControlSearch.PropertyChanged -= new DorroTo.PropControl.PropControl.OnPropertyChangeHandler(this.OnPropChangedMe);
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// The contact chosen by OK or double-click, or null if none was confirmed.
		/// </summary>
		public ClientsStruct Contact	{get{return m_oContact;}}

		public CentralizedContactsConfiguration ConfigSettings
		{
			set{m_oConfigSettings = value;}
		}
		public System.Drawing.Icon FormIcon
		{
			set{this.Icon = value;}
		}

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormBaseSearch));
			this.panel4 = new System.Windows.Forms.Panel();
			this.BtnCancel = new System.Windows.Forms.Button();
			this.BtnOK = new System.Windows.Forms.Button();
			this.panel5 = new System.Windows.Forms.Panel();
			this.panel8 = new System.Windows.Forms.Panel();
			this.propControlSearch = new DorroTo.PropControl.PropControl();
			this.panel7 = new System.Windows.Forms.Panel();
			this.butSearch = new System.Windows.Forms.Button();
			this.panel6 = new System.Windows.Forms.Panel();
			this.listViewSearch = new System.Windows.Forms.ListView();
			this.chIntegrationID = new System.Windows.Forms.ColumnHeader();
			this.chShipName = new System.Windows.Forms.ColumnHeader();
			this.chShipAdd1 = new System.Windows.Forms.ColumnHeader();
			this.chShipAdd2 = new System.Windows.Forms.ColumnHeader();
			this.chShipCity = new System.Windows.Forms.ColumnHeader();
			this.chShipCounty = new System.Windows.Forms.ColumnHeader();
			this.chShipState = new System.Windows.Forms.ColumnHeader();
			this.chShipZip = new System.Windows.Forms.ColumnHeader();
			this.chShipCountry = new System.Windows.Forms.ColumnHeader();
			this.chBillName = new System.Windows.Forms.ColumnHeader();
			this.chBillAdd1 = new System.Windows.Forms.ColumnHeader();
			this.chBillAdd2 = new System.Windows.Forms.ColumnHeader();
			this.chBillCity = new System.Windows.Forms.ColumnHeader();
			this.chBillCounty = new System.Windows.Forms.ColumnHeader();
			this.chBillState = new System.Windows.Forms.ColumnHeader();
			this.chBillZip = new System.Windows.Forms.ColumnHeader();
			this.chBillCountry = new System.Windows.Forms.ColumnHeader();
			this.panel4.SuspendLayout();
			this.panel5.SuspendLayout();
			this.panel8.SuspendLayout();
			this.panel7.SuspendLayout();
			this.panel6.SuspendLayout();
			this.SuspendLayout();
			// 
			// panel4
			// 
			this.panel4.Controls.Add(this.BtnCancel);
			this.panel4.Controls.Add(this.BtnOK);
			resources.ApplyResources(this.panel4, "panel4");
			this.panel4.Name = "panel4";
			// 
			// BtnCancel
			// 
			resources.ApplyResources(this.BtnCancel, "BtnCancel");
			this.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.BtnCancel.Name = "BtnCancel";
			// 
			// BtnOK
			// 
			resources.ApplyResources(this.BtnOK, "BtnOK");
			this.BtnOK.Name = "BtnOK";
			this.BtnOK.Click += new System.EventHandler(this.BtnOK_Click);
			// 
			// panel5
			// 
			this.panel5.Controls.Add(this.panel8);
			this.panel5.Controls.Add(this.panel7);
			resources.ApplyResources(this.panel5, "panel5");
			this.panel5.Name = "panel5";
			// 
			// panel8
			// 
			this.panel8.Controls.Add(this.propControlSearch);
			resources.ApplyResources(this.panel8, "panel8");
			this.panel8.Name = "panel8";
			// 
			// propControlSearch
			// 
			this.propControlSearch.AutoAdvanceToAnyProperty = false;
			this.propControlSearch.BackColor = System.Drawing.SystemColors.ControlLightLight;
			resources.ApplyResources(this.propControlSearch, "propControlSearch");
			this.propControlSearch.EnableAutoAdvance = false;
			this.propControlSearch.GoToNextControlOnEnter = false;
			this.propControlSearch.HelpDisabled = false;
			this.propControlSearch.HideSelection = true;
			this.propControlSearch.Name = "propControlSearch";
			this.propControlSearch.SelectedID = new System.Guid("00000000-0000-0000-0000-000000000000");
			// 
			// panel7
			// 
			this.panel7.Controls.Add(this.butSearch);
			resources.ApplyResources(this.panel7, "panel7");
			this.panel7.Name = "panel7";
			// 
			// butSearch
			// 
			resources.ApplyResources(this.butSearch, "butSearch");
			this.butSearch.Name = "butSearch";
			this.butSearch.Click += new System.EventHandler(this.butSearch_Click);
			// 
			// panel6
			// 
			this.panel6.Controls.Add(this.listViewSearch);
			resources.ApplyResources(this.panel6, "panel6");
			this.panel6.Name = "panel6";
			// 
			// listViewSearch
			// 
			this.listViewSearch.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.chIntegrationID,
            this.chShipName,
            this.chShipAdd1,
            this.chShipAdd2,
            this.chShipCity,
            this.chShipCounty,
            this.chShipState,
            this.chShipZip,
            this.chShipCountry,
            this.chBillName,
            this.chBillAdd1,
            this.chBillAdd2,
            this.chBillCity,
            this.chBillCounty,
            this.chBillState,
            this.chBillZip,
            this.chBillCountry});
			resources.ApplyResources(this.listViewSearch, "listViewSearch");
			this.listViewSearch.FullRowSelect = true;
			this.listViewSearch.MultiSelect = false;
			this.listViewSearch.Name = "listViewSearch";
			this.listViewSearch.UseCompatibleStateImageBehavior = false;
			this.listViewSearch.View = System.Windows.Forms.View.Details;
			// 
			// chIntegrationID
			// 
			resources.ApplyResources(this.chIntegrationID, "chIntegrationID");
			// 
			// chShipName
			// 
			resources.ApplyResources(this.chShipName, "chShipName");
			// 
			// chShipAdd1
			// 
			resources.ApplyResources(this.chShipAdd1, "chShipAdd1");
			// 
			// chShipAdd2
			// 
			resources.ApplyResources(this.chShipAdd2, "chShipAdd2");
			// 
			// chShipCity
			// 
			resources.ApplyResources(this.chShipCity, "chShipCity");
			// 
			// chShipCounty
			// 
			resources.ApplyResources(this.chShipCounty, "chShipCounty");
			// 
			// chShipState
			// 
			resources.ApplyResources(this.chShipState, "chShipState");
			// 
			// chShipZip
			// 
			resources.ApplyResources(this.chShipZip, "chShipZip");
			// 
			// chShipCountry
			// 
			resources.ApplyResources(this.chShipCountry, "chShipCountry");
			// 
			// chBillName
			// 
			resources.ApplyResources(this.chBillName, "chBillName");
			// 
			// chBillAdd1
			// 
			resources.ApplyResources(this.chBillAdd1, "chBillAdd1");
			// 
			// chBillAdd2
			// 
			resources.ApplyResources(this.chBillAdd2, "chBillAdd2");
			// 
			// chBillCity
			// 
			resources.ApplyResources(this.chBillCity, "chBillCity");
			// 
			// chBillCounty
			// 
			resources.ApplyResources(this.chBillCounty, "chBillCounty");
			// 
			// chBillState
			// 
			resources.ApplyResources(this.chBillState, "chBillState");
			// 
			// chBillZip
			// 
			resources.ApplyResources(this.chBillZip, "chBillZip");
			// 
			// chBillCountry
			// 
			resources.ApplyResources(this.chBillCountry, "chBillCountry");
			// 
			// FormBaseSearch
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.panel6);
			this.Controls.Add(this.panel5);
			this.Controls.Add(this.panel4);
			this.Name = "FormBaseSearch";
			this.Load += new System.EventHandler(this.FormBaseSearch_Load);
			this.panel4.ResumeLayout(false);
			this.panel5.ResumeLayout(false);
			this.panel8.ResumeLayout(false);
			this.panel7.ResumeLayout(false);
			this.panel6.ResumeLayout(false);
			this.ResumeLayout(false);

		}

		
		#region PRIVATE_METHODS
		/// <summary>
		/// Clears the property control and rebuilds it as one category, which DoSearch later reads
		/// as Categories[0].
		/// </summary>
		private void InitSearch()
		{
			this.propControlSearch.ClearMe();
			Guid catId = this.propControlSearch.AddCategory(CentralizedContactsResources.Strings.SearchCategory);
			foreach(SearchParm item in m_oDataAccess.GetSearchParms())
			{
				string m_txt = item.DisplayName;
				// For the six billing fields listed here, the label is the matching column
				// header's text; every other field keeps its DisplayName.
				switch(item.FieldName)
				{
					case "BillName":
						m_txt = this.chBillName.Text;
						break;
					case "BillCity":
						m_txt = this.chBillCity.Text;
						break;
					case "BillCounty":
						m_txt = this.chBillCounty.Text;
						break;
					case "BillZip":
						m_txt = this.chBillZip.Text;
						break;
					case "BillState":
						m_txt = this.chBillState.Text;
						break;
					case "BillCountry":
						m_txt = this.chBillCountry.Text;
						break;
				}
				// The parameter's current Value becomes the initial text, and Tag keeps the
				// SearchParm so DoSearch can write the entered text back into it.
				PropAttributeItem propItem = new PropAttributeItem(m_txt, item.Value);
				propItem.Type = PropAttributeType.EditText;
				propItem.ID = Guid.NewGuid();
				propItem.Tag = item;
				this.propControlSearch.AddCategoryAttribute(catId,ref propItem);
			}

			this.propControlSearch.UpdateMe();
		}

		private void OnPropChangedMe(object o,PropChangeEventArgs e)
		{
			
		}

		#endregion

		#region EventHandlers
		private void FormBaseSearch_Load(object sender, System.EventArgs e)
		{
			// One entry per column created in InitializeComponent, all strings, so each column
			// sorts as text.
			m_oTypes = new Type[17];

			m_oTypes[0] = typeof(string);
			m_oTypes[1] = typeof(string);
			m_oTypes[2] = typeof(string);
			m_oTypes[3] = typeof(string);
			m_oTypes[4] = typeof(string);
			m_oTypes[5] = typeof(string);
			m_oTypes[6] = typeof(string);
			m_oTypes[7] = typeof(string);
			m_oTypes[8] = typeof(string);
			m_oTypes[9] = typeof(string);
			m_oTypes[10] = typeof(string);
			m_oTypes[11] = typeof(string);
			m_oTypes[12] = typeof(string);
			m_oTypes[13] = typeof(string);
			m_oTypes[14] = typeof(string);
			m_oTypes[15] = typeof(string);
			m_oTypes[16] = typeof(string);

			this.listViewSearch.ColumnClick += new ColumnClickEventHandler(this.listView1_ColumnClick);
			this.listViewSearch.DoubleClick += new System.EventHandler(this.listView1_DoubleClick);
			this.propControlSearch.PropertyChanged += new DorroTo.PropControl.PropControl.OnPropertyChangeHandler(this.OnPropChangedMe);
			// Runs after the handlers are attached; it throws if DataAccess was never set.
			InitSearch();
		}

		/// <summary>
		/// Any exception from the search, including a rethrow from DoSearch(list), is shown in the
		/// error dialog rather than escaping the click.
		/// </summary>
		private void butSearch_Click(object sender, System.EventArgs e)
		{
			try
			{
				DoSearch(true);
			}
			catch(Exception ex)
			{
				ZALDETIA.Errorhandler.ErrorHandler frmError = new ErrorHandler(ex);
				frmError.ShowDialog(this);
			}
		}
		/// <summary>
		/// Copies the text of each criterion item into its tagged SearchParm and collects them in
		/// display order. If any value is non-blank, it searches. Otherwise it warns when ShowUI is
		/// true, and runs an all-empty search when it is false.
		/// </summary>
		private void DoSearch(bool ShowUI)
		{
			SearchParmList list = new SearchParmList();

			foreach(PropAttributeItem att in ((PropCategoryItem)propControlSearch.Categories[0]).AttributePropItems)
			{
				SearchParm cParm =(SearchParm)att.Tag;
				if(att.Attribute != null && att.Attribute.Trim().Length > 0)
				{
					// Every '%' is removed before use, so "%smi%th" becomes "smith";
					// whitespace-only input is stored as "".
					cParm.Value = att.Attribute.Replace("%","");
				}
				else
				{
					cParm.Value = "";
				}
				list.Add(cParm);
			}
			if(HaveSearchData(list))
			{
				DoSearch(list);
				return;
			}
			if(ShowUI)
			{
				MessageBox.Show(this,CentralizedContactsResources.Strings.NoSearchCriteriaHasBeenEntered,CentralizedContactsResources.Strings.SearchWarning,MessageBoxButtons.OK);
			}
			else
			{
				DoSearch(list);
			}

		}
		/// <summary>
		/// MultiSelect is off, so the count is 0 or 1. With nothing selected the click does nothing
		/// and the dialog stays open.
		/// </summary>
		private void BtnOK_Click(object sender, System.EventArgs e)
		{
			if(this.listViewSearch.SelectedItems.Count==1)
			{
				m_oContact = (ClientsStruct)this.listViewSearch.SelectedItems[0].Tag;
				DialogResult = DialogResult.OK;
			}
		}
		#endregion

		#region PRIVATE_METHODS

		private void DoSearch(SearchParmList list)
		{
			// The wait cursor is set before the possibly slow Search call.
			Cursor.Current = Cursors.WaitCursor;
			listViewSearch.BeginUpdate();
			// Dropping the sorter before refilling keeps the new rows in the order Search returned
			// them; the stored column and direction are kept for the next header click.
			listViewSearch.ListViewItemSorter = null;
			listViewSearch.Items.Clear();

			ClientsStructList data;
			try
			{
				data = m_oDataAccess.Search(list);
			}
			catch
			{
				listViewSearch.EndUpdate();
				throw;
			}
			// An empty result leaves the list cleared and shows a message.
			if(data.Count==0)
			{
				MessageBox.Show(this,CentralizedContactsResources.Strings.ThereAreNoMatchingRecords,CentralizedContactsResources.Strings.SearchWarning,MessageBoxButtons.OK);
				listViewSearch.EndUpdate();
				return;
			}
			foreach(ClientsStruct c in data)
			{
				ListViewItem item = new ListViewItem();

				item.Text = c.IntegrationID;
				item.SubItems.Add(c.ShipName);
				item.SubItems.Add(c.ShipAddr1);
				item.SubItems.Add(c.ShipAddr2);
				item.SubItems.Add(c.ShipCity);
				item.SubItems.Add(c.ShipCounty);
				item.SubItems.Add(c.ShipState);
				item.SubItems.Add(c.ShipZip);
				item.SubItems.Add(c.ShipCountry);

				// Billing columns may have been removed by AppObject, so a value is added only
				// when its column still exists, keeping each subitem index equal to its column
				// index. Example: with BillName hidden, BillAddr1 becomes subitem 9, which is now
				// chBillAdd1's position.
				if(this.listViewSearch.Columns.Contains(chBillName))
					item.SubItems.Add(c.BillName);
				if(this.listViewSearch.Columns.Contains(chBillAdd1))
					item.SubItems.Add(c.BillAddr1);
				if(this.listViewSearch.Columns.Contains(chBillAdd2))
					item.SubItems.Add(c.BillAddr2);
				if(this.listViewSearch.Columns.Contains(chBillCity))
					item.SubItems.Add(c.BillCity);
				if(this.listViewSearch.Columns.Contains(chBillCounty))
					item.SubItems.Add(c.BillCounty);
				if(this.listViewSearch.Columns.Contains(chBillState))
					item.SubItems.Add(c.BillState);
				if(this.listViewSearch.Columns.Contains(chBillZip))
					item.SubItems.Add(c.BillZip);
				if(this.listViewSearch.Columns.Contains(chBillCountry))
					item.SubItems.Add(c.BillCountry);

				// BtnOK_Click reads this back as the chosen contact.
				item.Tag = c;

				listViewSearch.Items.Add(item);
			}
			
			listViewSearch.EndUpdate();
			Cursor.Current = Cursors.Default;
		}
		/// <summary>
		/// Returns true at the first parameter whose value contains a non-whitespace character; an
		/// empty list gives false.
		/// </summary>
		private bool HaveSearchData(SearchParmList list)
		{
			bool ret = false;
			foreach(SearchParm prop in list)
			{
				if(prop.Value != null && prop.Value.Trim().Length > 0)
				{
					ret = true;
					break;
				}
			}
			return ret;
		}
		#endregion

		/// <summary>
		/// Clicking a new column sorts it ascending, and clicking the same column again flips the
		/// direction. Example: clicking column 3, then 3 again, gives Ascending and then
		/// Descending.
		/// </summary>
		private void listView1_ColumnClick(object sender,ColumnClickEventArgs e)
		{
			Type t = m_oTypes[e.Column];
			if (e.Column != m_iColumn )
			{
				m_iColumn = e.Column;
				m_eSortOrder = SortOrder.Ascending;
			}
			else
			{
				if(m_eSortOrder == SortOrder.Ascending)
					m_eSortOrder = SortOrder.Descending;
				else 
					m_eSortOrder = SortOrder.Ascending;
			}
			// Assigning a new comparer makes the list view re-sort at once.
			this.listViewSearch.ListViewItemSorter = new ListViewItemComparer(e.Column,m_eSortOrder,t);
		}

		private void listView1_DoubleClick(object sender, System.EventArgs e)
		{
			// A double-click behaves exactly like OK on the current selection.
			this.BtnOK_Click(sender,e);
		}
		#region ISearchForm members

		public IDataAccess DataAccess
		{
			set
			{
				m_oDataAccess = value;
			}
		}

		/// <summary>
		/// Builds a new single-entry list on each read, naming the SQL Server data-access class by
		/// assembly and full type name.
		/// </summary>
		public DataAccessClassList AllowedDataAccessClasses 
		{
			get
			{
				DataAccessClassList list = new DataAccessClassList();
				DataAccessClass cls = new DataAccessClass();
				cls.AssemblyName="CentralizedContacts";									
				cls.ClassName = "WeltaRia.CentralizedContacts.DataAccessSQL";
				cls.Description = "MS SQL Server data access";
				cls.DisplayName ="SQL Server";
				list.Add(cls);
				return list;
			}
		}

		public ConfigurationDataList InitalConfigSettings
		{
			// Returns a new empty list on each read.
			get{return new ConfigurationDataList();}
		}

		public ZALDETIA.ApplicationObject.clsApplicationObject AppObject
		{
			set
			{
				ZALDETIA.ApplicationObject.clsApplicationObject app = (ZALDETIA.ApplicationObject.clsApplicationObject)value;
				// A null object leaves the designer defaults in place.
				if(app==null)	return;

				chIntegrationID.Text = app.AppConfig.SystemNameContactIntegrationID;

				this.chShipName.Text = "Name";
				// Each shipping header is the configured shipping name plus a suffix; for example,
				// a prefix "Delivery" gives "Delivery City".
				this.chShipAdd1.Text = app.AppConfig.SystemNameShipping + " Address 1";
				this.chShipAdd2.Text = app.AppConfig.SystemNameShipping + " Address 2";
				this.chShipCity.Text = app.AppConfig.SystemNameShipping + " City";
				this.chShipCounty.Text = app.AppConfig.SystemNameShipping + " County";
				this.chShipState.Text = app.AppConfig.SystemNameShipping + " State";
				this.chShipZip.Text = app.AppConfig.SystemNameShipping + " Postal Code";
				this.chShipCountry.Text = app.AppConfig.SystemNameShipping + " Country";


				if(app.AppConfig.ContactSearchShowBillingName == ControlStateEnum.Hidden) this.listViewSearch.Columns.Remove(chBillName);
				if(app.AppConfig.ContactSearchShowBillingCity == ControlStateEnum.Hidden) this.listViewSearch.Columns.Remove(chBillCity);
				if(app.AppConfig.ContactSearchShowBillingState == ControlStateEnum.Hidden) this.listViewSearch.Columns.Remove(chBillState);
				if(app.AppConfig.ContactSearchShowBillingZip == ControlStateEnum.Hidden) this.listViewSearch.Columns.Remove(chBillZip);
				if(app.AppConfig.ContactSearchShowBillingCounty == ControlStateEnum.Hidden) this.listViewSearch.Columns.Remove(chBillCounty);
				if(app.AppConfig.ContactSearchShowBillingCountry == ControlStateEnum.Hidden) this.listViewSearch.Columns.Remove(chBillCountry);
				// A single address setting hides both billing address columns together.
				if(app.AppConfig.ContactSearchShowBillingAddress == ControlStateEnum.Hidden) {this.listViewSearch.Columns.Remove(chBillAdd1);this.listViewSearch.Columns.Remove(chBillAdd2);}
			}
		}
		#endregion
	}
}
