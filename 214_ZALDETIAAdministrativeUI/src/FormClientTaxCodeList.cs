/*
 * Shows the client tax codes fetched through the application object's remote SQL access in a
 * sortable list view, with add, edit and delete buttons and a filter for state-only codes.
 * LoadTaxCodes fetches the full list into m_alList, and ShowTaxCodes builds one row per kept code
 * and stores the code object in that row's Tag. The filter checkbox only re-runs ShowTaxCodes over
 * the cached list. Add, edit and delete each write through the remote data access and then call
 * LoadTaxCodes, so after a saved change the view shows a fresh fetch. Clicking a header sorts by
 * that column, using the value type that m_oTypes holds for it.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;


namespace ZALDETIA.AdministrativeUI
{
	public class FormClientTaxCodeList : System.Windows.Forms.Form
    {
   
        /// <summary>
        /// Set up in the constructor so the Help button and F1 open the configured topic in the
        /// compiled help file.
        /// </summary>
        private System.Windows.Forms.HelpProvider hpHelpProvider = null;

        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/Setup_Tax_Codes_Form.htm";
   
        /// <summary>
        /// Column last sorted and its direction. They keep their values when ShowTaxCodes drops the
        /// sorter, so clicking the same header after a refill flips the old direction.
        /// </summary>
        private int m_iColumn;
        private SortOrder m_eSortOrder;
		
		/// <summary>
		/// Sort type per column, indexed by the column index the list view reports; it must keep
		/// the same order and count as the headers added in InitializeComponent.
		/// </summary>
		private Type[] m_oTypes;
		/// <summary>
		/// Last list fetched by LoadTaxCodes; ShowTaxCodes filters it without fetching again.
		/// </summary>
		private ClientTaxCodeList	m_alList;
		private clsApplicationObject m_oAppObject;
		private System.ComponentModel.Container components = null;
		private System.Windows.Forms.ColumnHeader colName;
		private System.Windows.Forms.ColumnHeader colState;
		private System.Windows.Forms.ColumnHeader colCountry;
		private System.Windows.Forms.ColumnHeader colCity;
		private System.Windows.Forms.ColumnHeader colStateTaxRate;
		private System.Windows.Forms.ColumnHeader colCountyTax;
		private System.Windows.Forms.ColumnHeader colCityTax;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.Panel panel4;
		private System.Windows.Forms.Panel panel3;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.ListView listViewTaxCodes;
		private System.Windows.Forms.Button butDelete;
		private System.Windows.Forms.Button butEdit;
		private System.Windows.Forms.Button butAdd;
		private System.Windows.Forms.Button butClose;
		private System.Windows.Forms.ColumnHeader colTotalTax1;
        private ColumnHeader colOtherTax;
        private CheckBox chkOnlyShowStates;
        private ColumnHeader colExempt;
        private ColumnHeader colTotalTax2;
        private ColumnHeader colSurTax;

		/// <summary>
		/// The icon and application object are kept for the editor dialogs this form opens. Sorting
		/// state starts on column 0 ascending, but no sorter is set until a header is clicked.
		/// </summary>
		public FormClientTaxCodeList( Icon icon, clsApplicationObject appObject )
		{
            InitializeComponent();

            hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = FormClientTaxCodeList.HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, FormClientTaxCodeList.HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

			Icon = icon;
			m_oAppObject = appObject;

			m_iColumn = 0;
			m_eSortOrder = SortOrder.Ascending;

			// Twelve entries for the twelve headers: the first five (name, state, county, city,
			// exempt type) sort as text, and the seven rate and total columns sort as numbers.
			m_oTypes = new Type[12];
			m_oTypes[0] = typeof( string );
			m_oTypes[1] = typeof( string );
			m_oTypes[2] = typeof( string );
			m_oTypes[3] = typeof( string );
			m_oTypes[4] = typeof( string );
			m_oTypes[5] = typeof( double );
			m_oTypes[6] = typeof( double );
			m_oTypes[7] = typeof( double );
			m_oTypes[8] = typeof( double );
			m_oTypes[9] = typeof( double );
			m_oTypes[10] = typeof( double );
			m_oTypes[11] = typeof( double );

            listViewTaxCodes.ColumnClick += new ColumnClickEventHandler(listViewTaxCodes_ColumnClick);
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if ( disposing && components != null )
			{
				components.Dispose();
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Layout and text come from the form's resources. The header order given to AddRange fixes
		/// each column index that ShowTaxCodes and m_oTypes rely on. butClose is both the OK button
		/// and the CancelButton, so Esc also closes the form.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormClientTaxCodeList));
			this.colName = new System.Windows.Forms.ColumnHeader();
			this.colState = new System.Windows.Forms.ColumnHeader();
			this.colCountry = new System.Windows.Forms.ColumnHeader();
			this.colCity = new System.Windows.Forms.ColumnHeader();
			this.colStateTaxRate = new System.Windows.Forms.ColumnHeader();
			this.colCountyTax = new System.Windows.Forms.ColumnHeader();
			this.colCityTax = new System.Windows.Forms.ColumnHeader();
			this.panel2 = new System.Windows.Forms.Panel();
			this.panel4 = new System.Windows.Forms.Panel();
			this.listViewTaxCodes = new System.Windows.Forms.ListView();
			this.colExempt = new System.Windows.Forms.ColumnHeader();
			this.colSurTax = new System.Windows.Forms.ColumnHeader();
			this.colOtherTax = new System.Windows.Forms.ColumnHeader();
			this.colTotalTax1 = new System.Windows.Forms.ColumnHeader();
			this.colTotalTax2 = new System.Windows.Forms.ColumnHeader();
			this.panel3 = new System.Windows.Forms.Panel();
			this.butDelete = new System.Windows.Forms.Button();
			this.butEdit = new System.Windows.Forms.Button();
			this.butAdd = new System.Windows.Forms.Button();
			this.panel1 = new System.Windows.Forms.Panel();
			this.chkOnlyShowStates = new System.Windows.Forms.CheckBox();
			this.butClose = new System.Windows.Forms.Button();
			this.panel2.SuspendLayout();
			this.panel4.SuspendLayout();
			this.panel3.SuspendLayout();
			this.panel1.SuspendLayout();
			this.SuspendLayout();
			// 
			// colName
			// 
			resources.ApplyResources(this.colName, "colName");
			// 
			// colState
			// 
			resources.ApplyResources(this.colState, "colState");
			// 
			// colCountry
			// 
			resources.ApplyResources(this.colCountry, "colCountry");
			// 
			// colCity
			// 
			resources.ApplyResources(this.colCity, "colCity");
			// 
			// colStateTaxRate
			// 
			resources.ApplyResources(this.colStateTaxRate, "colStateTaxRate");
			// 
			// colCountyTax
			// 
			resources.ApplyResources(this.colCountyTax, "colCountyTax");
			// 
			// colCityTax
			// 
			resources.ApplyResources(this.colCityTax, "colCityTax");
			// 
			// panel2
			// 
			this.panel2.Controls.Add(this.panel4);
			this.panel2.Controls.Add(this.panel3);
			resources.ApplyResources(this.panel2, "panel2");
			this.panel2.Name = "panel2";
			// 
			// panel4
			// 
			this.panel4.Controls.Add(this.listViewTaxCodes);
			resources.ApplyResources(this.panel4, "panel4");
			this.panel4.Name = "panel4";
			// 
			// listViewTaxCodes
			// 
			this.listViewTaxCodes.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
				this.colName,
				this.colState,
				this.colCountry,
				this.colCity,
				this.colExempt,
				this.colStateTaxRate,
				this.colCountyTax,
				this.colSurTax,
				this.colCityTax,
				this.colOtherTax,
				this.colTotalTax1,
				this.colTotalTax2});
			resources.ApplyResources(this.listViewTaxCodes, "listViewTaxCodes");
			this.listViewTaxCodes.FullRowSelect = true;
			this.listViewTaxCodes.MultiSelect = false;
			this.listViewTaxCodes.Name = "listViewTaxCodes";
			this.listViewTaxCodes.UseCompatibleStateImageBehavior = false;
			this.listViewTaxCodes.View = System.Windows.Forms.View.Details;
			this.listViewTaxCodes.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.listViewTaxCodes_MouseDoubleClick);
			// 
			// colExempt
			// 
			resources.ApplyResources(this.colExempt, "colExempt");
			// 
			// colSurTax
			// 
			resources.ApplyResources(this.colSurTax, "colSurTax");
			// 
			// colOtherTax
			// 
			resources.ApplyResources(this.colOtherTax, "colOtherTax");
			// 
			// colTotalTax1
			// 
			resources.ApplyResources(this.colTotalTax1, "colTotalTax1");
			// 
			// colTotalTax2
			// 
			resources.ApplyResources(this.colTotalTax2, "colTotalTax2");
			// 
			// panel3
			// 
			this.panel3.Controls.Add(this.butDelete);
			this.panel3.Controls.Add(this.butEdit);
			this.panel3.Controls.Add(this.butAdd);
			resources.ApplyResources(this.panel3, "panel3");
			this.panel3.Name = "panel3";
			// 
			// butDelete
			// 
			resources.ApplyResources(this.butDelete, "butDelete");
			this.butDelete.Name = "butDelete";
			this.butDelete.Click += new System.EventHandler(this.butDelete_Click);
			// 
			// butEdit
			// 
			resources.ApplyResources(this.butEdit, "butEdit");
			this.butEdit.Name = "butEdit";
			this.butEdit.Click += new System.EventHandler(this.butEdit_Click);
			// 
			// butAdd
			// 
			resources.ApplyResources(this.butAdd, "butAdd");
			this.butAdd.Name = "butAdd";
			this.butAdd.Click += new System.EventHandler(this.butAdd_Click);
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.chkOnlyShowStates);
			this.panel1.Controls.Add(this.butClose);
			resources.ApplyResources(this.panel1, "panel1");
			this.panel1.Name = "panel1";
			// 
			// chkOnlyShowStates
			// 
			resources.ApplyResources(this.chkOnlyShowStates, "chkOnlyShowStates");
			this.chkOnlyShowStates.Name = "chkOnlyShowStates";
			this.chkOnlyShowStates.UseVisualStyleBackColor = true;
			this.chkOnlyShowStates.CheckedChanged += new System.EventHandler(this.chkOnlyShowStates_CheckedChanged);
			// 
			// butClose
			// 
			resources.ApplyResources(this.butClose, "butClose");
			this.butClose.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.butClose.Name = "butClose";
			// 
			// FormClientTaxCodeList
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.butClose;
			this.Controls.Add(this.panel2);
			this.Controls.Add(this.panel1);
			this.Name = "FormClientTaxCodeList";
			this.Load += new System.EventHandler(this.FormClientTaxCodeList_Load);
			this.panel2.ResumeLayout(false);
			this.panel4.ResumeLayout(false);
			this.panel3.ResumeLayout(false);
			this.panel1.ResumeLayout(false);
			this.panel1.PerformLayout();
			this.ResumeLayout(false);
		}
    
		/// <summary>
		/// The state column headers are renamed only when the configuration gives a state-level
		/// name; otherwise the resource texts stay.
		/// </summary>
		private void FormClientTaxCodeList_Load(object sender, System.EventArgs e)
		{
			LoadTaxCodes();

			if ( m_oAppObject != null && m_oAppObject.AppConfig.SystemNameStateName != "" )
			{
				colState.Text = m_oAppObject.AppConfig.SystemNameStateName;
				colStateTaxRate.Text = m_oAppObject.AppConfig.SystemNameStateName + " Tax Rate";
			}
		}


		private void LoadTaxCodes()
		{
			// The wait cursor covers only the remote fetch; ShowTaxCodes sets its own.
			Cursor.Current = Cursors.WaitCursor;

			m_alList = m_oAppObject.RemoteDataAccessSQL.GetClientTaxCodes();

			Cursor.Current = Cursors.Default;

			ShowTaxCodes(this.chkOnlyShowStates.Checked);

            // A zero width hides the exempt and surtax columns when their features are off. Their
            // cells are still filled, so the column indexes don't shift.
            if (!m_oAppObject.AppConfig.EnableTaxExemptForDropShip)
            {
                this.colExempt.Width = 0;
            }
            if (!m_oAppObject.AppConfig.ShowSurTaxCharges)
            {
                this.colSurTax.Width = 0;
            }
		}

		private void ShowTaxCodes(bool OnlyShowStates)
		{
			Cursor.Current = Cursors.WaitCursor;

			// Redraw is suspended while rows are rebuilt. The sorter is removed so rows are not
			// re-sorted as each one is added, which leaves them in fetched order until a header is
			// clicked.
			this.listViewTaxCodes.BeginUpdate();

			this.listViewTaxCodes.ListViewItemSorter = null;

			this.listViewTaxCodes.Items.Clear();

            foreach (ClientTaxCode taxcode in m_alList)
			{
                if (!OnlyShowStates || taxcode.Name.Equals(taxcode.State))
                {
                    // only records where this is just a state tax code
                    ListViewItem lvItem = new ListViewItem();

                    // Sub-items must follow header order: state, county, city, exempt type, state
                    // rate, county rate, surtax, city rate, other rate, group one total, group two
                    // total.
                    lvItem.Text = taxcode.Name;
                    lvItem.SubItems.Add(taxcode.State);
                    lvItem.SubItems.Add(taxcode.County);
                    lvItem.SubItems.Add(taxcode.City);
                    lvItem.SubItems.Add(taxcode.TaxExemptType);

                    // Rates in group two are rescaled and tagged "(M)", while group one rates are
                    // shown as stored. d simplifies to G2 / (1 + G1/100), where G1 and G2 are the
                    // group totals. For example, with G1 = 5 and G2 = 2.1, (0.021 + 1.05) / 1.05 -
                    // 1 = 0.02, so d = 2.
                    if (taxcode.GroupTwoMultiplicative)
                    {
                        //This calculates the overall effect that could be multiplied onto the two groups to get the required overall %
                        double d = ((taxcode.GetTotalTaxForGroup(ClientTaxCodeGroups.GroupTwo) / 100D + (1.0D + taxcode.GetTotalTaxForGroup(ClientTaxCodeGroups.GroupOne) / 100D)) / (1.0D + taxcode.GetTotalTaxForGroup(ClientTaxCodeGroups.GroupOne) / 100D) - 1.0D) * 100D;

                        if (taxcode.StateGroup == ClientTaxCodeGroups.GroupTwo)
                        {
                            // Scales this rate's share of the group two total onto d. Example:
                            // rate 1.05 of G2 = 2.1 with d = 2 shows "1 (M)". The same scaling is
                            // repeated for county, city and other.
                            lvItem.SubItems.Add((taxcode.StateRate / 100D / (taxcode.GetTotalTaxForGroup(ClientTaxCodeGroups.GroupTwo) / 100D) * d).ToString() + " (M)");
                        }
                        else
                        {
                            lvItem.SubItems.Add(taxcode.StateRate.ToString());
                        }

                        if (taxcode.CountyGroup == ClientTaxCodeGroups.GroupTwo)
                        {
                            lvItem.SubItems.Add((taxcode.CountyRate / 100D / (taxcode.GetTotalTaxForGroup(ClientTaxCodeGroups.GroupTwo) / 100D) * d).ToString() + " (M)");
                        }
                        else
                        {
                            lvItem.SubItems.Add(taxcode.CountyRate.ToString());
                        }

                        // Surtax is a decimal shown as a float and is never scaled, even in the
                        // multiplicative case.
                        lvItem.SubItems.Add(Decimal.ToSingle(taxcode.SurTaxRate).ToString());

                        if (taxcode.CityGroup == ClientTaxCodeGroups.GroupTwo)
                        {
                            lvItem.SubItems.Add((taxcode.CityRate / 100D / (taxcode.GetTotalTaxForGroup(ClientTaxCodeGroups.GroupTwo) / 100D) * d).ToString() + " (M)");
                        }
                        else
                        {
                            lvItem.SubItems.Add(taxcode.CityRate.ToString());
                        }

                        if (taxcode.OtherGroup == ClientTaxCodeGroups.GroupTwo)
                        {
                            lvItem.SubItems.Add((taxcode.OtherRate / 100D / (taxcode.GetTotalTaxForGroup(ClientTaxCodeGroups.GroupTwo) / 100D) * d).ToString() + " (M)");
                        }
                        else
                        {
                            lvItem.SubItems.Add(taxcode.OtherRate.ToString());
                        }

                        // The group one total is shown as stored.
                        lvItem.SubItems.Add(taxcode.GetTotalTaxForGroup(ClientTaxCodeGroups.GroupOne).ToString());
                        // G2/G2 cancels, so this cell always shows d itself, tagged "(M)".
                        lvItem.SubItems.Add((taxcode.GetTotalTaxForGroup(ClientTaxCodeGroups.GroupTwo) / 100D / (taxcode.GetTotalTaxForGroup(ClientTaxCodeGroups.GroupTwo) / 100D) * d).ToString() + " (M)");
                    }
                    else
                    {
                        // In the plain case every rate and both group totals are shown as stored,
                        // in the same column order.
                        lvItem.SubItems.Add(taxcode.StateRate.ToString());
                        lvItem.SubItems.Add(taxcode.CountyRate.ToString());
                        lvItem.SubItems.Add(Decimal.ToSingle(taxcode.SurTaxRate).ToString());
                        lvItem.SubItems.Add(taxcode.CityRate.ToString());
                        lvItem.SubItems.Add(taxcode.OtherRate.ToString());
                        lvItem.SubItems.Add(taxcode.GetTotalTaxForGroup(ClientTaxCodeGroups.GroupOne).ToString());
                        lvItem.SubItems.Add(taxcode.GetTotalTaxForGroup(ClientTaxCodeGroups.GroupTwo).ToString());
                    }

                    // Edit and delete read the tax code back from Tag, so each row must carry it.
                    lvItem.Tag = taxcode;

                    this.listViewTaxCodes.Items.Add(lvItem);
                }
			}

			this.listViewTaxCodes.EndUpdate();

			Cursor.Current = Cursors.Default;
		}

		/// <summary>
		/// The same column toggles direction, and a new column starts ascending. Assigning a new
		/// comparer makes the list view sort at once. e.Column indexes m_oTypes, so each header
		/// needs an entry there.
		/// </summary>
		private void listViewTaxCodes_ColumnClick(object sender, ColumnClickEventArgs e)
		{
			Type oType = m_oTypes[e.Column];

			if ( e.Column != m_iColumn)
			{
				m_iColumn = e.Column;
				m_eSortOrder = SortOrder.Ascending;
			}
			else if ( m_eSortOrder == SortOrder.Ascending )
				m_eSortOrder = SortOrder.Descending;
			else
				m_eSortOrder = SortOrder.Ascending;

			listViewTaxCodes.ListViewItemSorter = new ListViewItemComparer( e.Column, m_eSortOrder, oType );
		}

		/// <summary>
		/// The editor is opened with null as the tax code. Only an OK result saves its TaxCode and
		/// refetches the list.
		/// </summary>
		private void butAdd_Click(object sender, System.EventArgs e)
		{
			FormEditClientTaxCode oSite = new FormEditClientTaxCode( this.Icon, null, m_oAppObject );

			if ( oSite.ShowDialog( this ) == DialogResult.OK )
			{
				m_oAppObject.RemoteDataAccessSQL.SaveClientTaxCode( oSite.TaxCode );
				LoadTaxCodes();
			}
		}

		private void butEdit_Click(object sender, System.EventArgs e)
		{
            // Exactly one row must be selected. The list is single-select, so this check fails
            // only when nothing is selected.
            if (listViewTaxCodes.SelectedItems.Count == 1)
            {
                FormEditClientTaxCode oSite = new FormEditClientTaxCode(this.Icon, (ClientTaxCode)listViewTaxCodes.SelectedItems[0].Tag, m_oAppObject);

                if (oSite.ShowDialog(this) == DialogResult.OK)
                {
                    m_oAppObject.RemoteDataAccessSQL.SaveClientTaxCode(oSite.TaxCode);
                    LoadTaxCodes();
                }
            }
            else
            {
                MessageBox.Show(this, ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.PleaseSelectATaxCodeFromTheListToEdit, this.Text);
                listViewTaxCodes.Focus();
            }
		}

		private void butDelete_Click(object sender, System.EventArgs e)
		{
            // After one confirmation every selected code is deleted by ID, and the list is
            // refetched once. Answering No changes nothing.
            if (listViewTaxCodes.SelectedItems.Count > 0)
            {
                if (ZALDETIABox.Show(AdministrativeUIresources.Strings.AreYouSureYouWantToDeleteTheSelectedCodeS, AdministrativeUIresources.Strings.Delete, MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    foreach (ListViewItem item in listViewTaxCodes.SelectedItems)
                    {
                        m_oAppObject.RemoteDataAccessSQL.DeleteClientTaxCode(((ClientTaxCode)item.Tag).ID);
                    }

                    LoadTaxCodes();
                }
            }
            else
            {
                MessageBox.Show(this, ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.PleaseSelectATaxCodeFromTheListToDelete, this.Text);
                listViewTaxCodes.Focus();
            }
		}

        /// <summary>
        /// Refilters the cached list without a new fetch.
        /// </summary>
        private void chkOnlyShowStates_CheckedChanged(object sender, EventArgs e)
        {
            ShowTaxCodes(this.chkOnlyShowStates.Checked);
        }

        /// <summary>
        /// Double-click runs the same path as the Edit button, including its no-selection message.
        /// </summary>
        private void listViewTaxCodes_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            butEdit_Click(sender, e);
        }
	}
}
