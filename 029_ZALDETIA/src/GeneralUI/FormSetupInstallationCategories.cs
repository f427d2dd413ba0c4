using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.IDataAccess;
using ZALDETIA.GeneralUI.GeneralUIResources;
using WeltaRia.WebCommon;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace ZALDETIA.GeneralUI
{
    /// <summary>
    /// This form is used to administrate the installation categories. The available operations are delete records and add new categories.
    /// </summary>
    public partial class FormSetupInstallationCategories : Form
    {
        #region PRIVATE MEMBERS

        HelpProvider hpHelpProvider;

        const string HELP_FILE_NAME = "CenterPoint.chm";
        const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/Creating_Installation_Charges.htm";

        private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;

        private ZALDETIA.IDataAccess.Lock m_oLock;
        private InstallationCategoryList m_alInstallCategories;
        private InstallationCategoryList m_alDeletedCategories;
        private int m_iInstallChargeLicenseID;
        private Guid? m_gClientID;
        private bool m_bNeedClose;

        #endregion

        #region CONSTRUCTION

        /// <summary>
        /// Constructor
        /// </summary>
        public FormSetupInstallationCategories()
        {
            InitializeComponent();

            // The help button and F1 open the given topic in the help file.
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            tsbDelete.Enabled = false;
            
            // Deletions are queued here and only sent to storage when the user saves.
            m_alDeletedCategories = new InstallationCategoryList();
        }

        #endregion

        #region EVENT HANDLERS

        /// <summary>
        /// Event handler for the Save button. Performs validation of the user input.
        /// </summary>
        /// <param name="sender">Not used.</param>
        /// <param name="e">Not used.</param>
        private void btnSave_Click(object sender, EventArgs e)
        {
            if (ValidationInstallationCategory())
            {
                SaveCategories();
                return;
            }
            // btnSave carries DialogResult.OK from the designer, so without resetting it here a
            // failed validation would still close the dialog.
            DialogResult = DialogResult.None;
        }

        /// <summary>
        /// Event handler for the deleting a row in the datagridview.
        /// </summary>
        /// <param name="sender">System defined, not used.</param>
        /// <param name="e">System defined, not used.</param>
        private void dgvCategories_UserDeletingRow(object sender, DataGridViewRowCancelEventArgs e)
        {
            // Only rows with an ID exist in storage; rows typed in since loading have no ID and
            // need no delete.
            if (e.Row.Cells[colCategoryID.Index].Value != null)
            {
                InstallationCategory oInstallCategory = new InstallationCategory();
                oInstallCategory.CategoryID = Convert.ToInt32(e.Row.Cells[colCategoryID.Index].Value);

                if (e.Row.Cells[colCategory.Index].Value != null)
                    oInstallCategory.CategoryName = e.Row.Cells[colCategory.Index].Value.ToString();

                m_alDeletedCategories.Add(oInstallCategory);
            }
        }

        /// <summary>
        /// Event handler when the selection in the datagridview has changed.
        /// </summary>
        /// <param name="sender">System defined, not used.</param>
        /// <param name="e">System defined, not used.</param>
        private void dgvCategories_SelectionChanged(object sender, EventArgs e)
        {
            if (dgvCategories.SelectedRows.Count >= 1)
                tsbDelete.Enabled = true;
            else
                tsbDelete.Enabled = false;
        }

        /// <summary>
        /// Event handler for the Delete button. Deletes the selected category/categories from the Datagridview.
        /// </summary>
        /// <param name="sender">System defined, not used.</param>
        /// <param name="e">System defined, not used.</param>
        private void tsbDelete_Click(object sender, EventArgs e)
        {
            if (dgvCategories.SelectedRows.Count >= 1)
            {
                foreach (DataGridViewRow oRow in dgvCategories.SelectedRows)
                    DeleteSelectedRow(oRow);
            }
        }

        /// <summary>
        /// This method appends the selected row to the DeletedCategoryList and removes the row from the datagridview.
        /// </summary>
        /// <param name="oSelectedRow"></param>
        private void DeleteSelectedRow(DataGridViewRow oSelectedRow)
        {
            // Same rule as the grid's own delete key: only rows that already have an ID are queued
            // for deletion.
            if (oSelectedRow.Cells[colCategoryID.Index].Value != null)
            {
                InstallationCategory oInstallCategory = new InstallationCategory();
                oInstallCategory.CategoryID = Convert.ToInt32(oSelectedRow.Cells[colCategoryID.Index].Value);

                if (oSelectedRow.Cells[colCategory.Index].Value != null)
                    oInstallCategory.CategoryName = oSelectedRow.Cells[colCategory.Index].Value.ToString();

                m_alDeletedCategories.Add(oInstallCategory);
            }
            //Only delete the row if it is not the last row. 
            //An exception is thrown if you call Datagridview.Rows.Remove() on the last row;
            if (oSelectedRow.Index != dgvCategories.Rows.Count - 1)
                dgvCategories.Rows.RemoveAt(oSelectedRow.Index);
        }

        /// <summary>
        /// Event handler to change the backcolor on every other row in the datagridview.
        /// This matches the scheme used in the main application.
        /// </summary>
        /// <param name="sender">System defined, not used.</param>
        /// <param name="e">System defined, not used.</param>
        private void dgvCategories_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            // Rows 0, 2, 4 and so on get the alternate color. This needs m_oAppObject, so
            // Initialize must run before the grid is shown.
            if (e.RowIndex % 2 == 0)
                dgvCategories.Rows[e.RowIndex].DefaultCellStyle.BackColor = m_oAppObject.AppConfig.AlternateRowColor;

        }

        /// <summary>
        /// Index of the client whose lock this form holds, or -1 when none. It is used to undo a
        /// selection change when a lock is refused or the user cancels.
        /// </summary>
        private int m_iClientSelectedIndex = -1;

        /// <summary>
        /// Event handler for client selection change
        /// </summary>
        /// <param name="sender">System defined, not used.</param>
        /// <param name="e">System defined, not used.</param>
        private void cboClient_SelectionChangeCommitted(object sender, EventArgs e)
        {
            LoadCategory();
        }

        /// <summary>
        /// Validate user typed text against auto complete values. This is needed to prevent
        /// users from typing invalid text and saving the record which will cause foreign key violations.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cboClient_TextChanged(object sender, EventArgs e)
        {
            for (int i = 0; i < this.cboClient.Items.Count; i++)
            {
                // The match is exact and case-sensitive; text that matches no client leaves the
                // selection as it was.
                if (((NameGUID)this.cboClient.Items[i]).Name == cboClient.Text)
                {
                    this.cboClient.SelectedIndex = i;
                    LoadCategory();
                }
            }
        }

        /// <summary>
        /// Event handler for the Form Close event. Removes the lock on the installationChargeHierarchy.
        /// </summary>
        /// <param name="sender">System defined, not used.</param>
        /// <param name="e">System defined, not used.</param>
        private void FormSetupInstallationCategories_FormClosed(object sender, FormClosedEventArgs e)
        {
            // The lock is released on every close path, Save or Cancel alike.
            InstallationChargeHelper.RemoveLock(m_oAppObject, m_oLock);
        }

        /// <summary>
        /// Form Load event used to prevent the form from appearing if a user cannot get a lock due to another user editing the setup.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void FormSetupInstallationCategories_Load(object sender, EventArgs e)
        {
            // Set by ProcessLock when the only client is locked by another user; closing here
            // keeps the dialog from appearing at all.
            if(m_bNeedClose)
                this.Close();
        }

        #endregion
        #region PUBLIC METHODS

        /// <summary>
        /// This method takes in an installation categoryList and an application object. The categorylist is the list of categories to be loaded and
        /// the application object provides the default Icon.
        /// </summary>
        /// <param name="categories">List of installation categories to use for display</param>
        /// <param name="appObject">application object for the instance</param>
        public void Initialize(InstallationCategoryList categories, clsApplicationObject appObject, Guid? clientID)
        {
            m_oAppObject = appObject;
            m_alInstallCategories = categories;
            this.Icon = appObject.AppConfig.ApplicationIconActual;
            m_gClientID = clientID;
            Text = string.Format(Strings.LineLevelInstallationCategorySetup, appObject.AppConfig.InstallationChargeLabel.ToTitleCase());

            // When filtering is off the license ID stays 0, and every saved row carries that 0.
            if (m_oAppObject.AppConfig.EnableInstallChargeFiltering)
                m_iInstallChargeLicenseID = (int)m_oAppObject.GetUserLicense(LicensedModules.Installation_Charge.ToString());

            // The caller's list is shown first; in client mode it may be replaced below once a
            // client is selected.
            LoadInstallCategories(m_alInstallCategories);
            
            if (appObject.AppConfig.LineLevelInstallChargeMethod == InstallationChargeMethod.Client)
            {
                pnlClient.Visible = true;
                lblClient.Text = appObject.AppConfig.SystemNameClientSingular.ToTitleCase() + ":";
                InitializeClientDropDownLists();
            }
            else
            {
                pnlClient.Visible = false;
            }

        }

        /// <summary>
        /// This method loads an installationChargeHierarchy to the form.
        /// </summary>
        /// <param name="installationCategoryList">Installation Categories to load.</param>
        private void LoadInstallCategories(InstallationCategoryList installationCategoryList)
        {
            dgvCategories.Rows.Clear();

            int index = 0;
            foreach (InstallationCategory iCategory in installationCategoryList)
            {
                //This will add a new row and return the row index
                index = dgvCategories.Rows.Add();
                dgvCategories.Rows[index].Cells[colCategory.Index].Value = iCategory.CategoryName;
                dgvCategories.Rows[index].Cells[colCategoryID.Index].Value = iCategory.CategoryID;
                dgvCategories.Rows[index].Tag = iCategory.CategoryName; //Will be used to determine if the list has been modified if to ask them to save or throw away changes.
            }
        }

        /// <summary>
        /// Loads the client list.
        /// </summary>
        private void InitializeClientDropDownLists()
        {
            cboClient.Items.Clear();
            foreach (NameGUID ci in InstallationChargeHelper.GetClients(m_oAppObject))
            {
                cboClient.Items.Add(ci);
                if (ci.ID == m_gClientID)
                {
                    cboClient.SelectedItem = ci;
                }
            }

            // With a single client there is no choice to make, so it is selected and the combo is
            // locked.
            if (cboClient.Items.Count == 1)
            {
                cboClient.SelectedItem = cboClient.Items[0];
                cboClient.Enabled = false;
            }

            // Taking the lock also loads that client's categories, replacing the list passed to
            // Initialize.
            if (cboClient.SelectedItem != null)
            {
                NameGUID client = cboClient.SelectedItem as NameGUID;
                ProcessLock(client);
            }

            m_iClientSelectedIndex = this.cboClient.SelectedIndex;

            // Without a selected client the grid stays read-only; LoadCategory makes it editable
            // once a client is chosen.
            if (m_iClientSelectedIndex == -1)
                dgvCategories.ReadOnly = true;
        }

        /// <summary>
        /// This method performs the validation for the Save event.
        /// </summary>
        /// <returns>True if saving should continue, false if there were validation errors.</returns>
        private bool ValidationInstallationCategory()
        {
            bool ret = true;
            string msg = string.Empty;

            // A client is only required when charges are kept per client.
            if (m_oAppObject.AppConfig.LineLevelInstallChargeMethod == InstallationChargeMethod.Client && cboClient.SelectedIndex < 0)
            {
                msg = string.Format(Strings.PleaseSelectAClient, m_oAppObject.AppConfig.SystemNameClientSingular.ToLower());
                ret = false;
            }

            if (msg != string.Empty)
            {
                MessageBox.Show(msg, Strings.InstallChargeErrorTitle, MessageBoxButtons.OK);
            }
            return ret;
        }

        /// <summary>
        /// This method saves the changes to the Installation Categories Hierarchy.
        /// 
        /// </summary>
        private void SaveCategories()
        {
            // The list is rebuilt from the grid on every save, so the grid is the only source of
            // truth for what is kept.
            m_alInstallCategories.Clear();
            InstallationCategory iCategory;
            int result = 0;

            //Add all the categories that are in the Datagridview to the list that will be passed to the dataAccess
            foreach (DataGridViewRow oRow in dgvCategories.Rows)
            {
                //The new row will have null values, so we don't want to verify it
                if (!oRow.IsNewRow)
                {
                    iCategory = new InstallationCategory();

                    if (oRow.Cells[colCategory.Index].Value != null)
                        iCategory.CategoryName = oRow.Cells[colCategory.Index].Value.ToString();
                    // Rows added since loading have no ID cell value, so their CategoryID is left
                    // unset.
                    if (oRow.Cells[colCategoryID.Index].Value != null && int.TryParse(oRow.Cells[colCategoryID.Index].Value.ToString(), out result))
                        iCategory.CategoryID = result;

                    iCategory.LicenseID = m_iInstallChargeLicenseID;

                    if (m_oAppObject.AppConfig.LineLevelInstallChargeMethod == InstallationChargeMethod.Client)
                    {
                        // The combo is the only record of which client the rows belong to, so its
                        // selection must be correct at this point.
                        NameGUID client = (NameGUID)cboClient.SelectedItem;
                        if (client != null)
                            iCategory.ClientID = client.ID;

                    }
                    // A row whose name was cleared is treated as a deletion rather than saved with
                    // an empty name.
                    if (String.IsNullOrEmpty(iCategory.CategoryName))
                        m_alDeletedCategories.Add(iCategory);
                    else
                        m_alInstallCategories.Add(iCategory);
                }
            }

            // This path has no return codes, so failures are not reported here as they are in the
            // other branch.
            if (m_oAppObject.User.Manufacturer)
            {
                //Could not find a way to call the base WebClient from a remote session.

                // if any categories are buffered to be deleted, delete them first
                if (m_alDeletedCategories.Count > 0)
                    m_oAppObject.RemoteDataAccessSQL.InstallationCategoriesDelete(m_alDeletedCategories);

                m_oAppObject.RemoteDataAccessSQL.SaveInstallationCategoryList(m_alInstallCategories);

                // The list is reloaded after saving so InstallCategories returns the stored state,
                // including IDs for newly added rows.
                m_alInstallCategories = m_oAppObject.RemoteDataAccessSQL.GetInstallationCategories(false,
                    m_iInstallChargeLicenseID, m_oAppObject.AppConfig.EnableInstallChargeFiltering);
            }
            else
            {
                ReturnCodes rc;

                // if any categories are buffered to be deleted, delete them first
                if (m_alDeletedCategories.Count > 0)
                {
                    // A failed delete is reported but the save below still runs.
                    rc = m_oAppObject.RemoteDataAccess.InstallationCategoriesDelete(m_alDeletedCategories);
                    if (rc != ReturnCodes.Success)
                    {
                        MessageBox.Show(String.Format(Strings.ErrorMessageWhenDeletingInstallationCategoriesOverWebService,
                            rc.ToString(), Environment.NewLine),
                            Strings.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }

                rc = m_oAppObject.RemoteDataAccess.SaveInstallationCategoryList(m_alInstallCategories);
                if (rc != ReturnCodes.Success)
                {
                    MessageBox.Show(String.Format(Strings.ErrorMessageWhenSavingInstallationCategoriesOverWebService,
                        rc.ToString(), Environment.NewLine),
                        Strings.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }

                rc = m_oAppObject.RemoteDataAccess.GetInstallationCategories(ref m_alInstallCategories, false,
                    m_iInstallChargeLicenseID, m_oAppObject.AppConfig.EnableInstallChargeFiltering);
                if (rc != ReturnCodes.Success)
                {
                    MessageBox.Show(String.Format(Strings.ErrorMessageWhenLoadingInstallationCategoriesOverWebService,
                        rc.ToString(), Environment.NewLine),
                        Strings.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
        }

        /// <summary>
        /// This method checks to see if the installationcategoryList has changed from when it was initially loaded.
        /// </summary>
        /// <returns>True if there are unsaved changes.</returns>
        private bool HasCategoryListChanged()
        {
            bool bRet = false;
            foreach (DataGridViewRow oRow in dgvCategories.Rows)
            {
                if (!oRow.IsNewRow)
                {
                    // A row with no Tag was added since loading, and a row with no name was
                    // cleared; both count as changes.
                    if (oRow.Cells[colCategory.Index].Value == null || oRow.Tag == null)
                        bRet = true;
                    else if (oRow.Cells[colCategory.Index].Value.ToString() != oRow.Tag.ToString())
                        bRet = true;
                }
            }

            // Queued deletions count as changes even if the grid otherwise matches what was
            // loaded.
            if (m_alDeletedCategories.Count > 0)
                bRet = true;

            return bRet;
        }

        /// <summary>
        /// This method adds the lock for the table in the database.
        /// </summary>
        /// <param name="client"></param>
        private void ProcessLock(NameGUID client)
        {
            // A null lock means another user is editing this client's categories.
            ZALDETIA.IDataAccess.Lock lockObject = InstallationChargeHelper.AddClientLock(ZALDETIA.IDataAccess.LockTypes.Installation_Charge_Groups, m_oAppObject, client.ID);
            // failed to obtain a lock so someone else is working in that client
            if (lockObject == null)
            {
                System.Windows.Forms.MessageBox.Show(this, Strings.TheseCategoriesAreCurrentlyBeingEditedByAnotherUserPleaseTryAgainAfterTheUserIsDoneEditing,
                    string.Format(Strings.InstallationChargeManagement,
                    m_oAppObject.AppConfig.InstallationChargeLabel.ToTitleCase()), MessageBoxButtons.OK);
                if (cboClient.Items.Count == 1)
                {
                    DialogResult = DialogResult.Cancel;
                    // Initialize runs before the form is shown, so the close is deferred through
                    // this flag to the Load event. With only one client there is nothing else to
                    // switch to, so the dialog must end.
                    m_bNeedClose = true;
                }
                // The lock was refused, so the selection goes back to the client whose lock is
                // still held. If no lock was ever held, this is -1 and the grid then loads the
                // list for Guid.Empty.
                cboClient.SelectedIndex = m_iClientSelectedIndex;
            }
            else
            {
                //remove the previous lock
                InstallationChargeHelper.RemoveLock(m_oAppObject, m_oLock);
                m_oLock = lockObject;
                m_iClientSelectedIndex = cboClient.SelectedIndex;
            }

            InstallationCategoryList installationCategoryList;
            //Get the categories for the client/none selected
            if (cboClient.SelectedIndex >= 0)
            {
                NameGUID client1 = cboClient.SelectedItem as NameGUID;
                installationCategoryList = InstallationChargeHelper.GetInstallationCategories(m_oAppObject, client1.ID, null);
            }
            else
            {
                installationCategoryList = InstallationChargeHelper.GetInstallationCategories(m_oAppObject, Guid.Empty, null);
            }

            m_alInstallCategories = installationCategoryList;
            LoadInstallCategories(installationCategoryList);
        }

        /// <summary>
        /// This function tries to load a new category.
        /// </summary>
        private void LoadCategory()
        {
            // Only NameGUID items are real clients; anything else in the combo is ignored.
            if (cboClient.SelectedItem != null && cboClient.SelectedItem is NameGUID)
            {
                dgvCategories.ReadOnly = false;
                NameGUID client = cboClient.SelectedItem as NameGUID;
                // Switching client reloads the grid and would discard edits, so the user is asked
                // first.
                if (HasCategoryListChanged())
                {
                    FENMEROMessageBox fenmeroMsgBoxCategoryHierarchy = new FENMEROMessageBox();
                    FENMEROMessageBoxButton fenmeroMsgBoxButtonSave = new FENMEROMessageBoxButton();
                    fenmeroMsgBoxButtonSave.IsCancelButton = false;
                    fenmeroMsgBoxButtonSave.Text = Strings.Save;

                    fenmeroMsgBoxButtonSave.Value = "Save";
                    fenmeroMsgBoxCategoryHierarchy.AddButton(fenmeroMsgBoxButtonSave);

                    FENMEROMessageBoxButton fenmeroMsgBoxButtonDontSave = new FENMEROMessageBoxButton();
                    fenmeroMsgBoxButtonDontSave.IsCancelButton = false;
                    fenmeroMsgBoxButtonDontSave.Text = Strings.DontSave;

                    fenmeroMsgBoxButtonDontSave.Value = "DontSave";
                    fenmeroMsgBoxCategoryHierarchy.AddButton(fenmeroMsgBoxButtonDontSave);

                    FENMEROMessageBoxButton fenmeroMsgBoxButtonCancel = new FENMEROMessageBoxButton();
                    fenmeroMsgBoxButtonCancel.IsCancelButton = true;
                    fenmeroMsgBoxButtonCancel.Text = Strings.Cancel;

                    fenmeroMsgBoxButtonCancel.Value = "Cancel";
                    fenmeroMsgBoxCategoryHierarchy.AddButton(fenmeroMsgBoxButtonCancel);

                    fenmeroMsgBoxCategoryHierarchy.Text = Strings.ThereAreUnsavedChangesOnThisFormDoYouWantToSaveBeforeProceeding;
                    fenmeroMsgBoxCategoryHierarchy.Caption = string.Format(Strings.InstallationCharge,
                        m_oAppObject.AppConfig.InstallationChargeLabel);
                    string strMessageBoxResult = fenmeroMsgBoxCategoryHierarchy.Show();
                    if (strMessageBoxResult == "Save")
                    {
                        // The combo already shows the newly chosen client here, so the previous
                        // index is restored first; SaveCategories reads cboClient.SelectedItem for
                        // ClientID, and this makes the pending edits stamp the client they were
                        // made for.
                        cboClient.SelectedIndex = this.m_iClientSelectedIndex;
                        SaveCategories();
                        cboClient.SelectedItem = client;
                    }
                    else if (strMessageBoxResult == "Cancel")
                    {
                        cboClient.SelectedIndex = this.m_iClientSelectedIndex;
                        return;
                    }
                    //If they select no, everything will be overwritten.
                }

                m_alDeletedCategories.Clear();
                ProcessLock(client);
            }
        }
        #endregion

        #region PUBLIC PROPERTIES

        /// <summary>
        /// Returns an installationhierarchy
        /// </summary>
        public InstallationCategoryList InstallCategories
        {
            // After a save this is the list reloaded from storage rather than the one passed to
            // Initialize.
            get { return m_alInstallCategories; }
        }

        #endregion
    }
}
