/*
 * Shows which brands a chosen client is assigned to or associated with, read-only. The client is
 * picked either from a sorted dropdown of active clients or from the client-grouping hierarchy
 * control. The constructor fills the dropdown behind a placeholder string at index 0, then
 * LoadBrands fills the checklist once with the brands the current user may assign. Later
 * selections never add or remove checklist items; they only change check states. Each selection
 * path first clears the checklist, then marks assigned brands Checked and associated-only brands
 * Indeterminate, while the two radio buttons decide which picker is enabled.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using TenTec.Windows.iGridLib;
using System.Data;
using ZALDETIA.ApplicationObject;
using ZALDETIA.AdministrativeUI.AdministrativeUIresources;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;

namespace ZALDETIA.AdministrativeUI
{
    public class BrandFilteringByClientView : System.Windows.Forms.Form
    {
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        /// <summary>
        /// Supplies the configuration, the current user and the remote data access used for every
        /// lookup on this form.
        /// </summary>
        private clsApplicationObject m_oAppObject;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.RadioButton rdbClientTree;
        private System.Windows.Forms.RadioButton rdbClientDropdown;
        private System.Windows.Forms.ComboBox cboClients;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1Col0CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGrid1Col0ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1Col1CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGrid1Col1ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1Col2CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGrid1Col2ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1Col3CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGrid1Col3ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1Col4CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGrid1Col4ColHdrStyle;
        private CtrlClientGroupingHierarchy ctrlCGHierarchy;
        private System.Windows.Forms.CheckedListBox clbBrands;
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.SplitContainer spcClientView;

        public BrandFilteringByClientView(clsApplicationObject appObject, Icon icon)
        {
            this.InitializeComponent();

            #region Help Provider
            // Set up help provider and its properties
            this.hpHelpProvider = new HelpProvider();
            // With the help button and the provider set up, a help request on the form opens
            // HELP_FILE_TOPIC in HELP_FILE_NAME as a topic.
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
            #endregion Help Provider

            this.m_oAppObject = appObject;
            this.Icon = icon;

            // The configured client noun is title-cased for the window caption and lowercased
            // inside the radio button and placeholder texts.
            this.Text = string.Format(Strings.BrandFilteringByClientClientView, this.m_oAppObject.AppConfig.SystemNameClientSingular.ToTitleCase());
            this.rdbClientDropdown.Text = string.Format(Strings.SelectClientFromDropdown, this.m_oAppObject.AppConfig.SystemNameClientSingular.ToLower());
            this.rdbClientTree.Text = string.Format(Strings.SelectClientFromTree, this.m_oAppObject.AppConfig.SystemNameClientSingular.ToLower());

            //clients from the dropdown
            this.cboClients.Items.Add(String.Format(Strings.SelectAClient, this.m_oAppObject.AppConfig.SystemNameClientSingular.ToLower()));
            // The dropdown asks only for active clients, while the designer sets the hierarchy
            // control to ClientFilter.ShowAll, so the two pickers need not list the same clients.
            DataSet dsClients = this.m_oAppObject.RemoteDataAccessSQL.GetAllClients(true, ClientFilter.ShowActive);
            ClientsList clientslist = new ClientsList();

            // A null result, or one with no tables, leaves only the placeholder in the dropdown.
            if (dsClients != null && dsClients.Tables.Count > 0)
            {
                foreach (DataRow dr in dsClients.Tables[0].Rows)
                {
                    // Rows whose ClientName is DBNull are skipped; the other columns are read with
                    // ToString as they stand.
                    if (dr["ClientName"] != DBNull.Value)
                    {
                        Clients cl = new Clients();
                        cl.ClientID = (Guid)dr["ClientID"];
                        cl.ClientName = dr["ClientName"].ToString();
                        cl.IntegrationID = dr["IntegrationID"].ToString();
                        cl.IntegrationID2 = dr["IntegrationID2"].ToString();
                        clientslist.Add(cl);
                    }
                }
            }

            clientslist.SortByName();
            foreach (Clients client in clientslist)
            {
                this.cboClients.Items.Add(client);
            }

            this.cboClients.ValueMember = "ClientNameIntegrationID";
            this.ctrlCGHierarchy.Initialize(appObject, false, false, false, false, false, false, false);
            // The grid starts disabled by hand because the designer checks the dropdown radio
            // before attaching its CheckedChanged handler, so rdbClientDropdown_CheckedChanged
            // never runs for that first state.
            this.ctrlCGHierarchy.SetGridEnabled(false);
            this.ctrlCGHierarchy.iGridMembership.SelectionChanged += new System.EventHandler(this.SelectionChanged);
            this.LoadBrands();
            // Selecting the placeholder raises cboClients_SelectedIndexChanged, which only clears
            // the checklist because the item is a string, not a Clients.
            this.cboClients.SelectedItem = this.cboClients.Items[0];
            // Minimum pane sizes in pixels: the hierarchy pane keeps at least 335 and the brand
            // list at least 160 when the splitter moves.
            this.spcClientView.Panel1MinSize = 335;
            this.spcClientView.Panel2MinSize = 160;
        }

        // Load the brands allowed by system security
        private void LoadBrands()
        {
            // Check systems security to ensure this user is allowed to set up a brand for a client.
            bool bCanAssignAllBrands = this.m_oAppObject.User.ValidateSecurity("CanAssignAllBrands");

            // Get the list of brands the user can assign.
            CommonLibrary.Brands.CPBrandList oCPBrandList = this.m_oAppObject.RemoteDataAccessSQL.GetCPBrands(true);
            // A user holding CanAssignAllBrands sees every brand. Otherwise a null list is also
            // taken as no restriction, and a non-null list keeps only the IDs it holds; for
            // example, allowed {2, 5} over brands {1, 2, 5} lists 2 and 5.
            List<int> iBrandsAllowedByUser = this.m_oAppObject.RemoteDataAccessSQL.GetBrandsAllowed(m_oAppObject.AppConfig.BrandFilter, this.m_oAppObject.User.UserID, null, true);

            // Sorting before adding fixes the checklist order by display name, even though each
            // item shows its ToString text.
            oCPBrandList.SortByDisplayName();
            foreach (CommonLibrary.Brands.CPBrand oBrand in oCPBrandList)
            {
                // Include the brand only if the user has access to all brands or if the brand is one that the user has permissions to see.
                if (bCanAssignAllBrands || (iBrandsAllowedByUser == null || iBrandsAllowedByUser.Contains(oBrand.BrandID)))
                {
                    //Since the CPBrand ToString is overwritten to write the Abbreviation of the brand object,
                    //we can direty set it to the checklistbox's item
                    this.clbBrands.Items.Add(oBrand);
                }
            }
        }

        /// <summary>
        /// Sets every item to Unchecked, Indeterminate ones included; BeginUpdate and EndUpdate
        /// hold back repainting until all items are reset.
        /// </summary>
        private void ClearBrandChecklist()
        {
            this.clbBrands.BeginUpdate();
            for (int i = 0; i < this.clbBrands.Items.Count; i++)
            {
                this.clbBrands.SetItemChecked(i, false);
            }
            this.clbBrands.EndUpdate();
        }

        private void cboClients_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Clearing first means a placeholder selection, or a change from one client to
            // another, never keeps the previous client's marks.
            ClearBrandChecklist();
            if (this.cboClients.SelectedItem != null && this.cboClients.SelectedItem is Clients)
            {
                //get the first field and see if that object is a string, if yes, it is "select a client..."
                //that item#0 needs to be removed
                if (this.cboClients.Items[0] is string)
                {
                    // Removing the placeholder shifts each client down one index;
                    // rdbClientTree_CheckedChanged inserts it again.
                    this.cboClients.Items.RemoveAt(0);
                }
                Clients selectedClient = (Clients)this.cboClients.SelectedItem;
                // Both brand lists are keyed by the user ID looked up from the client's
                // IntegrationID together with the client ID.
                Guid clientUserID = this.m_oAppObject.RemoteDataAccessSQL.GetUserID(selectedClient.IntegrationID);


                List<int> iBrandsAllowedByClient = this.m_oAppObject.RemoteDataAccessSQL.GetBrandsAllowed(BrandFilterType.ClientAssigned, clientUserID, selectedClient.ClientID, true);
                List<int> iBrandsAssociatedToClient = this.m_oAppObject.RemoteDataAccessSQL.GetBrandsAllowed(BrandFilterType.ClientAssociated, clientUserID, selectedClient.ClientID, true);

                this.clbBrands.BeginUpdate();
                for (int i = 0; i < this.clbBrands.Items.Count; i++)
                {
                    CommonLibrary.Brands.CPBrand oCPB = (CommonLibrary.Brands.CPBrand)this.clbBrands.Items[i];
                    // A null assigned list means no restriction, so every brand is checked. The
                    // else branch makes Checked win for a brand that is both assigned and
                    // associated; for example, assigned {3} and associated {3, 7} give 3 Checked
                    // and 7 Indeterminate.
                    if (iBrandsAllowedByClient == null || iBrandsAllowedByClient.Contains(oCPB.BrandID))
                    {
                        this.clbBrands.SetItemChecked(i, true);
                    }
                    else if (iBrandsAssociatedToClient != null && iBrandsAssociatedToClient.Contains(oCPB.BrandID))
                    {
                        this.clbBrands.SetItemCheckState(i, CheckState.Indeterminate);
                    }
                }
                this.clbBrands.EndUpdate();
            }
        }

        private void SelectionChanged(object sender, EventArgs e)
        {
            // The selected ID is nullable. Guid.Empty leaves the checklist untouched, while null
            // passes this test (null is not equal to Guid.Empty) and then only clears it.
            if (this.ctrlCGHierarchy.CellSelectionModeSelectedID != System.Guid.Empty)
            {
                this.ClearBrandChecklist();
                if (this.ctrlCGHierarchy.CellSelectionModeSelectedID.HasValue == true)
                {
                    // Each pair holds a brand ID and the state to show. A client row and a
                    // grouping row fill the list differently, and any other row type leaves it
                    // empty, so the checklist stays cleared.
                    List<KeyValuePair<int, CheckState>> brandStates = new List<KeyValuePair<int, CheckState>>();
                    if (this.ctrlCGHierarchy.CellSelectionModeSelectedType.Name == "Clients")
                    {
                        //do a pull to see the brands for this client
                        Clients selectedClient = this.m_oAppObject.RemoteDataAccessSQL.GetClientBasicInfo(this.ctrlCGHierarchy.CellSelectionModeSelectedID.Value); 
                        Guid clientUserID = this.m_oAppObject.RemoteDataAccessSQL.GetUserID(selectedClient.IntegrationID);

                        List<int> iBrandsAllowedByClient = this.m_oAppObject.RemoteDataAccessSQL.GetBrandsAllowed(BrandFilterType.ClientAssigned, clientUserID, selectedClient.ClientID, true);
                        List<int> iBrandsAssociatedToClient = this.m_oAppObject.RemoteDataAccessSQL.GetBrandsAllowed(BrandFilterType.ClientAssociated, clientUserID, selectedClient.ClientID, true);

                        // A null assigned list means no restriction, so every listed brand is checked.
                        if (iBrandsAllowedByClient == null)
                        {
                            // Expanding null into the IDs of all listed brands lets the associated
                            // loop below skip every one of them, so nothing shows Indeterminate in
                            // the unrestricted case.
                            iBrandsAllowedByClient = new List<int>();
                            foreach (CommonLibrary.Brands.CPBrand oCPB in this.clbBrands.Items)
                            {
                                iBrandsAllowedByClient.Add(oCPB.BrandID);
                            }
                        }

                        foreach (int i in iBrandsAllowedByClient)
                        {
                            brandStates.Add(new KeyValuePair<int, CheckState>(i, CheckState.Checked));
                        }

                        if (iBrandsAssociatedToClient != null)
                        {
                        foreach (int i in iBrandsAssociatedToClient)
                        {
                            // Associated brands already in the assigned list are skipped, keeping
                            // the same Checked-over-Indeterminate rule as the dropdown path.
                            if (iBrandsAllowedByClient.Contains(i) == false)
                            {
                                brandStates.Add(new KeyValuePair<int, CheckState>(i, CheckState.Indeterminate)); 
                            }
                        }
                        }
                    }
                    else if (this.ctrlCGHierarchy.CellSelectionModeSelectedType.Name == "ClientGroupingForAdmin")
                    {
                        // For a grouping row the server supplies the brand IDs and their states
                        // directly.
                        brandStates = this.m_oAppObject.RemoteDataAccessSQL.GetBrandsAllowedForClientGrouping(this.ctrlCGHierarchy.CellSelectionModeSelectedID.Value);
                    }

                    this.clbBrands.BeginUpdate();
                    // Each pair is matched against every checklist item by BrandID. IDs with no
                    // item, such as brands LoadBrands filtered out for this user, are ignored, and
                    // if an ID appears twice the later pair's state stands.
                    foreach (KeyValuePair<int, CheckState> kv in brandStates)
                    {
                        for (int i = 0; i < this.clbBrands.Items.Count; i++)
                        {
                            CommonLibrary.Brands.CPBrand oCPB = (CommonLibrary.Brands.CPBrand)this.clbBrands.Items[i];
                            if (kv.Key == oCPB.BrandID)
                            {
                                this.clbBrands.SetItemCheckState(i, kv.Value);
                            }
                        }
                    }
                    this.clbBrands.EndUpdate();
                }
            }
        }

        private void rdbClientTree_CheckedChanged(object sender, EventArgs e)
        {
            if (this.rdbClientTree.Checked)
            {
                ctrlCGHierarchy.SetGridEnabled(true);
                this.cboClients.Enabled = false;
                // If a real client was selected, the placeholder is reinserted and selected, and
                // the SelectedIndexChanged it raises clears the checklist; otherwise the checklist
                // is cleared directly.
                if (this.cboClients.Items.Count > 0 && this.cboClients.Items[0] is Clients)
                {
                    this.cboClients.Items.Insert(0, String.Format(Strings.SelectAClient, this.m_oAppObject.AppConfig.SystemNameClientSingular.ToLower()));
                    this.cboClients.SelectedItem = this.cboClients.Items[0];
                }
                else
                    this.ClearBrandChecklist();
            }
        }

        private void rdbClientDropdown_CheckedChanged(object sender, EventArgs e)
        {
            if (this.rdbClientDropdown.Checked)
            {
                // The dropdown still shows the placeholder set when tree mode began, so the
                // checklist stays empty until a client is picked.
                this.ClearBrandChecklist();
                ctrlCGHierarchy.SetGridEnabled(false);
                this.cboClients.Enabled = true;
                ctrlCGHierarchy.SetCheckedOnAllRowsInGrid(false);
            }
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            // btnClose is also the form's CancelButton with DialogResult.Cancel, so Escape closes
            // the form as well as this click.
            this.Close();
        }

        // check if one of the radio buttons has focus
        // If keyup and tree is selected, switch to dropdown
        // If keyup and dropdown is selected do nothing
        // If keydown and dropdown is selected, switch to tree
        // If keydown and tree is selected, do nothing
        private void BrandFilteringByClientView_KeyDown(object sender, KeyEventArgs e)
        {
            if (this.rdbClientDropdown.Focused || this.rdbClientTree.Focused)
            {
                // KeyData includes modifier keys, so Shift+Up or Ctrl+Down falls to the default
                // case and is suppressed too.
                switch(e.KeyData)
                {
                    case Keys.Up:
                        {
                            if (this.rdbClientTree.Checked)
                                this.rdbClientDropdown.Checked = true;
                            else
                                e.SuppressKeyPress = true; // prevent a message sound if user is already on that option
                            break;
                        }
                    case Keys.Down:
                        {
                            if (this.rdbClientDropdown.Checked)
                                this.rdbClientTree.Checked = true;
                            else
                                e.SuppressKeyPress = true; // prevent a message sound if user is already on that option
                            break;
                        }
                    default:
                        {
                            e.SuppressKeyPress = true; //prevent any other key
                            break;
                        }
                }
            }

        }
        private void cboClients_EnabledChanged(object sender, EventArgs e)
        {
            // The combo becomes enabled only on entering dropdown mode, and focus then moves to
            // the dropdown radio button.
            if (this.cboClients.Enabled)
                this.rdbClientDropdown.Focus();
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
        /// cboClients is a DropDownList with SuggestAppend over its list items, so typing jumps to
        /// a matching client but cannot enter free text. clbBrands uses SelectionMode.None, so its
        /// items cannot be selected and their check states come from this form's code.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BrandFilteringByClientView));
            this.iGrid1Col0CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGrid1Col0ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGrid1Col1CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGrid1Col1ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGrid1Col2CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGrid1Col2ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGrid1Col3CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGrid1Col3ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGrid1Col4CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGrid1Col4ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.panel1 = new System.Windows.Forms.Panel();
            this.ctrlCGHierarchy = new CtrlClientGroupingHierarchy();
            this.panel2 = new System.Windows.Forms.Panel();
            this.cboClients = new System.Windows.Forms.ComboBox();
            this.rdbClientTree = new System.Windows.Forms.RadioButton();
            this.rdbClientDropdown = new System.Windows.Forms.RadioButton();
            this.clbBrands = new System.Windows.Forms.CheckedListBox();
            this.btnClose = new System.Windows.Forms.Button();
            this.panel4 = new System.Windows.Forms.Panel();
            this.spcClientView = new System.Windows.Forms.SplitContainer();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.panel4.SuspendLayout();
            this.spcClientView.Panel1.SuspendLayout();
            this.spcClientView.Panel2.SuspendLayout();
            this.spcClientView.SuspendLayout();
            this.SuspendLayout();
            resources.ApplyResources(this.iGrid1Col0CellStyle, "iGrid1Col0CellStyle");
            resources.ApplyResources(this.iGrid1Col0ColHdrStyle, "iGrid1Col0ColHdrStyle");
            resources.ApplyResources(this.iGrid1Col1CellStyle, "iGrid1Col1CellStyle");
            resources.ApplyResources(this.iGrid1Col1ColHdrStyle, "iGrid1Col1ColHdrStyle");
            resources.ApplyResources(this.iGrid1Col2CellStyle, "iGrid1Col2CellStyle");
            resources.ApplyResources(this.iGrid1Col2ColHdrStyle, "iGrid1Col2ColHdrStyle");
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.ctrlCGHierarchy);
            this.panel1.Controls.Add(this.panel2);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // ctrlCGHierarchy
            // 
            this.ctrlCGHierarchy.ClientFilter = ClientFilter.ShowAll;
            resources.ApplyResources(this.ctrlCGHierarchy, "ctrlCGHierarchy");
            this.ctrlCGHierarchy.Name = "ctrlCGHierarchy";
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.cboClients);
            this.panel2.Controls.Add(this.rdbClientTree);
            this.panel2.Controls.Add(this.rdbClientDropdown);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // cboClients
            // 
            this.cboClients.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.cboClients.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.cboClients.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboClients.FormattingEnabled = true;
            resources.ApplyResources(this.cboClients, "cboClients");
            this.cboClients.Name = "cboClients";
            this.cboClients.EnabledChanged += new System.EventHandler(this.cboClients_EnabledChanged);
            this.cboClients.SelectedIndexChanged += new System.EventHandler(this.cboClients_SelectedIndexChanged);
            // 
            // rdbClientTree
            // 
            resources.ApplyResources(this.rdbClientTree, "rdbClientTree");
            this.rdbClientTree.Name = "rdbClientTree";
            this.rdbClientTree.TabStop = true;
            this.rdbClientTree.UseVisualStyleBackColor = true;
            this.rdbClientTree.CheckedChanged += new System.EventHandler(this.rdbClientTree_CheckedChanged);
            // 
            // rdbClientDropdown
            // 
            resources.ApplyResources(this.rdbClientDropdown, "rdbClientDropdown");
            this.rdbClientDropdown.Checked = true;
            this.rdbClientDropdown.Name = "rdbClientDropdown";
            this.rdbClientDropdown.TabStop = true;
            this.rdbClientDropdown.UseVisualStyleBackColor = true;
            this.rdbClientDropdown.CheckedChanged += new System.EventHandler(this.rdbClientDropdown_CheckedChanged);
            // 
            // clbBrands
            // 
            resources.ApplyResources(this.clbBrands, "clbBrands");
            this.clbBrands.FormattingEnabled = true;
            this.clbBrands.Name = "clbBrands";
            this.clbBrands.SelectionMode = System.Windows.Forms.SelectionMode.None;
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Name = "btnClose";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // panel4
            // 
            this.panel4.Controls.Add(this.btnClose);
            resources.ApplyResources(this.panel4, "panel4");
            this.panel4.Name = "panel4";
            // 
            // spcClientView
            // 
            resources.ApplyResources(this.spcClientView, "spcClientView");
            this.spcClientView.Name = "spcClientView";
            // 
            // spcClientView.Panel1
            // 
            this.spcClientView.Panel1.Controls.Add(this.panel1);
            // 
            // spcClientView.Panel2
            // 
            this.spcClientView.Panel2.Controls.Add(this.clbBrands);
            // 
            // BrandFilteringByClientView
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.Controls.Add(this.spcClientView);
            this.Controls.Add(this.panel4);
            this.Name = "BrandFilteringByClientView";
            this.ShowInTaskbar = false;
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.BrandFilteringByClientView_KeyDown);
            this.panel1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.panel4.ResumeLayout(false);
            this.spcClientView.Panel1.ResumeLayout(false);
            this.spcClientView.Panel2.ResumeLayout(false);
            this.spcClientView.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
