/*
 * Lists installers from remote SQL data access in a one-column list view and lets the user add,
 * edit or delete them. Add and edit open FormClientsToInstaller with a new or the selected
 * Installer, and reload the list only when that dialog returns OK. Delete asks for confirmation,
 * deletes by ID and then reloads. Each list item carries its Installer in Tag, which is how edit
 * and delete get the object back. Double-clicking the list runs the edit handler.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;


namespace ZALDETIA.GeneralUI
{
    public partial class FormInstaller : Form
    {
        private HelpProvider hpHelpProvider;
        private const String HELP_FILE_NAME = "CenterPoint.chm";
        private const String HELP_FILE_TOPIC = @"CenterPoint/The_Tools_Menu/Installer_Management.htm";
        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// Only the two-argument constructor sets this field and m_oAppObject, and only that
        /// constructor calls LoadInstallerList.
        /// </summary>
        ARemoteDataAccessSQL m_oRDASQL;

        public FormInstaller()
        {
            InitializeComponent();
            hpHelpProvider = new HelpProvider();
            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
        }
        public FormInstaller(clsApplicationObject AppObject, System.Drawing.Icon AppIcon)
        {
            this.m_oAppObject = AppObject;
            this.m_oRDASQL = AppObject.RemoteDataAccessSQL;
            if (AppIcon != null)
            {
                Icon = AppIcon;
            }

            InitializeComponent();
            hpHelpProvider = new HelpProvider();
            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            // Runs after InitializeComponent because lvInstallers is created there.
            LoadInstallerList();
        }

        public void LoadInstallerList()
        {
            // BeginUpdate and EndUpdate hold off repainting during the rebuild. Clearing first
            // means a reload replaces the rows instead of adding to them.
            lvInstallers.BeginUpdate();
            lvInstallers.Items.Clear();

            List<Installer> installerList = m_oRDASQL.GetAllInstallers();
            foreach (Installer item in installerList)
            {
                ListViewItem lvi = new ListViewItem(item.Name);
                // Edit and delete cast this Tag back to Installer.
                lvi.Tag = item;
                lvInstallers.Items.Add(lvi);
            }
            lvInstallers.EndUpdate();
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            // A fresh, empty Installer is handed to the dialog. The list reloads only if that
            // dialog returns OK.
            Installer oInstaller = new Installer();
            FormClientsToInstaller frmClients = new FormClientsToInstaller(m_oAppObject, oInstaller, Icon);
            if (frmClients.ShowDialog() == DialogResult.OK)
            {
                LoadInstallerList();
            }
        }

        private void btnEdit_Click(object sender, EventArgs e)
        {

            // An empty list gets its own message before the no-selection check. Because
            // MultiSelect is false, SelectedItems[0] is the only possible selection.
            if (lvInstallers.Items.Count == 0)
            {
                ZALDETIABox.Show(GeneralUIResources.Strings.ThereAreNoInstallersPleaseSelectAdd, GeneralUIResources.Strings.Error);
                return;
            }

            if (lvInstallers.SelectedItems.Count == 0)
            {
                ZALDETIABox.Show(GeneralUIResources.Strings.BeforeYouCanEditPleaseSelectAnInstaller, GeneralUIResources.Strings.Error);
                return;
            }
            FormClientsToInstaller frmClients = new FormClientsToInstaller(m_oAppObject, (Installer)lvInstallers.SelectedItems[0].Tag, Icon);
            if (frmClients.ShowDialog() == DialogResult.OK)
            {
                LoadInstallerList();
            }
        }

        private void btnDelete_Click(object sender, EventArgs e)
        {
            // Delete has no separate empty-list message. No selection leaves oInstaller null,
            // which shows the select-first error.
            Installer oInstaller = null;
            if (lvInstallers.SelectedItems.Count > 0)
            {
                oInstaller = (Installer)lvInstallers.SelectedItems[0].Tag;
            }

            if (oInstaller == null)
            {
                ZALDETIABox.Show(GeneralUIResources.Strings.BeforeYouCanDeleteYouMustSelectAnInstaller, GeneralUIResources.Strings.Error);
                return;
            }
            if (ZALDETIABox.Show(GeneralUIResources.Strings.AreYouSureYouWantToDeleteThisInstaller, GeneralUIResources.Strings.Delete, MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                // Deletes by ID through the application object's remote SQL access, then rebuilds
                // the list so the removed row disappears.
                m_oAppObject.RemoteDataAccessSQL.DeleteInstaller(oInstaller.ID);
                LoadInstallerList();
            }
        }


    }
}
