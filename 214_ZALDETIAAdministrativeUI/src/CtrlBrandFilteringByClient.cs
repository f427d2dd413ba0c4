/*
 * Provides a WinForms control for choosing a brand and ticking which clients and client groupings
 * it is assigned to, then saving those assignments. Brands are loaded into a combo box filtered by
 * the user's permissions. Picking a brand reads its saved assignments into the embedded hierarchy
 * grid and marks out-of-sync clients as indeterminate. Before a brand switch, opening the client
 * view, or closing, Continue offers to save unsaved grid changes and can stop the action. The
 * grid's dirty flag, the current-brand fields and whether Save is enabled together decide whether
 * that prompt appears.
 */
using ZALDETIA.AdministrativeUI.AdministrativeUIresources;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.IDataAccess;
using ZALDETIA.User;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace ZALDETIA.AdministrativeUI
{
    public class CtrlBrandFilteringByClient : UserControl
    {
        /// <summary>
        /// Chooses the title of the unsaved-changes prompt through GetDialogBoxTitle;
        /// CMTChangeTabsOrFormClosing has no case there, and the tab or host-form path passes its
        /// own title through HandleCMTTabDeselectingOrFormClosingEvents instead.
        /// </summary>
        public enum Action
        {
            Closing = 0,
            ChangingBrands = 1,
            ClientView = 2,
            CMTChangeTabsOrFormClosing = 3,
        }

        /// <summary>
        /// Holds the configuration, remote data access and user that every load and save goes
        /// through; it is either built by the first constructor or handed in by the second.
        /// </summary>
        private clsApplicationObject m_oAppObject;

        /// <summary>
        /// This is set in the InitData() method
        /// </summary>
        private bool m_bReadOnly;

        private Icon m_oIcon;

        private IContainer components;
        private CtrlClientGroupingHierarchy ctrlCGHierarchy;
        private ToolStrip tstControls;
        private ToolStripLabel toolStripLabel1;
        private ToolStripComboBox cboBrands;
        private ToolStripButton btnClientView;
        private Button btnSaveBrand;
        private Button btnCancel;

        /// <summary>
        /// On first read with nothing set, falls back to the parent form's icon, so the control
        /// must already be placed on a form by then; the first constructor never sets it.
        /// </summary>
        private Icon Icon
        {
            get
            {
                if (m_oIcon == null)
                {
                    m_oIcon = this.ParentForm.Icon;
                }
                return m_oIcon;
            }
            set
            {
                m_oIcon = value;
            }
        }

        /// <summary>
        /// int.MinValue means no brand has been loaded yet; Continue only prompts once the ID is
        /// above it, and the index lets a cancelled switch restore the previous combo selection.
        /// </summary>
        private int m_iCurrentBrandID = int.MinValue;
        private int m_iCurrentBrandIndex = int.MinValue;
        private string m_sCurrentBrandName = String.Empty;

        /// <summary>
        /// Builds its own application object from the parts, then hides Cancel and moves Save into
        /// its place, so this variant has no close button.
        /// </summary>
        public CtrlBrandFilteringByClient(clsApplicationConfiguration appConfig, ARemoteDataAccessSQL remoteDataAccessSQL, clsUser user)
        {
            InitializeComponent();

            m_oAppObject = new clsApplicationObject(skipInitialization: false);
            m_oAppObject.AppConfig = appConfig;
            m_oAppObject.RemoteDataAccessSQL = remoteDataAccessSQL;
            m_oAppObject.User = user;

            InitData();
            btnCancel.Visible = false;
            btnSaveBrand.Location = btnCancel.Location;
        }

        public CtrlBrandFilteringByClient(clsApplicationObject appObject, Icon icon)
        {
            InitializeComponent();
            m_oAppObject = appObject;
            Icon = icon;
            InitData();
        }

        /// <summary>
        /// Order matters: the grid is set up and disabled before brands load, and selecting item 0
        /// raises SelectedIndexChanged on the placeholder string, which keeps the grid and Save
        /// disabled until a real brand is chosen.
        /// </summary>
        private void InitData()
        {
            ctrlCGHierarchy.Initialize(m_oAppObject,
                allClients: false,
                showCustomGroups: false,
                showEditClientBtn: false,
                showApplyAllStoresChkbx: false,
                showSelectAll: true,
                showHideUncheckedChkbx: true,
                showAssignmentColumn: true);

            btnClientView.Text = String.Format(Strings.ClientView, m_oAppObject.AppConfig.SystemNameClientSingular.ToTitleCase());
            this.Text = String.Format(Strings.BrandFilteringByClient, m_oAppObject.AppConfig.SystemNameClientSingular.ToTitleCase());

            ctrlCGHierarchy.SetGridEnabled(false);
            // Users without ManageBrandFilteringByClient get a read-only grid, and the brand
            // handler keeps Save disabled for them, which also means Continue never prompts them.
            m_bReadOnly = !m_oAppObject.User.ValidateSecurity("ManageBrandFilteringByClient");
            ctrlCGHierarchy.SetGridReadonly(m_bReadOnly);
            LoadBrands();
            this.cboBrands.SelectedItem = this.cboBrands.Items[0];
            btnSaveBrand.Enabled = false;
        }

        /// <summary>
        /// A brand is listed if the user has CanAssignAllBrands, if the allowed list comes back
        /// null, or if its ID is in that list; brands are added after the placeholder in
        /// display-name order.
        /// </summary>
        private void LoadBrands()
        {
            bool user_can_access_all_brands = m_oAppObject.User.ValidateSecurity("CanAssignAllBrands");
            CPBrandList myBrandsList = m_oAppObject.RemoteDataAccessSQL.GetCPBrands(true);
            var allowedBrandIDs = m_oAppObject.RemoteDataAccessSQL.GetBrandsAllowed(m_oAppObject.AppConfig.BrandFilter, m_oAppObject.User.UserID, null, true);
            myBrandsList.SortByDisplayName();
            foreach (CPBrand brand in myBrandsList)
            {
                if (user_can_access_all_brands || allowedBrandIDs == null || allowedBrandIDs.Contains(brand.BrandID))
                    cboBrands.Items.Add(brand);
            }
        }

        private bool Continue(Action actionForTitle)
        {
            string titleForDialogBox = GetDialogBoxTitle(actionForTitle);
            bool cont = Continue(titleForDialogBox);
            return cont;
        }

        /// <summary>
        /// Returns true when the caller may go ahead. It prompts only when Save is enabled, a brand
        /// is loaded and the grid is dirty. Yes saves first, No discards, and Cancel (or closing
        /// the box) returns false.
        /// </summary>
        private bool Continue(string titleForDialogBox)
        {
            PreConditionHelper.ArgumentIfNullOrEmpty(titleForDialogBox, "titleForDialogBox");

            bool cont = true;
            if (btnSaveBrand.Enabled && m_iCurrentBrandID > int.MinValue && ctrlCGHierarchy.IsDirty())
            {
                string msg = String.Format(Strings.ChangingBrandAssignments, this.m_sCurrentBrandName);
                switch (MessageBox.Show(this, msg, titleForDialogBox, MessageBoxButtons.YesNoCancel))
                {
                    case DialogResult.No:
                        // allow them to discard current brand, and switch to the new one.
                        break;
                    case DialogResult.Yes:
                        Save();
                        break;
                    case DialogResult.Cancel:
                        // return control to the user
                        cont = false; // the return value now indicates that the user is still working with this control.
                        break;
                }
            }
            return cont;
        }

        /// <summary>
        /// Action values without a case leave the title empty.
        /// </summary>
        private string GetDialogBoxTitle(Action actionForTitle)
        {
            string titleForDialogBox = String.Empty;
            switch (actionForTitle)
            {
                case Action.Closing:
                    titleForDialogBox = Strings.Closing;
                    break;
                case Action.ChangingBrands:
                    titleForDialogBox = Strings.ChangingBrands;
                    break;
                case Action.ClientView:
                    titleForDialogBox = String.Format(Strings.ChangingToClientView, m_oAppObject.AppConfig.SystemNameClientSingular.ToTitleCase());
                    break;
            }
            return titleForDialogBox;
        }

        /// <summary>
        /// Returns quietly unless a CPBrand is selected. Saves for m_iCurrentBrandID, which during
        /// a brand switch is still the brand that was loaded, not the newly selected one.
        /// </summary>
        private void Save()
        {
            if (cboBrands.SelectedItem == null || !(cboBrands.SelectedItem is CPBrand)) return;

            Cursor = Cursors.WaitCursor;

            // Update indeterminate client groupings to be selected, since they are included in the clients' assignments.
            foreach (TenTec.Windows.iGridLib.iGRow gridRow in ctrlCGHierarchy.GetIGridRows())
            {
                if (gridRow.Cells["AS"].Value != null && gridRow.Cells["AS"].Value.Equals(CheckState.Indeterminate))
                {
                    gridRow.Cells["AS"].Value = true;
                }
            }

            ClientGroupingForAdminList cginfoList = new ClientGroupingForAdminList();
            ClientsList clList = new ClientsList();
            ctrlCGHierarchy.GetAssociatedGroupsAndClients(cginfoList, clList);
            var cgIDs = cginfoList.Select(item => item.ClientGroupingID).ToList();
            var clIDs = clList.Select(item => item.ClientID).ToList();

            // Assumes the hierarchy control's selected item is a ClientGroupingHierarchy; its ID
            // is stored with the brand so the same hierarchy is reselected on the next load.
            int iCGIID = ((ZALDETIA.CommonLibrary.ClientGroupingHierarchy)ctrlCGHierarchy.GetHierarchySelectedItem()).ID;
            m_oAppObject.RemoteDataAccessSQL.SaveBrandsToClientsAndClientGroupings(m_iCurrentBrandID, iCGIID, clIDs, cgIDs);

            // Clearing the dirty flag stops the next Continue from prompting for changes that were
            // just saved.
            ctrlCGHierarchy.ResetIsDirty();

            Cursor = Cursors.Default;
        }

        private void cboBrand_SelectedIndexChanged(object sender, EventArgs e)
        {
            // m_iCurrentBrandIndex is initially set to int.MinValue,
            // so that if the useful index gets selected, even automatically
            // in this sub-routine the first time, it gets handled appropriately
            // and processed like if the UI selection caused the processing.
            if (m_iCurrentBrandIndex == cboBrands.SelectedIndex) return;

            if (cboBrands.SelectedItem != null && cboBrands.SelectedItem is CPBrand)
            {
                // Drops the placeholder the first time a real brand is chosen, which shifts every
                // later index down by one; the stored index is read only after this.
                if (cboBrands.Items[0] is string)
                    cboBrands.Items.RemoveAt(0);
                ctrlCGHierarchy.SetGridEnabled(true);
                // Enabled before calling Continue, because Continue checks this button to decide
                // whether to prompt.
                btnSaveBrand.Enabled = !m_bReadOnly;

                // Give the user a chance to save any changes that will be lost if they continue
                if (Continue(Action.ChangingBrands))
                {
                    m_iCurrentBrandID = ((CPBrand)cboBrands.SelectedItem).BrandID;
                    m_iCurrentBrandIndex = cboBrands.SelectedIndex;
                    m_sCurrentBrandName = cboBrands.SelectedItem.ToString();

                    // Clears every tick so the previous brand's assignments don't carry over
                    // before the new ones are applied.
                    ctrlCGHierarchy.SetCheckedOnAllRowsInGrid(false);
                    int? brandNIID = null;
                    ClientsList clList = new ClientsList();
                    ClientsList listClientsOutOfSyncWithGroups = new ClientsList();
                    ClientGroupingForAdminList cginfoList = new ClientGroupingForAdminList();
                    // Fills the brand's assigned clients and groupings and the hierarchy ID it was
                    // saved with; when no hierarchy was saved, the first one is shown.
                    m_oAppObject.RemoteDataAccessSQL.GetBrandsToClientsAndGroupings(m_iCurrentBrandID, ref clList, ref cginfoList, ref brandNIID);
                    // Clearing the current hierarchy and unticking hide-unchecked makes sure all
                    // rows are present before they are marked.
                    ctrlCGHierarchy.CurrentHierarchy = null;
                    ctrlCGHierarchy.chkHideChk.Checked = false;
                    if (brandNIID != null)
                        ctrlCGHierarchy.SetSelectedHierarchy(brandNIID.Value);
                    else
                        ctrlCGHierarchy.SetHierarchyIndex(0);
                    Cursor = Cursors.WaitCursor;
                    //Only report mismatches if preferences are set to sync brand filtering.
                    if(m_oAppObject.AppConfig.SyncBrandFilteringBetweenUserAndClient)
                        listClientsOutOfSyncWithGroups.AddRange(m_oAppObject.RemoteDataAccessSQL.GetClientsNotInSyncWithUsers(m_iCurrentBrandID));
                    foreach (TenTec.Windows.iGridLib.iGRow row in ctrlCGHierarchy.GetIGridRows())
                    {
                        // Skips rows that are already ticked. Clients not assigned but reported
                        // out of sync are shown as indeterminate and made non-editable, while
                        // assigned groupings also go through HandleCellSelection as a checkbox
                        // click.
                        if (row.Cells["AS"].Value == null || !row.Cells["AS"].Value.Equals(true))
                        {
                            if (row.Tag is Clients)
                            {
                                Clients cl = (Clients)row.Tag;
                                if (clList.Contains(cl))
                                {
                                    row.Cells["AS"].Value = true;
                                }
                                else if (listClientsOutOfSyncWithGroups.Contains(cl))
                                {
                                    row.Cells["AS"].TypeFlags = TenTec.Windows.iGridLib.iGCellTypeFlags.NoTextEdit;
                                    row.Cells["AS"].Value = CheckState.Indeterminate;
                                }
                            }
                            else if (row.Tag is ClientGroupingForAdmin)
                            {
                                ClientGroupingForAdmin cgInfo = (ClientGroupingForAdmin)row.Tag;
                                if (cginfoList.Contains(cgInfo))
                                {
                                    ctrlCGHierarchy.HandleCellSelection(row.Index, row.Cells["AS"].ColIndex, TenTec.Windows.iGridLib.iGElemControl.CheckBox);
                                    row.Cells["AS"].Value = true;
                                }
                            }
                        }
                    }
                    // The programmatic marking above must not count as a user edit, or switching
                    // brands would prompt at once.
                    ctrlCGHierarchy.ResetIsDirty();
                    Cursor = Cursors.Default;
                }
                else
                {
                    // Reset to the selected item
                    cboBrands.SelectedIndex = m_iCurrentBrandIndex;
                }
            }
            else
            {
                // The placeholder or no selection: nothing can be edited or saved.
                ctrlCGHierarchy.SetGridEnabled(false);
                btnSaveBrand.Enabled = false;
            }
        }

        private void btnClientView_Click(object sender, EventArgs e)
        {
            // The client view opens modally only after unsaved changes are saved or discarded,
            // using the lazily found icon.
            if (Continue(Action.ClientView))
            {
                Cursor = Cursors.WaitCursor;
                BrandFilteringByClientView oForm = new BrandFilteringByClientView(m_oAppObject, this.Icon);
                Cursor = Cursors.Default;
                oForm.ShowDialog();
            }
        }

        /// <summary>
        /// Reached through the Cancel button; closing the parent form raises FormClosing, where the
        /// host may route to the handler below.
        /// </summary>
        private void btnClose_Click(object sender, EventArgs e)
        {
            this.ParentForm.Close();
        }

        private void btnSaveBrand_Click(object sender, EventArgs e)
        {
            Save();
        }

        /// <summary>
        /// Meant to be attached to the hosting form's FormClosing; choosing Cancel in the prompt
        /// keeps the form open.
        /// </summary>
        public void FormBrandFilteringByClient_FormClosing(object sender, FormClosingEventArgs e)
        {
            // If they want to cancel closing the form
            if (!Continue(Action.Closing))
            {
                e.Cancel = true;
            }
        }

        /// <summary>
        /// The base control handles its own dirty skins and maintains the checkbox values at any time.
        /// This method checks for unsaved brand changes to be handled by the CMT tab.
        /// </summary>
        /// <param name="dialogBoxTitle">Title of warning message, which needs to be something like "Changing Tabs"</param>
        /// <returns>True if the user is ok with losing their changes, if any</returns>
        public bool HandleCMTTabDeselectingOrFormClosingEvents(string dialogBoxTitle)
        {
            PreConditionHelper.ArgumentIfNullOrEmpty(dialogBoxTitle, "dialogBoxTitle");

            return Continue(dialogBoxTitle);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The combo starts with one string item from resources, the placeholder that InitData
        /// selects and the brand handler later removes; layout is suspended while controls are
        /// configured.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(CtrlBrandFilteringByClient));
            this.tstControls = new ToolStrip();
            this.toolStripLabel1 = new ToolStripLabel();
            this.cboBrands = new ToolStripComboBox();
            this.btnClientView = new ToolStripButton();
            this.btnSaveBrand = new Button();
            this.btnCancel = new Button();
            this.ctrlCGHierarchy = new CtrlClientGroupingHierarchy();
            this.tstControls.SuspendLayout();
            this.SuspendLayout();
            // 
            // tstControls
            // 
            this.tstControls.Items.AddRange(new ToolStripItem[] {
                this.toolStripLabel1,
                this.cboBrands,
                this.btnClientView});
            resources.ApplyResources(this.tstControls, "tstControls");
            this.tstControls.Name = "tstControls";
            this.tstControls.TabStop = true;
            // 
            // toolStripLabel1
            // 
            this.toolStripLabel1.Name = "toolStripLabel1";
            resources.ApplyResources(this.toolStripLabel1, "toolStripLabel1");
            // 
            // cboBrands
            // 
            this.cboBrands.AutoCompleteMode = AutoCompleteMode.SuggestAppend;
            this.cboBrands.AutoCompleteSource = AutoCompleteSource.ListItems;
            this.cboBrands.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cboBrands.Items.AddRange(new object[] {
                resources.GetString("cboBrands.Items")});
            this.cboBrands.Name = "cboBrands";
            resources.ApplyResources(this.cboBrands, "cboBrands");
            this.cboBrands.SelectedIndexChanged += new EventHandler(this.cboBrand_SelectedIndexChanged);
            // 
            // btnClientView
            // 
            this.btnClientView.DisplayStyle = ToolStripItemDisplayStyle.Text;
            resources.ApplyResources(this.btnClientView, "btnClientView");
            this.btnClientView.Name = "btnClientView";
            this.btnClientView.Padding = new Padding(10, 0, 10, 0);
            this.btnClientView.Click += new EventHandler(this.btnClientView_Click);
            // 
            // btnSaveBrand
            // 
            resources.ApplyResources(this.btnSaveBrand, "btnSaveBrand");
            this.btnSaveBrand.Name = "btnSaveBrand";
            this.btnSaveBrand.UseVisualStyleBackColor = true;
            this.btnSaveBrand.Click += new EventHandler(this.btnSaveBrand_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new EventHandler(this.btnClose_Click);
            // 
            // ctrlCGHierarchy
            // 
            this.ctrlCGHierarchy.ClientFilter = default(ClientFilter);
            resources.ApplyResources(this.ctrlCGHierarchy, "ctrlCGHierarchy");
            this.ctrlCGHierarchy.Name = "ctrlCGHierarchy";
            // 
            // CtrlBrandFilteringByClient
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnSaveBrand);
            this.Controls.Add(this.ctrlCGHierarchy);
            this.Controls.Add(this.tstControls);
            this.Name = "CtrlBrandFilteringByClient";
            this.tstControls.ResumeLayout(false);
            this.tstControls.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
