/*
 * Lists the QBMS accounts on this system and lets the user edit them one at a time. The
 * constructor loads the accounts once and shows each as a row with its integration group, its
 * account name and "Yes" or "No" for whether a connection ticket is set, keeping the account
 * object in the row's Tag. Double-clicking a row or pressing the toolbar Edit button runs OnEdit,
 * which opens the edit dialog for the selected account, saves it when the dialog returns OK and
 * rebuilds that row.
 */
using System;
using ZALDETIA.ApplicationObject;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.CenterpointUI
{
    public partial class FormQBMSAccounts : Form
    {
        #region Private Members
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// Read once in the constructor and not reloaded, so rows reflect only this snapshot plus
        /// edits made here.
        /// </summary>
        private QBMSAccountList m_lAccounts;
        #endregion
        #region Constructors
        public FormQBMSAccounts(clsApplicationObject appObject)
        {
            InitializeComponent();


            // Configure the context sensitive help.
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;

            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            m_oAppObject = appObject;

            // Get the QBMS Accounts on this CenterPoint system.
            m_lAccounts = this.m_oAppObject.RemoteDataAccessSQL.GetQBMSAccounts();

            // Load them onto the screen
            this.lvAccounts.SuspendLayout();
            foreach(QBMSAccount oAccount in this.m_lAccounts)
            {
                ListViewItem item = new ListViewItem(oAccount.IntegrationGroup);
                item.SubItems.Add(oAccount.AccountName);
                // The ticket itself is never shown; the column only tells whether one is set.
                if (string.IsNullOrEmpty(oAccount.ConnectionTicket))
                {
                    item.SubItems.Add("No");
                }
                else
                {
                    item.SubItems.Add("Yes");
                }
                // OnEdit takes the account back from Tag, so the row and the list share the same
                // object.
                item.Tag = oAccount;

                lvAccounts.Items.Add(item);
            }
            this.lvAccounts.ResumeLayout();
        }
        #endregion
        #region Private Methods


        #endregion
        #region Form Events

        private void OnEdit(object sender, EventArgs e)
        {
            // MultiSelect is off, so at most one row can be selected, and with none selected
            // nothing happens.
            if (this.lvAccounts.SelectedItems.Count > 0)
            {
                ListViewItem item = this.lvAccounts.SelectedItems[0];
                QBMSAccount oAccount = (QBMSAccount)item.Tag;

                // The dialog receives the account object that the row holds, and the save and
                // refresh below read that same object.
                FormEditQBMSAccount dlgEditQBMSAccount = new FormEditQBMSAccount(oAccount, this.m_oAppObject.AppConfig.QBMSBetaMode);
                dlgEditQBMSAccount.Icon = this.Icon;
                if(dlgEditQBMSAccount.ShowDialog() == DialogResult.OK)
                {
                    this.lvAccounts.SuspendLayout();
                    // The save runs before the row is rebuilt, so if it throws, the row keeps its
                    // old text.
                    this.m_oAppObject.RemoteDataAccessSQL.SaveQBMSAccount(oAccount);
                    
                    // The row is rebuilt in the same column order as in the constructor, so the
                    // shown values follow the saved object.
                    item.SubItems.Clear();
                    item.Text = oAccount.IntegrationGroup;
                    item.SubItems.Add(oAccount.AccountName);
                    if (string.IsNullOrEmpty(oAccount.ConnectionTicket))
                    {
                        item.SubItems.Add("No");
                    }
                    else
                    {
                        item.SubItems.Add("Yes");
                    }
                    this.lvAccounts.ResumeLayout();
                }
            }
        }

        

        #endregion
    }
}
