/*
 * Runs a three-step window that copies checked installation charge categories and their charges
 * from one source client to other clients. Initialize opens the charge-selection step. The Show
 * methods then swap the panel dpSelectCharge between three controls, each created on first use.
 * Each step removes the other two controls, adds its own and sets which buttons are visible, so a
 * control keeps its checks and selections when the user steps back. SourceClient must be set
 * before Initialize, and Clients before the client step first opens. The summary step gives a
 * thread to the status control; that thread runs CopyCharges on the UI dispatcher, which saves and
 * counts per client and blocks closing until it ends.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.IDataAccess;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Threading;
using System.Windows;
using System.Windows.Controls;

namespace ZALDETIA.GeneralUI
{
    /// <summary>
    /// Interaction logic for FormCopyInstallationCharges.xaml
    /// </summary>
    public partial class FormCopyInstallationCharges : WPFWindowWrapper
    {
        #region Consts
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = @"CenterPoint/The_Tools_Menu/Creating_Installation_Charges.htm";
        #endregion

        #region Variables
        private clsApplicationObject m_oAppObject;
        private InstallationCategoryList m_oInstallCategories;
        private InstallationChargeList m_oInstallCharges;
        /// <summary>
        /// True only while CopyCharges runs; OnClosing reads it to refuse closing the window
        /// mid-copy.
        /// </summary>
        private bool m_bInCopyProgress = false;
        private ctlInstallationChargesControl m_octlInstallCharges;
        private ctlSelectAvailableItemsWPF m_oSelectedClient;
        private ctlCopyInstallChargesStatus m_oCopyChargeSummary;
        #endregion

        #region Properties
        /// <summary>
        /// The full client list for the client step; the entry whose ID equals SourceClient is left
        /// out of the choices.
        /// </summary>
        public NameGUIDList Clients
        {
            get;
            set;
        }

        public Guid SourceClient
        {
            get;
            set;
        }

        /// <summary>
        /// Set true as soon as a copy starts, and stays true even if that copy fails.
        /// </summary>
        public bool HasCopied
        {
            get;
            private set;
        }
        #endregion

        #region Constructors
        public FormCopyInstallationCharges()
        {
            InitializeComponent();

            // Passed to the base wrapper as the help file and topic for this window.
            this.HelpFileName = HELP_FILE_NAME;
            this.HelpFileTopic = HELP_FILE_TOPIC;
        }
        #endregion

        #region Methods
        /// <summary>
        /// The window title and two button captions are filled with the configured plural client
        /// name in title case before the first step is shown.
        /// </summary>
        public void Initialize(clsApplicationObject appObject, InstallationCategoryList categories, InstallationChargeList installCharges)
        {
            m_oAppObject = appObject;
            m_oInstallCategories = categories;
            m_oInstallCharges = installCharges;
            Title = string.Format(GeneralUIResources.Strings.CopyChargestoClients,
            m_oAppObject.AppConfig.SystemNameClientPlural.ToTitleCase());
            btnReturnToClients.Content = string.Format(GeneralUIResources.Strings.ReturnToSelectClients,
            m_oAppObject.AppConfig.SystemNameClientPlural.ToTitleCase());
            btnSelectClients.Content = string.Format(GeneralUIResources.Strings.SelectClients,
            m_oAppObject.AppConfig.SystemNameClientPlural.ToTitleCase());
            this.SetIconFromWinFormsIcon(appObject.AppConfig.ApplicationIconActual);
            ShowInstallationCharge();

            ApplyStyle();
        }

        #region Events
        private void btnReturnToClients_Click(object sender, RoutedEventArgs e)
        {
            ShowSelectClients();
        }

        private void btnClose_Click(object sender, RoutedEventArgs e)
        {
            Close();
        }

        private void btnReturnToSelectCharge_Click(object sender, RoutedEventArgs e)
        {
            ShowInstallationCharge();
        }

        private void btnCopyCharges_Click(object sender, RoutedEventArgs e)
        {
            ShowCopySummary();
        }

        private void btnCancelClient_Click(object sender, RoutedEventArgs e)
        {
            ShowInstallationCharge();
        }

        private void btnSelectClients_Click(object sender, RoutedEventArgs e)
        {
            ShowSelectClients();
        }

        private void btnCancelCharge_Click(object sender, RoutedEventArgs e)
        {
            Close();
        }
        #endregion

        #region Private
        /// <summary>
        /// Shows step one; the charges control is built and loaded for SourceClient only on the
        /// first call, so checks made earlier survive a return from later steps.
        /// </summary>
        private void ShowInstallationCharge()
        {
            if (m_octlInstallCharges == null)
            {
                m_octlInstallCharges = new ctlInstallationChargesControl(
                System.Windows.Visibility.Visible,
                System.Windows.Visibility.Visible,
                System.Windows.Visibility.Collapsed,
                System.Windows.Visibility.Hidden,
                System.Windows.Visibility.Collapsed);
                m_octlInstallCharges.ChargeCheckChangedEvent += new ctlInstallationChargesControl.CheckChangedEventHandler(ChargeCheckChanged);
                m_octlInstallCharges.ClientID = SourceClient;
                m_octlInstallCharges.Initialize(m_oAppObject, InstallationChargeControlContext.Client, null);
                // NaN width and height let WPF size the control automatically instead of to a
                // fixed size.
                m_octlInstallCharges.Height = Double.NaN;
                m_octlInstallCharges.Width = Double.NaN;
                m_octlInstallCharges.Margin = new Thickness(5, 0, 5, 0);
            }
            // The other two step controls are taken out so that only this step's control is left
            // in the panel.
            if (m_oSelectedClient != null)
            {
                dpSelectCharge.Children.Remove(m_oSelectedClient);
            }
            if (m_oCopyChargeSummary != null)
            {
                dpSelectCharge.Children.Remove(m_oCopyChargeSummary);
            }
            dpSelectCharge.Children.Add(m_octlInstallCharges);

            // Step one shows only Select Clients and Cancel.
            btnSelectClients.Visibility = Visibility.Visible;
            btnCancelCharge.Visibility = Visibility.Visible;
            btnReturnToSelectCharge.Visibility = Visibility.Collapsed;
            btnCopyCharges.Visibility = Visibility.Collapsed;
            btnCancelClient.Visibility = Visibility.Collapsed;
            btnReturnToClients.Visibility = Visibility.Collapsed;
            btnClose.Visibility = Visibility.Collapsed;

            tbTitle.Text = GeneralUIResources.Strings.SelectChargesToCopy;
            tbDetails.Text = string.Format(GeneralUIResources.Strings.SelectChargesToCopyToOterClientsSelectCategoriesToCopyAllChargesUnderThatCategory, m_oAppObject.AppConfig.SystemNameClientPlural.ToLower());
        }

        /// <summary>
        /// Raised by the charges control; Select Clients is enabled only while at least one
        /// category is checked.
        /// </summary>
        private void ChargeCheckChanged()
        {
            btnSelectClients.IsEnabled = m_octlInstallCharges.CheckedInstallationCategories.Count > 0;
        }

        /// <summary>
        /// Shows step two; the client picker is built and filled only on the first call, so later
        /// visits keep the user's selections.
        /// </summary>
        private void ShowSelectClients()
        {
            if (m_oSelectedClient == null)
            {
                m_oSelectedClient = new ctlSelectAvailableItemsWPF();
                m_oSelectedClient.SelectItemsCountChangedEvent += new ctlSelectAvailableItemsWPF.SelectedItemsCountChangedEventHandler(m_oSelectedClient_SelectItemsCountChangedEvent);
                m_oSelectedClient.TitleForAvailable = string.Format(GeneralUIResources.Strings.AvailableClients, m_oAppObject.AppConfig.SystemNameClientPlural.ToTitleCase()) + ":";
                m_oSelectedClient.TitleForSelected = string.Format(GeneralUIResources.Strings.SelectedClients, m_oAppObject.AppConfig.SystemNameClientPlural.ToTitleCase()) + ":";
                m_oSelectedClient.Height = Double.NaN;
                m_oSelectedClient.Width = Double.NaN;
                m_oSelectedClient.Margin = new Thickness(5, 0, 5, 0);

                // Builds the choices from Clients minus the source client, so charges cannot be
                // copied onto the client they came from.
                List<object> remainingClients = new List<object>();
                foreach (NameGUID client in Clients)
                {
                    if (client.ID != SourceClient)
                    {
                        remainingClients.Add(client);
                    }
                }
                m_oSelectedClient.Init(remainingClients);
            }
            if (m_octlInstallCharges != null)
            {
                dpSelectCharge.Children.Remove(m_octlInstallCharges);
            }
            if (m_oCopyChargeSummary != null)
            {
                dpSelectCharge.Children.Remove(m_oCopyChargeSummary);
            }
            dpSelectCharge.Children.Add(m_oSelectedClient);

            // Step two shows only Back to charges, Copy and Cancel.
            btnSelectClients.Visibility = Visibility.Collapsed;
            btnCancelCharge.Visibility = Visibility.Collapsed;
            btnReturnToSelectCharge.Visibility = Visibility.Visible;
            btnCopyCharges.Visibility = Visibility.Visible;
            btnCancelClient.Visibility = Visibility.Visible;
            btnReturnToClients.Visibility = Visibility.Collapsed;
            btnClose.Visibility = Visibility.Collapsed;

            tbTitle.Text = string.Format(GeneralUIResources.Strings.SelectClients, m_oAppObject.AppConfig.SystemNameClientPlural.ToTitleCase());
            tbDetails.Text = string.Format(GeneralUIResources.Strings.SelectClientsThatShouldReceiveTheSelectedChargesIfAClientDoesNotAlreadyHaveTheSelectedCategoryItWillBeCreatedForThatClientIfAClientAlreadyHasTheSelectedChargeItWillBeOverwritten, m_oAppObject.AppConfig.SystemNameClientPlural.ToLower(), m_oAppObject.AppConfig.SystemNameClientSingular.ToLower());
        }

        /// <summary>
        /// Shows step three and prepares the copy thread; every call clears the status control and
        /// creates a new thread.
        /// </summary>
        private void ShowCopySummary()
        {
            if (m_oCopyChargeSummary == null)
            {
                m_oCopyChargeSummary = new ctlCopyInstallChargesStatus();
                m_oCopyChargeSummary.Height = Double.NaN;
                m_oCopyChargeSummary.Width = Double.NaN;
                m_oCopyChargeSummary.Margin = new Thickness(5, 0, 5, 0);
            }
            if (m_octlInstallCharges != null)
            {
                dpSelectCharge.Children.Remove(m_octlInstallCharges);
            }
            if (m_oSelectedClient != null)
            {
                dpSelectCharge.Children.Remove(m_oSelectedClient);
            }
            // Clears the messages left by any earlier run before this run reports.
            m_oCopyChargeSummary.ClearMessage();
            dpSelectCharge.Children.Add(m_oCopyChargeSummary);

            // Step three shows only Back to clients and Close; CopyCharges enables both when it
            // finishes.
            btnSelectClients.Visibility = Visibility.Collapsed;
            btnCancelCharge.Visibility = Visibility.Collapsed;
            btnReturnToSelectCharge.Visibility = Visibility.Collapsed;
            btnCopyCharges.Visibility = Visibility.Collapsed;
            btnCancelClient.Visibility = Visibility.Collapsed;
            btnReturnToClients.Visibility = Visibility.Visible;
            btnClose.Visibility = Visibility.Visible;

            tbTitle.Text = GeneralUIResources.Strings.CopySummary;
            tbDetails.Text = string.Format(GeneralUIResources.Strings.TheSelectedChargesWillBeCopiedToTheSelectedClientsTheStatusIsDisplayedBelowThisProessMayTakeAFewMinutes, m_oAppObject.AppConfig.SystemNameClientPlural.ToLower());

            // The new thread takes the culture of the WinForms application, so text it formats
            // matches the rest of the program.
            Thread t = new Thread(new ThreadStart(CopyThread));
            t.CurrentCulture = System.Windows.Forms.Application.CurrentCulture;
            // The thread is handed to the status control still unstarted; this method never starts
            // it.
            m_oCopyChargeSummary.CopyThread = t;
        }

        private void DisplayMessage(string message)
        {
            if (m_octlInstallCharges != null)
            {
                m_oCopyChargeSummary.DisplayMessage(message);
            }
        }

        /// <summary>
        /// Sets every wizard button to the shared BaseButton style, the title to the bold text
        /// style and the details to the plain text style.
        /// </summary>
        private void ApplyStyle()
        {
            InstallationChargeStyleDictionary styleDictionary = InstallationChargeStyleDictionary.GetOrCreate(m_oAppObject);

            btnReturnToClients.Style = styleDictionary["BaseButton"];
            btnClose.Style = styleDictionary["BaseButton"];
            btnReturnToSelectCharge.Style = styleDictionary["BaseButton"];
            btnCopyCharges.Style = styleDictionary["BaseButton"];
            btnCancelClient.Style = styleDictionary["BaseButton"];
            btnSelectClients.Style = styleDictionary["BaseButton"];
            btnCancelCharge.Style = styleDictionary["BaseButton"];
            tbTitle.Style = styleDictionary["BaseTextBlockBold"];
            tbDetails.Style = styleDictionary["BaseTextBlock"];
        }

        /// <summary>
        /// Thread entry point for the copy.
        /// </summary>
        private void CopyThread()
        {
            // Dispatcher.Invoke runs CopyCharges on the window's UI thread, because it reads the
            // step controls and sets button states; this thread waits until the whole copy ends.
            Dispatcher.Invoke((Action)(() => { CopyCharges(); }));
        }

        private void CopyCharges()
        {
            // Set before any work so the window cannot be closed during the copy.
            m_bInCopyProgress = true;
            HasCopied = true;
            // Reads the clients chosen in step two and the categories checked in step one; the
            // same category and charge objects are changed in place for each client.
            List<object> clientList = m_oSelectedClient.SelectedItems;
            InstallationCategoryList categories = m_octlInstallCharges.CheckedInstallationCategories;

            Lock clientLock = null;
            Lock clientUOMLock = null;
            // Running totals for the status text. For example, two clients with one category of
            // three charges end at 6 charges and 2 clients. A failure on the second client's
            // second charge leaves 4 and 1, since a client counts only once all its categories are
            // done.
            int chargesCopied = 0;
            int clientCopied = 0;
            try
            {
                foreach (NameGUID client in clientList)
                {
                    // Lock
                    clientLock = InstallationChargeHelper.AddClientLock(LockTypes.InstallationChargeClient, m_oAppObject, client.ID);
                    // Both locks for this client are taken before any write and held until all of
                    // its categories are saved.
                    clientUOMLock = InstallationChargeHelper.AddClientLock(LockTypes.User_Defined_UOM, m_oAppObject, client.ID);

                    // For each checked category, the code finds or creates it on the target
                    // client, then saves each of its charges.
                    foreach (InstallationCategory category in categories)
                    {
                        // Reassign the IgCatID stored on the Charge to the destination client's IgCatID based on the category name
                        InstallationCategory destinationCategory = InstallationChargeHelper.GetInstallationCategories(m_oAppObject, client.ID, category.CategoryName, false).Where(
                            c => c.CategoryName == category.CategoryName).FirstOrDefault();
                        // A category with the same name on the target client gives its ID, so that
                        // category is updated. With no match, the ID is 0 and the save creates it.
                        if (destinationCategory != null)
                        {
                            category.CategoryID = destinationCategory.CategoryID;
                        }
                        else
                        {
                            // 0 stands for NEW_RECORD in copy category
                            category.CategoryID = 0;
                        }
                        // Points the category at the target client before it is saved.
                        category.ClientID = client.ID;

                        // A failed license lookup is ignored, and the category keeps whatever
                        // LicenseID it already had.
                        try
                        {
                            category.LicenseID = m_oAppObject.GetUserLicense(LicensedModules.Contracts.ToString());
                        }
                        catch (Exception)
                        {
                            // don't care
                        }
                        // Saves this one category. It is then read back by name with First to get
                        // its ID on the target client; if it cannot be found, the exception ends
                        // the whole copy through the outer catch.
                        InstallationCategoryList saveCat = new InstallationCategoryList() { category };
                        // Users flagged as Manufacturer save through the SQL remote data access;
                        // all others use the default remote data access.
                        if (m_oAppObject.User.Manufacturer)
                        {
                            m_oAppObject.RemoteDataAccessSQL.SaveInstallationCategoryList(saveCat);
                        }
                        else
                        {
                            m_oAppObject.RemoteDataAccess.SaveInstallationCategoryList(saveCat);
                        }
                        // Get the reloaded category id after adding
                        category.CategoryID = InstallationChargeHelper.GetInstallationCategories(m_oAppObject, client.ID, category.CategoryName, false).Where(
                            c => c.CategoryName == category.CategoryName).First().CategoryID;

                        // Each charge is tied to the target category's ID before it is saved.
                        foreach (InstallationCharge charge in category.Charges)
                        {
                            // Reassign the IgCatID & CatID with the proper new values
                            charge.CategoryID = category.CategoryID;
                            // The source ID is cleared first so that a charge missing on the
                            // target is saved as new rather than keeping an ID from the source
                            // client.
                            charge.ChargeID = 0;

                            // A charge with the same exact name on the target client gives its ID,
                            // so the save overwrites it.
                            InstallationCharge destinationCharge = InstallationChargeHelper.GetInstallationChargesAll(m_oAppObject, client.ID, charge.ChargeName).Where(
                                c => c.ChargeName == charge.ChargeName).FirstOrDefault();
                            if (destinationCharge != null)
                            {
                                charge.ChargeID = destinationCharge.ChargeID;
                            }

                            // Add or edit charge
                            InstallationChargeHelper.SaveInstallationCharge(m_oAppObject, charge);
                            // Counts each charge saved, across all clients.
                            chargesCopied++;
                        }
                    }

                    // The locks are released only after every category for this client has been
                    // saved; then the client is counted.
                    InstallationChargeHelper.RemoveLock(m_oAppObject, clientLock);
                    InstallationChargeHelper.RemoveLock(m_oAppObject, clientUOMLock);
                    clientCopied++;
                }
                // Reports the totals, then a success line, to the status control.
                DisplayMessage(string.Format(GeneralUIResources.Strings.CopyComplete, chargesCopied, clientCopied, m_oAppObject.AppConfig.SystemNameClientPlural.ToLower()));
                DisplayMessage(GeneralUIResources.Strings.CopySucceeded);
            }
            catch (Exception e)
            {
                // Tries to release the most recently taken pair of locks; any error here is
                // dropped so the original failure is still reported.
                try
                {
                    InstallationChargeHelper.RemoveLock(m_oAppObject, clientLock);
                    InstallationChargeHelper.RemoveLock(m_oAppObject, clientUOMLock);
                }
                catch (Exception)
                {
                    // don't care
                }

                // The totals show how far the copy got before the failure, followed by a failure
                // line and the exception text.
                DisplayMessage(string.Format(GeneralUIResources.Strings.CopyComplete, chargesCopied, clientCopied, m_oAppObject.AppConfig.SystemNameClientPlural.ToLower()));
                DisplayMessage(GeneralUIResources.Strings.CopyFailed);
                DisplayMessage(e.Message);
            }
            // Enables the step-three buttons once the copy ends, whether it succeeded or failed.
            btnReturnToClients.IsEnabled = true;
            btnClose.IsEnabled = true;
            // Clearing the flag lets OnClosing allow the window to close again.
            m_bInCopyProgress = false;
        }

        /// <summary>
        /// Raised by the client picker; Copy is enabled only while at least one client is selected.
        /// </summary>
        void m_oSelectedClient_SelectItemsCountChangedEvent()
        {
            btnCopyCharges.IsEnabled = m_oSelectedClient.SelectedItems.Count > 0;
        }

        /// <summary>
        /// Closing is cancelled while a copy is running and allowed at any other time.
        /// </summary>
        protected override void OnClosing(System.ComponentModel.CancelEventArgs e)
        {
            e.Cancel = m_bInCopyProgress;
        }
        #endregion
        #endregion
    }
}
