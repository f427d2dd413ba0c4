/*
 * Shows a modal dialog that lists one client's shipping addresses and lets the user pick one. The
 * private constructor builds the controls, help link and sort state, and the public constructor
 * then stores the application object and programming point and relabels the State and Zip columns.
 * When the form loads, LoadShipping fetches the client's addresses, passes them through the
 * programming point's filter and fills the list. Clicking a column header sorts the list by that
 * column. OK copies the selected row's ID into ShippingID, which callers read after the dialog
 * closes with DialogResult.OK.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    internal class baseSelectShipping : System.Windows.Forms.Form
    {
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Quote_Header/Required_Data_Shipping_Subtab.htm";

        /// <summary>
        /// Holds the last sorted column and its direction, so that clicking the same header again
        /// reverses the order.
        /// </summary>
        private int m_iColumn;
        private SortOrder m_eSortOrder;
        /// <summary>
        /// Gives one type per list column, indexed by column number, for the sort comparer. Its ten
        /// entries must stay in step with the ten columns added in InitializeComponent.
        /// </summary>
        private Type[] m_oTypes;
        private ZALDETIA.IDataAccess.IDataAccess dataAccess;
        private Guid gClientID;
        private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;

        private ParadigmPlus.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoint;

        /// <summary>
        /// Stays Guid.Empty until OK is clicked with a row selected.
        /// </summary>
        private Guid gShippingID;

        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Button BtnCancel;
        private System.Windows.Forms.Button BtnOK;
        private System.Windows.Forms.ListView listView1;
        private System.Windows.Forms.ColumnHeader colName;
        private System.Windows.Forms.ColumnHeader colID;
        private System.Windows.Forms.ColumnHeader colAddr1;
        private System.Windows.Forms.ColumnHeader colAddr2;
        private System.Windows.Forms.ColumnHeader colAddr3;
        private System.Windows.Forms.ColumnHeader colCity;
        private System.Windows.Forms.ColumnHeader colState;
        private System.Windows.Forms.ColumnHeader colZip;
        private System.Windows.Forms.ColumnHeader colCountry;
        private System.Windows.Forms.ColumnHeader colCounty;

        private System.ComponentModel.Container components = null;

		/// <summary>
		/// Does the setup shared by all construction. m_oAppObject and m_oProgrammingPoint are
		/// still null when it finishes; the public constructor sets them afterwards.
		/// </summary>
		private baseSelectShipping(ZALDETIA.IDataAccess.IDataAccess oDataAccess, Guid ClientID)
		{
			InitializeComponent();

            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
			this.gClientID = ClientID;
            this.dataAccess = oDataAccess;

			// Starts as if column 0 were already sorted ascending, so the first click on column 0
			// gives descending order and a first click on any other column gives ascending order.
			m_iColumn = 0;
			m_eSortOrder = SortOrder.Ascending;

			m_oTypes = new Type[10];
			m_oTypes[0] = typeof(String);
			m_oTypes[1] = typeof(String);
			m_oTypes[2] = typeof(String);
			m_oTypes[3] = typeof(String);
			m_oTypes[4] = typeof(String);
			m_oTypes[5] = typeof(String);
			m_oTypes[6] = typeof(String);
			m_oTypes[7] = typeof(String);
			m_oTypes[8] = typeof(String);
            m_oTypes[9] = typeof(String);

			this.listView1.ColumnClick += new ColumnClickEventHandler(this.listView1_ColumnClick);
		}

        /// <summary>
        /// Default constructor used by ZALDETIA code.
        /// </summary>
        /// <param name="oAppObject"></param>
        /// <param name="ClientID"></param>
        public baseSelectShipping(ZALDETIA.ApplicationObject.clsApplicationObject oAppObject, Guid ClientID, ParadigmPlus.ProgrammingPoints.AProgrammingPoints programmingPoint)
            : this(oAppObject.DataAccess, ClientID)
        {
            // Both fields must be set before LoadSettings runs here and before LoadShipping runs
            // on Load, because both methods read them.
            m_oAppObject = oAppObject;
            m_oProgrammingPoint = programmingPoint;
            LoadSettings();
        }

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
        /// Returns Guid.Empty unless the dialog was closed through OK with a row selected.
        /// </summary>
        public Guid ShippingID
        {
            get
            {
                return gShippingID;
            }
        }

        /// <summary>
        /// Rebuilds the list between BeginUpdate and EndUpdate, making one item per address row.
        /// Each item's Tag holds a ShipData so that BtnOK_Click can get the row's ID back. The
        /// subitems are added in the same order as the columns: ID, Address1 to 3, City, State,
        /// County, Zip, Country.
        /// </summary>
        private void LoadShipping()
        {
            this.listView1.BeginUpdate();
            listView1.Items.Clear();

            ShipData oData;

            System.Data.DataSet dsList = dataAccess.GetClientShipping(gClientID);

            ProgrammingPoints.FilterClientShippingAddressParameters args = new ParadigmPlus.ProgrammingPoints.FilterClientShippingAddressParameters(dsList, m_oAppObject, this.gClientID);
            // Whatever DataSet the programming point returns replaces the one that was fetched, so
            // it can add, drop or change rows.
            dsList = this.m_oProgrammingPoint.FilterClientShippingAddress(args);


            // Only the first table is read. If it has no rows, the list is left empty.
            if (dsList.Tables[0].Rows.Count > 0)
            {
                System.Data.DataRow oRow;
                System.Windows.Forms.ListViewItem oListItem;

                foreach (System.Data.DataRow oRowWalker in dsList.Tables[0].Rows)
                {
                    oRow = oRowWalker;

                    oListItem = new ListViewItem();

                    oData = new ShipData();
                    oData.ID = (System.Guid)oRow["ID"];
                    // A null Name leaves ShipData.Name as string.Empty, so the item's text is
                    // blank.
                    if (oRow["Name"] != System.DBNull.Value)
                        oData.Name = (System.String)oRow["Name"];
                    oListItem.Tag = oData;
                    oListItem.Text = oData.Name;

                    // If reading the "IntegrationID" column throws, the row is read again using
                    // the column name "IntergrationID".
                    try
                    {
                        if (oRow["IntegrationID"] != System.DBNull.Value)
                            oListItem.SubItems.Add((System.String)oRow["IntegrationID"]);
                        else
                            oListItem.SubItems.Add("");
                    }
                    catch (Exception)
                    {
                        if (oRow["IntergrationID"] != System.DBNull.Value)
                            oListItem.SubItems.Add((System.String)oRow["IntergrationID"]);
                        else
                            oListItem.SubItems.Add("");
                    }


                    if (oRow["Address1"] != System.DBNull.Value)
                        oListItem.SubItems.Add((System.String)oRow["Address1"]);
                    else
                        oListItem.SubItems.Add("");

                    if (oRow["Address2"] != System.DBNull.Value)
                        oListItem.SubItems.Add((System.String)oRow["Address2"]);
                    else
                        oListItem.SubItems.Add("");

                    if (oRow["Address3"] != System.DBNull.Value)
                        oListItem.SubItems.Add((System.String)oRow["Address3"]);
                    else
                        oListItem.SubItems.Add("");

                    if (oRow["City"] != System.DBNull.Value)
                        oListItem.SubItems.Add((System.String)oRow["City"]);
                    else
                        oListItem.SubItems.Add("");

                    if (oRow["State"] != System.DBNull.Value)
                        oListItem.SubItems.Add((System.String)oRow["State"]);
                    else
                        oListItem.SubItems.Add("");

                    // County and Country are converted with ToString rather than cast, so these
                    // two columns accept values that are not strings. The other columns must hold
                    // strings or the cast throws.
                    if (oRow["County"] != System.DBNull.Value)
                        oListItem.SubItems.Add(oRow["County"].ToString());
                    else
                        oListItem.SubItems.Add("");

                    if (oRow["Zip"] != System.DBNull.Value)
                        oListItem.SubItems.Add((System.String)oRow["Zip"]);
                    else
                        oListItem.SubItems.Add("");

                    if (oRow["Country"] != System.DBNull.Value)
                        oListItem.SubItems.Add(oRow["Country"].ToString());
                    else
                        oListItem.SubItems.Add("");

                    this.listView1.Items.Add(oListItem);
                }
            }

            this.listView1.EndUpdate();
        }

        /// <summary>
        /// Replaces the State and Zip header text only when the configured name is not empty.
        /// Otherwise the text from the form's resources stays.
        /// </summary>
        private void LoadSettings()
        {
            if (this.m_oAppObject != null)
            {
                if (this.m_oAppObject.AppConfig.SystemNameStateName != "")
                    this.colState.Text = this.m_oAppObject.AppConfig.SystemNameStateName;
                if (this.m_oAppObject.AppConfig.SystemNameZipName != "")
                    this.colZip.Text = this.m_oAppObject.AppConfig.SystemNameZipName;
            }
        }

        #region ListViewColumnSorter
        /// <summary>
        /// A different column sorts ascending, and the same column toggles the direction. For
        /// example, clicking column 3 twice gives ascending and then descending order. Setting
        /// ListViewItemSorter sorts the list at once.
        /// </summary>
        private void listView1_ColumnClick(object sender, ColumnClickEventArgs e)
		{
			Type  oType = m_oTypes[e.Column];

			if (e.Column != m_iColumn)
			{
				m_iColumn = e.Column;
				m_eSortOrder = SortOrder.Ascending;
			}
			else
			{
				if (m_eSortOrder == SortOrder.Ascending)
					m_eSortOrder = SortOrder.Descending;
				else
					m_eSortOrder = SortOrder.Ascending;
			}

				listView1.ListViewItemSorter = new ListViewItemComparer(e.Column, m_eSortOrder, oType);
		}
		#endregion

        private void baseSelectShipping_Load(object sender, System.EventArgs e)
        {
            LoadShipping();
        }


        /// <summary>
        /// MultiSelect is off, so the count is 0 or 1. With nothing selected, DialogResult is not
        /// set and the dialog stays open.
        /// </summary>
        private void BtnOK_Click(object sender, System.EventArgs e)
        {
            ShipData oData;

            if (this.listView1.SelectedItems.Count == 1)
            {
                oData = (ShipData)this.listView1.SelectedItems[0].Tag;
                this.gShippingID = oData.ID;

                this.DialogResult = DialogResult.OK;
            }
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// BtnCancel closes the form through its DialogResult property. BtnOK has no DialogResult,
        /// so it closes the form only when its Click handler sets one.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(baseSelectShipping));
            this.panel1 = new System.Windows.Forms.Panel();
            this.panel3 = new System.Windows.Forms.Panel();
            this.BtnCancel = new System.Windows.Forms.Button();
            this.BtnOK = new System.Windows.Forms.Button();
            this.panel2 = new System.Windows.Forms.Panel();
            this.listView1 = new System.Windows.Forms.ListView();
            this.colName = new System.Windows.Forms.ColumnHeader();
            this.colID = new System.Windows.Forms.ColumnHeader();
            this.colAddr1 = new System.Windows.Forms.ColumnHeader();
            this.colAddr2 = new System.Windows.Forms.ColumnHeader();
            this.colAddr3 = new System.Windows.Forms.ColumnHeader();
            this.colCity = new System.Windows.Forms.ColumnHeader();
            this.colState = new System.Windows.Forms.ColumnHeader();
            this.colCounty = new System.Windows.Forms.ColumnHeader();
            this.colZip = new System.Windows.Forms.ColumnHeader();
            this.colCountry = new System.Windows.Forms.ColumnHeader();
            this.panel1.SuspendLayout();
            this.panel3.SuspendLayout();
            this.panel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.panel3);
            this.panel1.Controls.Add(this.panel2);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.BtnCancel);
            this.panel3.Controls.Add(this.BtnOK);
            resources.ApplyResources(this.panel3, "panel3");
            this.panel3.Name = "panel3";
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
            // panel2
            // 
            this.panel2.Controls.Add(this.listView1);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // listView1
            // 
            this.listView1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colName,
            this.colID,
            this.colAddr1,
            this.colAddr2,
            this.colAddr3,
            this.colCity,
            this.colState,
            this.colCounty,
            this.colZip,
            this.colCountry});
            resources.ApplyResources(this.listView1, "listView1");
            this.listView1.FullRowSelect = true;
            this.listView1.MultiSelect = false;
            this.listView1.Name = "listView1";
            this.listView1.UseCompatibleStateImageBehavior = false;
            this.listView1.View = System.Windows.Forms.View.Details;
            // 
            // column headers
            // 
            resources.ApplyResources(this.colName, "colName");
            resources.ApplyResources(this.colID, "colID");
            resources.ApplyResources(this.colAddr1, "colAddr1");
            resources.ApplyResources(this.colAddr2, "colAddr2");
            resources.ApplyResources(this.colAddr3, "colAddr3");
            resources.ApplyResources(this.colCity, "colCity");
            resources.ApplyResources(this.colState, "colState");
            resources.ApplyResources(this.colCounty, "colCounty");
            resources.ApplyResources(this.colZip, "colZip");
            resources.ApplyResources(this.colCountry, "colCountry");
            // 
            // baseSelectShipping
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "baseSelectShipping";
            this.Load += new System.EventHandler(this.baseSelectShipping_Load);
            this.panel1.ResumeLayout(false);
            this.panel3.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.ResumeLayout(false);
        }
        #endregion

        /// <summary>
        /// Carries a row's ID and name in a list item's Tag.
        /// </summary>
        private class ShipData
        {
            public override string ToString()
            {
                return Name;
            }

            public System.Guid ID;
            public System.String Name = string.Empty;
        }
    }
}
