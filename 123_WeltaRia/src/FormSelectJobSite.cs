/*
 * Shows a picker dialog that lists one client's job sites and returns the ID of the site the user
 * chooses. The caller passes a data source and a client ID. The Load handler fills an eight-column
 * list from GetJobSitesForClient, and each row keeps its JobSite in Tag. Clicking a header sorts
 * by that column, and clicking it again reverses the direction. OK stores the selected site's
 * JobSiteID and closes with DialogResult.OK, after which the caller reads JobSiteID.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;

namespace WeltaRia
{
    public class FormSelectJobSite : Form
    {
        /// <summary>
        /// The constructor points this provider at the help file and topic named below, so the
        /// form's help button opens that topic.
        /// </summary>
        private HelpProvider hpHelpProvider;
        private const String HELP_FILE_NAME = "CenterPoint.chm";
        private const String HELP_FILE_TOPIC = "CenterPoint/The_Quote_Header/Required_Data_Required_Data_Subtab.htm";

        /// <summary>
        /// The index of the column the list is sorted by. Together with m_eSortOrder it decides
        /// whether the next header click reverses the sort or starts again at ascending.
        /// </summary>
        private int m_iColumn;
        private System.Windows.Forms.SortOrder m_eSortOrder;
        /// <summary>
        /// Holds one entry per list column and is passed to the comparer as that column's value
        /// type. All eight are string, and the length must match the column count or a header click
        /// indexes past its end.
        /// </summary>
        private Type[] m_oTypes;
        private ZALDETIA.IDataAccess.IDataAccess dataAccess;
        private Guid gClientID;
        /// <summary>
        /// Stays Guid.Empty until OK is pressed with a row selected.
        /// </summary>
        private Guid gJobSiteID;
        /// <summary>
        /// Only the application-object constructor sets this; when it is null, LoadSettings does
        /// nothing.
        /// </summary>
        private clsApplicationObject m_oAppObject;

        private System.Windows.Forms.ColumnHeader columnHeader4;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Button BtnCancel;
        private System.Windows.Forms.Button BtnOK;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.ListView listView1;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.Windows.Forms.ColumnHeader columnHeader3;
        private System.Windows.Forms.ColumnHeader columnHeader5;
        private System.Windows.Forms.ColumnHeader columnHeader6;
        private System.Windows.Forms.ColumnHeader colState;
        private System.Windows.Forms.ColumnHeader colZip;
        private System.ComponentModel.Container components = null;

        #region Constructor
		/// <summary>
		/// Sets the sort state to column 0 ascending. As a result, the first click on column 0
		/// sorts descending, while a first click on any other column sorts ascending.
		/// </summary>
		public FormSelectJobSite(ZALDETIA.IDataAccess.IDataAccess oDataAccess, Guid ClientID)
		{
            InitializeComponent();
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            this.gClientID = ClientID;
            this.dataAccess = oDataAccess;

            m_iColumn = 0; //default to first column
            m_eSortOrder = SortOrder.Ascending;
            m_oTypes = new Type[8];
            m_oTypes[0] = typeof(string);
            m_oTypes[1] = typeof(string);
            m_oTypes[2] = typeof(string);
            m_oTypes[3] = typeof(string);
            m_oTypes[4] = typeof(string);
            m_oTypes[5] = typeof(string);
            m_oTypes[6] = typeof(string);
            m_oTypes[7] = typeof(string);
            this.listView1.ColumnClick += new ColumnClickEventHandler(listView1_ColumnClick);
		}
        /// <summary>
        /// Chains to the data-access constructor using the application object's data source.
        /// LoadSettings runs afterwards because the headers it renames exist only once
        /// InitializeComponent has run.
        /// </summary>
        public FormSelectJobSite(clsApplicationObject oAppObject, Guid ClientID)
            : this(oAppObject.DataAccess, ClientID)
        {
            this.m_oAppObject = oAppObject;
            LoadSettings();
        }
        #endregion

        #region Properties
        /// <summary>
        /// Read after the dialog closes; Guid.Empty means no site was confirmed.
        /// </summary>
        public Guid JobSiteID
        {
            get
            {
                return gJobSiteID;
            }
        }
        #endregion

        #region Windows Form Designer generated code
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
		/// <summary>
		/// Cancel closes the dialog through its DialogResult. OK has no DialogResult, so
		/// BtnOK_Click decides whether the dialog closes.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormSelectJobSite));
            this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
            this.panel1 = new System.Windows.Forms.Panel();
            this.panel3 = new System.Windows.Forms.Panel();
            this.BtnCancel = new System.Windows.Forms.Button();
            this.BtnOK = new System.Windows.Forms.Button();
            this.panel2 = new System.Windows.Forms.Panel();
            this.listView1 = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader5 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader6 = new System.Windows.Forms.ColumnHeader();
            this.colState = new System.Windows.Forms.ColumnHeader();
            this.colZip = new System.Windows.Forms.ColumnHeader();
            this.panel1.SuspendLayout();
            this.panel3.SuspendLayout();
            this.panel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // columnHeader4
            // 
            resources.ApplyResources(this.columnHeader4, "columnHeader4");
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
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3,
            this.columnHeader4,
            this.columnHeader5,
            this.columnHeader6,
            this.colState,
            this.colZip});
            resources.ApplyResources(this.listView1, "listView1");
            this.listView1.FullRowSelect = true;
            this.listView1.MultiSelect = false;
            this.listView1.Name = "listView1";
            this.listView1.UseCompatibleStateImageBehavior = false;
            this.listView1.View = System.Windows.Forms.View.Details;
            // 
            // columnHeader1
            // 
            resources.ApplyResources(this.columnHeader1, "columnHeader1");
            // 
            // columnHeader2
            // 
            resources.ApplyResources(this.columnHeader2, "columnHeader2");
            // 
            // columnHeader3
            // 
            resources.ApplyResources(this.columnHeader3, "columnHeader3");
            // 
            // columnHeader5
            // 
            resources.ApplyResources(this.columnHeader5, "columnHeader5");
            // 
            // columnHeader6
            // 
            resources.ApplyResources(this.columnHeader6, "columnHeader6");
            // 
            // colState
            // 
            resources.ApplyResources(this.colState, "colState");
            // 
            // colZip
            // 
            resources.ApplyResources(this.colZip, "colZip");
            // 
            // FormSelectJobSite
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel1);
            this.Name = "FormSelectJobSite";
            this.Load += new System.EventHandler(this.FormSelectJobSite_Load);
            this.panel1.ResumeLayout(false);
            this.panel3.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

        #region Private Methods
        private void FormSelectJobSite_Load(object sender,System.EventArgs e)
		{
            LoadJobs();
		}
        /// <summary>
        /// When a configured name is empty, the header keeps its text from resources.
        /// </summary>
        private void LoadSettings()
        {
            if (m_oAppObject != null)
            {
                if (m_oAppObject.AppConfig.SystemNameStateName != "")
                {
                    this.colState.Text = m_oAppObject.AppConfig.SystemNameStateName;
                }
                if (m_oAppObject.AppConfig.SystemNameZipName != "")
                {
                    this.colZip.Text = m_oAppObject.AppConfig.SystemNameZipName;
                }
            }
        }
        /// <summary>
        /// Subitems are added in column order: description, integration ID, three address lines,
        /// city, state and zip. This keeps the column indexes used for sorting lined up with these
        /// fields.
        /// </summary>
        private void LoadJobs()
        {
            this.listView1.BeginUpdate();
            this.listView1.Items.Clear();

            List<JobSite> jobSites = this.dataAccess.GetJobSitesForClient(this.gClientID);
            foreach (JobSite oJobSite in jobSites)
            {
                ListViewItem item = new ListViewItem();
                item.Tag = oJobSite;
                item.Text = oJobSite.Description;
                item.SubItems.Add(oJobSite.IntegrationID);
                item.SubItems.Add(oJobSite.Address1);
                item.SubItems.Add(oJobSite.Address2);
                item.SubItems.Add(oJobSite.Address3);
                item.SubItems.Add(oJobSite.City);
                item.SubItems.Add(oJobSite.State);
                item.SubItems.Add(oJobSite.Zip);
                this.listView1.Items.Add(item);
            }
            this.listView1.EndUpdate();
        }

        /// <summary>
        /// Example: sorted on column 2 ascending, a click on column 2 gives descending, another
        /// gives ascending, and a click on column 5 restarts at ascending. Assigning a new sorter
        /// makes the list re-sort at once.
        /// </summary>
        private void listView1_ColumnClick(object sender, ColumnClickEventArgs e)
        {            
            Type oType = m_oTypes[e.Column];
            if (e.Column != m_iColumn)
            {
                m_iColumn = e.Column;
                m_eSortOrder = SortOrder.Ascending;
            }
            else
            {
                if (this.m_eSortOrder == SortOrder.Ascending)
                {
                    this.m_eSortOrder = SortOrder.Descending;
                }
                else
                {
                    this.m_eSortOrder = SortOrder.Ascending;
                }
            }
            // Set the ListViewItemSorter property to a new ListViewItemComparer object.
            this.listView1.ListViewItemSorter = new ListViewItemComparer(e.Column, this.m_eSortOrder, oType);
        }

        /// <summary>
        /// With no row selected nothing happens and the dialog stays open. MultiSelect is off, so
        /// at most one row can be selected.
        /// </summary>
        private void BtnOK_Click(object sender, System.EventArgs e)
        {
            if (this.listView1.SelectedItems.Count == 1)
            {
                JobSite oJobSite = (JobSite)this.listView1.SelectedItems[0].Tag;
                this.gJobSiteID = oJobSite.JobSiteID;
                this.DialogResult = DialogResult.OK;
            }
        }
        #endregion
    }
}
