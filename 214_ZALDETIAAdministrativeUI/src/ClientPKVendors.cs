/*
 * Edits, for one client, the link between each of its ship addresses and a ship address of a
 * matching client held by each PK vendor, then saves all links as one list. Initialize must run
 * first: it stores the data access and fills the vendor list and a position-to-vendor dictionary.
 * LoadClientData fetches the client's link list and calls RefreshClientData, which rebuilds the
 * grid rows and selects a vendor. The selection handler finds or creates that vendor's link
 * record, switches to the vendor's own data access and loads the vendor-side addresses. The find
 * button and grid clicks change the current record in place and set the dirty flag that
 * SavePKVendors checks.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.GeneralUI;
using ZALDETIA.IDataAccess;
using WeltaRia.WebCommon;

namespace ZALDETIA.AdministrativeUI
{
    public class ClientPKVendors : UserControl
    {
        #region Member Variables

        /// <summary>
        /// Passed on to the client search dialog.
        /// </summary>
        private clsApplicationConfiguration m_ConfigObject;
        /// <summary>
        /// Data access for the client's own data; also used to get each vendor's data access.
        /// </summary>
        private ARemoteDataAccessSQL m_oRDA;
        /// <summary>
        /// Data access for the selected vendor, replaced on every vendor selection; used for
        /// vendor-side client searches and addresses.
        /// </summary>
        private ARemoteDataAccessSQL m_oPKVendorRDA;
        private PKVendorList m_oPKVendors;
        private PKVendor m_oPKVendor;
        /// <summary>
        /// Set by either edit handler and cleared by LoadClientData; SavePKVendors writes nothing
        /// while it is false.
        /// </summary>
        private bool m_bDirty;
        private Icon m_oIcon;
        /// <summary>
        /// Maps a vendor-side address ID to its name, with Guid.Empty reserved for the "No
        /// Assignment" choice; handed to the address picker dialog.
        /// </summary>
        private Dictionary<Guid, string> m_dicPKVendorShipAddresses;
        /// <summary>
        /// Keyed by list position, so lstPKVendors.SelectedIndex maps straight to the vendor shown
        /// in that row.
        /// </summary>
        private Dictionary<int, PKVendor> m_dicPKVendors;
        private ClientToPKVendorClientDataList m_oClientToPKVendorDataList;
        /// <summary>
        /// Link record for the selected vendor; when created here it is added to
        /// m_oClientToPKVendorDataList, so it is saved with the list.
        /// </summary>
        private ClientToPKVendorClientData m_oClientToPKVendorData;
        /// <summary>
        /// Client whose own ship addresses fill the grid.
        /// </summary>
        private Guid m_gClientID;

        #endregion

        #region Class Overrides

        public ClientPKVendors()
        {
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion

        #region Event Handlers

        private void lstPKVendors_SelectedIndexChanged(System.Object sender, System.EventArgs e)
        {
            // Relies on PopulatePKVendors having built m_dicPKVendors with the same positions as
            // the list items.
            m_oPKVendor = m_dicPKVendors[lstPKVendors.SelectedIndex];
            m_oClientToPKVendorData = m_oClientToPKVendorDataList.GetByPKVendor(m_oPKVendor.ID);
            // A vendor with no link yet gets an empty record, added to the list so later edits to
            // it are saved.
            if (m_oClientToPKVendorData == null)
            {
                m_oClientToPKVendorData = new ClientToPKVendorClientData();
                m_oClientToPKVendorData.PKVendorID = m_oPKVendor.ID;
                m_oClientToPKVendorDataList.Add(m_oClientToPKVendorData);
            }
            tbxClient.Text = m_oClientToPKVendorData.PKVendorClientName;
            // The search column stays read-only until a vendor-side client has been chosen,
            // because until then there are no vendor addresses to pick from.
            clmnSearch.ReadOnly = m_oClientToPKVendorData.PKVendorClientID.Equals(Guid.Empty);
            btnFindVendor.Enabled = true;
            
            // Must come before BuildPKVendorShipAddresses, which queries through this data access.
            m_oPKVendorRDA = (ARemoteDataAccessSQL)m_oRDA.GetPKVendorDataAccess(m_oPKVendor);
            BuildPKVendorShipAddresses();
            // Build first blanks the vendor column in every row; Populate then fills in the names
            // stored in the selected record.
            PopulatePKVendorShipAddresses();
        }

        private void btnFindVendor_Click(object sender, System.EventArgs e)
        {
            // Searches through the selected vendor's data access, so the clients offered are that
            // vendor's.
            frmSelectClient oSelectClient = new frmSelectClient(m_ConfigObject, m_oIcon, m_oPKVendorRDA, false, false, false);
            if (oSelectClient.ShowDialog(this) == DialogResult.OK)
            {
                if (oSelectClient.SelectedClientNameGuid != null)
                {
                    // Picking the same client again keeps the existing address links.
                    if (!m_oClientToPKVendorData.PKVendorClientID.Equals(oSelectClient.SelectedClientNameGuid.ClientID))
                    {
                        clmnSearch.ReadOnly = false;
                        m_oClientToPKVendorData.PKVendorClientID = oSelectClient.SelectedClientNameGuid.ClientID;
                        m_oClientToPKVendorData.PKVendorClientName = oSelectClient.SelectedClientNameGuid.ClientName;
                        // Links to the previous vendor-side client's addresses no longer apply, so
                        // the mapping starts empty. BuildPKVendorShipAddresses then blanks the
                        // vendor column and loads the new client's addresses.
                        m_oClientToPKVendorData.ClientAddressToPKVendorClientAddresses = new ClientAddressToPKVendorClientAddressList();
                        tbxClient.Text = m_oClientToPKVendorData.PKVendorClientName;
                        BuildPKVendorShipAddresses();
                        m_bDirty = true;
                    }
                }
            }
            // A form shown with ShowDialog is not disposed when it closes, so it is released here.
            oSelectClient.Dispose();
            oSelectClient = null;
        }

        private void dgvShipAddresses_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            // Acts only when all of these hold: a vendor-side client is shown, the grid has rows,
            // the click is on the search column, and the click is not on the header row (whose
            // RowIndex is -1).
            if (!string.IsNullOrEmpty(tbxClient.Text) && (!dgvShipAddresses.Rows.Count.Equals(0)) && (e.ColumnIndex.Equals(clmnSearch.Index)) && (e.RowIndex >= 0))
            {
                FormPKVendorShipAddresses frmAddresses = new FormPKVendorShipAddresses(m_dicPKVendorShipAddresses);
                frmAddresses.Icon = m_oIcon;
                if (frmAddresses.ShowDialog(this) == DialogResult.OK)
                {
                    // Tag holds the client ship address ID set in LoadShipAddresses.
                    Guid gShipAddressID = (Guid)dgvShipAddresses.Rows[e.RowIndex].Tag;
                    ClientAddressToPKVendorClientAddress oShipVendorAddress = m_oClientToPKVendorData.ClientAddressToPKVendorClientAddresses.GetByShipAddress(gShipAddressID);
                    // Guid.Empty is the "No Assignment" entry: choosing it removes any link for
                    // this row and blanks its vendor cell.
                    if (frmAddresses.SelectedAddress.Key.Equals(Guid.Empty))
                    {
                        if (oShipVendorAddress != null)
                            m_oClientToPKVendorData.ClientAddressToPKVendorClientAddresses.Remove(oShipVendorAddress);
                        dgvShipAddresses.Rows[e.RowIndex].Cells[clmnPKShipAddress.Name].Value = string.Empty;
                    }
                    else
                    {
                        // The first assignment for a row creates its link record and copies the
                        // row's own address name into it.
                        if (oShipVendorAddress == null)
                        {
                            oShipVendorAddress = new ClientAddressToPKVendorClientAddress();
                            oShipVendorAddress.ShipAddressID = gShipAddressID;
                            oShipVendorAddress.ShipAddressName = Convert.ToString(dgvShipAddresses.Rows[e.RowIndex].Cells[clmnShipAddress.Name].Value);
                            m_oClientToPKVendorData.ClientAddressToPKVendorClientAddresses.Add(oShipVendorAddress);
                        }
                        oShipVendorAddress.PKVendorShipAddressID = frmAddresses.SelectedAddress.Key;
                        oShipVendorAddress.PKVendorShipAddressName = frmAddresses.SelectedAddress.Value;
                        dgvShipAddresses.Rows[e.RowIndex].Cells[clmnPKShipAddress.Name].Value = oShipVendorAddress.PKVendorShipAddressName;
                    }

                    // Both outcomes mark the control dirty, even when the chosen address is the
                    // one already linked.
                    m_bDirty = true;
                }
            }
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Must run before LoadClientData, which uses m_oRDA and the vendor dictionary.
        /// </summary>
        public void Initialize(clsApplicationConfiguration oConfigObject, ARemoteDataAccessSQL oRDA, Icon oIcon)
        {
            m_ConfigObject = oConfigObject;
            m_oRDA = oRDA;
            m_oIcon = oIcon;
            this.PopulatePKVendors();
        }

        public void LoadClientData(Guid ClientID)
        {
            m_gClientID = ClientID;
            // Each client starts clean; the previous link list is replaced, so edits not saved by
            // SavePKVendors are dropped.
            m_bDirty = false;
            m_dicPKVendorShipAddresses = new Dictionary<Guid, string>();
            
            m_oClientToPKVendorDataList = m_oRDA.GetClientToPKVendorClientData(m_gClientID);

            this.RefreshClientData();
        }

        public void RefreshClientData()
        {
            this.LoadShipAddresses();

            if (lstPKVendors.Items != null && lstPKVendors.Items.Count > 0)
            {
                if (lstPKVendors.SelectedItem == null)
                {
                    // Setting the index raises SelectedIndexChanged, which loads that vendor's
                    // record.
                    lstPKVendors.SelectedIndex = 0;
                }
                else
                {
                    // The selection has not changed, so no event would fire; the handler is called
                    // directly to reload the record from the new client's list.
                    this.lstPKVendors_SelectedIndexChanged(null, new EventArgs());
                }
            }

            // Collects the ship address ID of every grid row and passes them to the current
            // record's Clear.
            List<Guid> oShipAddressIDs = new List<Guid>();
            foreach (DataGridViewRow oRow in dgvShipAddresses.Rows)
            {
                oShipAddressIDs.Add((Guid)oRow.Tag);
            }
            if (m_oClientToPKVendorData != null && m_oClientToPKVendorData.ClientAddressToPKVendorClientAddresses != null)
                m_oClientToPKVendorData.ClientAddressToPKVendorClientAddresses.Clear(oShipAddressIDs);
        }

        /// <summary>
        /// Sends the whole link list in one call, covering every vendor edited since
        /// LoadClientData.
        /// </summary>
        public void SavePKVendors()
        {
            if (m_bDirty)
            {
                m_oRDA.SaveClientToPKVendorClientDataList(m_oClientToPKVendorDataList);
            }
        }

        #endregion

        #region Private Methods

        private void PopulatePKVendors()
        {
            // Clears and rebuilds the list and the dictionary together so their positions stay
            // aligned.
            m_oPKVendors = m_oRDA.GetActivePKVendors(true);
            lstPKVendors.Items.Clear();
            m_dicPKVendors = new Dictionary<int, PKVendor>();
            foreach (PKVendor oPKVendor in m_oPKVendors)
            {
                lstPKVendors.Items.Add(oPKVendor.BackendName);
                // The new item's index is Items.Count - 1, which becomes its dictionary key.
                m_dicPKVendors.Add(lstPKVendors.Items.Count - 1, oPKVendor);
            }
        }

        private void PopulatePKVendorShipAddresses()
        {
            // With no record or mapping list there is nothing to show, and vendor cells stay as
            // they were cleared.
            if (m_oClientToPKVendorData == null || m_oClientToPKVendorData.ClientAddressToPKVendorClientAddresses == null)
                return;

            Guid gShipAddressID;
            ClientAddressToPKVendorClientAddress oShipAddressXRef;
            foreach (DataGridViewRow row in dgvShipAddresses.Rows)
            {
                // Every row's Tag must be a Guid, which LoadShipAddresses guarantees.
                gShipAddressID = (Guid)row.Tag;
                oShipAddressXRef = m_oClientToPKVendorData.ClientAddressToPKVendorClientAddresses.GetByShipAddress(gShipAddressID);
                if (oShipAddressXRef != null)
                {
                    row.Cells[clmnPKShipAddress.Index].Value = oShipAddressXRef.PKVendorShipAddressName;
                }
            }
        }

        private void LoadShipAddresses()
        {
            // Reads the first table of the returned DataSet; each row needs an "ID" Guid, and its
            // "Name" may be null.
            DataSet oAddressSet = m_oRDA.GetClientAddressList(m_gClientID);
            dgvShipAddresses.Rows.Clear();
            DataGridViewRow oRow;
            Guid gShipToAddressID;
            int iRow;
            foreach (DataRow oRecord in oAddressSet.Tables[0].Rows)
            {
                // Cells 0 and 2 are the ship address column and the search button column, in the
                // order the columns are added to the grid.
                iRow = dgvShipAddresses.Rows.Add();
                oRow = dgvShipAddresses.Rows[iRow];
                gShipToAddressID = (Guid)oRecord["ID"];
                oRow.Tag = gShipToAddressID;
                if (!oRecord.IsNull("Name"))
                {
                    oRow.Cells[0].Value = (String)oRecord["Name"];
                }
                oRow.Cells[2].Value = "...";
                oRow.Cells[2].ToolTipText = "Select PK Vendor ship address";
            }
        }

        private void BuildPKVendorShipAddresses()
        {
            // Runs before the early return, so the vendor column is blank whenever no vendor data
            // is available.
            ClearPKVendorShipAddressesFromDGV();

            if (m_oPKVendorRDA == null || m_oClientToPKVendorData == null)
                return;

            // On early return the previous dictionary is kept; otherwise it is rebuilt from
            // scratch.
            m_dicPKVendorShipAddresses = new Dictionary<Guid, string>();
            m_dicPKVendorShipAddresses.Add(Guid.Empty, "*** No Assignment ***");

            Guid gShipAddressID;
            string sShipAddressName;

            // Queries the vendor-side client's addresses; when no vendor client has been chosen,
            // this ID is Guid.Empty.
            DataSet oShipAddress = m_oPKVendorRDA.GetClientAddressList(m_oClientToPKVendorData.PKVendorClientID);
            foreach (DataRow row in oShipAddress.Tables[0].Rows)
            {
                gShipAddressID = (Guid)row["ID"];
                sShipAddressName = !row.IsNull("Name") ? (string)row["Name"] : string.Empty;
                // Dictionary.Add throws on a repeated ID, including an address ID equal to
                // Guid.Empty.
                m_dicPKVendorShipAddresses.Add(gShipAddressID, sShipAddressName);
            }
        }

        private void ClearPKVendorShipAddressesFromDGV()
        {
            foreach (DataGridViewRow row in dgvShipAddresses.Rows)
            {
                row.Cells[clmnPKShipAddress.Index].Value = string.Empty;
            }
        }

        #endregion

        #region Component Designer generated code

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.SplitContainer splitContainer1;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox tbxClient;
        private System.Windows.Forms.GroupBox grpShipAddresses;
        private System.Windows.Forms.Button btnFindVendor;
        private System.Windows.Forms.DataGridView dgvShipAddresses;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private System.Windows.Forms.ListBox lstPKVendors;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmnShipAddress;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmnPKShipAddress;
        private System.Windows.Forms.DataGridViewButtonColumn clmnSearch;

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ClientPKVendors));
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.lstPKVendors = new System.Windows.Forms.ListBox();
            this.label1 = new System.Windows.Forms.Label();
            this.btnFindVendor = new System.Windows.Forms.Button();
            this.grpShipAddresses = new System.Windows.Forms.GroupBox();
            this.dgvShipAddresses = new System.Windows.Forms.DataGridView();
            this.clmnShipAddress = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmnPKShipAddress = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmnSearch = new System.Windows.Forms.DataGridViewButtonColumn();
            this.tbxClient = new System.Windows.Forms.TextBox();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.grpShipAddresses.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvShipAddresses)).BeginInit();
            this.SuspendLayout();

            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.Name = "splitContainer1";
            this.splitContainer1.Panel1.Controls.Add(this.lstPKVendors);
            this.splitContainer1.Panel2.Controls.Add(this.label1);
            this.splitContainer1.Panel2.Controls.Add(this.btnFindVendor);
            this.splitContainer1.Panel2.Controls.Add(this.grpShipAddresses);
            this.splitContainer1.Panel2.Controls.Add(this.tbxClient);
            this.splitContainer1.TabStop = false;

            resources.ApplyResources(this.lstPKVendors, "lstPKVendors");
            this.lstPKVendors.FormattingEnabled = true;
            this.lstPKVendors.Name = "lstPKVendors";
            this.lstPKVendors.SelectedIndexChanged += new System.EventHandler(this.lstPKVendors_SelectedIndexChanged);

            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";

            resources.ApplyResources(this.btnFindVendor, "btnFindVendor");
            this.btnFindVendor.Name = "btnFindVendor";
            this.btnFindVendor.UseVisualStyleBackColor = true;
            this.btnFindVendor.Click += new System.EventHandler(this.btnFindVendor_Click);

            resources.ApplyResources(this.grpShipAddresses, "grpShipAddresses");
            this.grpShipAddresses.Controls.Add(this.dgvShipAddresses);
            this.grpShipAddresses.Name = "grpShipAddresses";
            this.grpShipAddresses.TabStop = false;

            this.dgvShipAddresses.AllowUserToAddRows = false;
            this.dgvShipAddresses.AllowUserToDeleteRows = false;
            this.dgvShipAddresses.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvShipAddresses.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvShipAddresses.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.clmnShipAddress,
            this.clmnPKShipAddress,
            this.clmnSearch});
            resources.ApplyResources(this.dgvShipAddresses, "dgvShipAddresses");
            this.dgvShipAddresses.Name = "dgvShipAddresses";
            this.dgvShipAddresses.ReadOnly = true;
            this.dgvShipAddresses.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvShipAddresses_CellClick);

            this.clmnShipAddress.FillWeight = 114.0544F;
            resources.ApplyResources(this.clmnShipAddress, "clmnShipAddress");
            this.clmnShipAddress.Name = "clmnShipAddress";
            this.clmnShipAddress.ReadOnly = true;

            this.clmnPKShipAddress.FillWeight = 114.0544F;
            resources.ApplyResources(this.clmnPKShipAddress, "clmnPKShipAddress");
            this.clmnPKShipAddress.Name = "clmnPKShipAddress";
            this.clmnPKShipAddress.ReadOnly = true;

            this.clmnSearch.FillWeight = 15F;
            resources.ApplyResources(this.clmnSearch, "clmnSearch");
            this.clmnSearch.Name = "clmnSearch";
            this.clmnSearch.ReadOnly = true;
            this.clmnSearch.Text = "...";

            resources.ApplyResources(this.tbxClient, "tbxClient");
            this.tbxClient.Name = "tbxClient";
            this.tbxClient.ReadOnly = true;
            this.tbxClient.TabStop = false;

            this.dataGridViewTextBoxColumn1.FillWeight = 119.5432F;
            resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            this.dataGridViewTextBoxColumn1.ReadOnly = true;

            this.dataGridViewTextBoxColumn2.FillWeight = 119.5432F;
            resources.ApplyResources(this.dataGridViewTextBoxColumn2, "dataGridViewTextBoxColumn2");
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            this.dataGridViewTextBoxColumn2.ReadOnly = true;

            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitContainer1);
            this.Name = "ClientPKVendors";
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.Panel2.PerformLayout();
            this.splitContainer1.ResumeLayout(false);
            this.grpShipAddresses.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvShipAddresses)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
