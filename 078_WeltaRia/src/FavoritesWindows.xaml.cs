/*
 * A WPF window that shows, adds, edits, copies or overwrites a user's favorites, with the mode set
 * before it is shown. A caller first calls one of the Initialized methods to set m_UserAction and
 * the working Favorite; the Loaded handler then sets texts, and UIUpdateOnUserAction puts either
 * the single-favorite view or the list view into UserControlPanel. From list mode, Add, Copy and
 * Edit each open a second instance of this window modally in a save-type mode, and refresh the
 * list when that child reports SaveFavoriteCompleted. Reads and writes go to the SQL remote store
 * for manufacturer users, and otherwise to the remote or local store depending on the network and
 * the local-data flag. Saving runs through ValidateBeforeSaveFavorite, from the Save button or
 * from the unsaved-changes prompt on closing.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;

using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;
using ZALDETIA.ApplicationObject;
using WeltaRia.ProgrammingPoints;


using Application = System.Windows.Application;
using ParadigmLineItem = ZALDETIA.CommonLibrary.Quotation.clsLineItem;
using MessageBox = System.Windows.MessageBox;

namespace WeltaRia
{
	/// <summary>
	/// Interaction logic for FavoritesWindows.xaml
	/// </summary>
    public partial class FavoritesWindows : WPFWindowWrapper , System.IDisposable
    {
        #region Private Members

        /// <summary>
        /// Application object that gives access to the current user, configuration, network state
        /// and the data access layers used throughout the window.
        /// </summary>
        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// Detail view of the one favorite being added, edited or saved. It is placed in
        /// UserControlPanel in those modes and re-initialized after a successful configure.
        /// </summary>
        private FavoriteDisplayControl m_FavoriteProductView;
        private AProgrammingPoints m_oProgrammingPoints;
        /// <summary>
        /// List view of all favorites. Its selection drives button state and name filling, and its
        /// selected row is the target when overwriting.
        /// </summary>
        private FavoriteListDisplayControl m_ListFavoriteProductView;
        /// <summary>
        /// Favorite being worked on. It starts as an empty object and is replaced by the object
        /// passed to an Initialized method, which is held by reference.
        /// </summary>
        private Favorite m_oFavorite;
        /// <summary>
        /// Favorites shown in the list view. LoadAllFavorites either replaces this collection or
        /// fills it in place, depending on the data source.
        /// </summary>
        private Favorites m_oFavoriteList;
        /// <summary>
        /// Current mode. It is set by the Initialized methods and changed by the Save As and
        /// Overwrite radio buttons, and nearly every handler branches on it.
        /// </summary>
        private FavoriteActions m_UserAction;
        /// <summary>
        /// Favorite count, refreshed by GetFavoriteCountInformation each time UIUpdateOnUserAction
        /// runs.
        /// </summary>
        private int m_iFavoriteCount;
        /// <summary>
        /// Client IDs linked to the user. Filled only in save-type modes and used to decide whether
        /// client search stays enabled.
        /// </summary>
        private List<Guid> m_UserClients;
        /// <summary>
        /// True when a positive configured maximum is at or below the current count. It blocks Add,
        /// forces the Overwrite choice and makes saving ask for confirmation.
        /// </summary>
        private bool m_IsAtOrBeyondMaximumFavoriteCount;
        /// <summary>
        /// Set by InitializedMyFavorite. When true, non-manufacturer users read counts and lists
        /// from the local store even with the network available.
        /// </summary>
        private bool m_IsLocalDataUpTodate;
        // Monitor modification on favorite item
        private bool m_IsUserModifyItem;
        /// <summary>
        /// Set by SaveFavorite so that closing after a save skips the unsaved-changes prompt.
        /// </summary>
        private bool m_IsFavoriteSaved;

        #endregion

        #region Public Members

        /// <summary>
        /// Win Forms owner, passed on to child windows and the list control so their dialogs are
        /// parented to it.
        /// </summary>
        private System.Windows.Forms.Form m_ParentForm { get; set; }
        /// <summary>
        /// Read by the opening window after ShowDialog returns. It becomes true only when
        /// ValidateBeforeSaveFavorite has saved.
        /// </summary>
        public bool SaveFavoriteCompleted { get; set; }
       
        /// <summary>
        /// Signature of the list control's MyFavoriteSelected event, handled below.
        /// </summary>
        public delegate void MyFavoritesUserControlEventHandlerWPF(object sender, SelectionChangedEventArgs e);

        #endregion

        #region Constructor

        /// <summary>
        /// Builds both views and empty favorite objects but does not set the mode, so one of the
        /// Initialized methods must be called before the window is shown.
        /// </summary>
        public FavoritesWindows(clsApplicationObject appObject,
            AProgrammingPoints programmingPoint, System.Windows.Forms.Form parentForm)
        {
            InitializeComponent();

            m_ListFavoriteProductView = new FavoriteListDisplayControl();
            // Subscribed here, before any list is loaded, so selection changes are seen from the
            // first LoadAllFavorites on.
            m_ListFavoriteProductView.MyFavoriteSelected +=
                    new MyFavoritesUserControlEventHandlerWPF(m_ListFavoriteProductView_MyFavoriteSelected);

            m_FavoriteProductView = new FavoriteDisplayControl();

            m_oFavorite = new Favorite();
            m_oFavoriteList = new Favorites();

            m_oAppObject = appObject;
            m_oProgrammingPoints = programmingPoint;
            
            SetIconFromWinFormsIcon(appObject.AppConfig.ApplicationIconActual);
            SaveFavoriteCompleted = false;
            m_ParentForm = parentForm;
            m_UserClients = new List<Guid>();

            m_IsUserModifyItem = false;
            m_IsFavoriteSaved = false;
        }

        #endregion
        /// <summary>
        /// Only forces a garbage collection and releases no fields itself. Implementing IDisposable
        /// lets the child windows below be created in using blocks.
        /// </summary>
        public void Dispose()
        {
            GC.Collect();
        }

        #region User Control Events

        /// <summary>
        /// Provides functionality for the Button or ToolBar controls that may or may not be enabled
        /// based on the selected LineItemMaster.
        /// </summary>
        private void m_ListFavoriteProductView_MyFavoriteSelected(object sender, SelectionChangedEventArgs e)
        {
            // In list mode, Copy and Edit act on a single favorite, so they are disabled whenever
            // more than one row is selected. Delete is not touched here.
            if (m_UserAction == FavoriteActions.ViewFavorites)
            {
                if (m_ListFavoriteProductView.lvLineItems.SelectedItems.Count > 1)
                {
                    btnCopy.IsEnabled = false;
                    btnEdit.IsEnabled = false;
                }
                else
                {
                    btnCopy.IsEnabled = true;
                    btnEdit.IsEnabled = true;
                }
            }

            // In overwrite mode, selecting a row copies its name into the name box.
            // IsFavoriteNameUnique then sees the unchanged name and skips the store check.
            if (m_UserAction == FavoriteActions.OverWiteFavorite)
            {
                //Only allow 1 selection.
                if (m_ListFavoriteProductView.lvLineItems.SelectedItem != null)
                {
                    Favorite tempFav = (Favorite)m_ListFavoriteProductView.lvLineItems.SelectedItem;
                    txtName.Text = tempFav.Name;
                }
            }
        }

        #endregion

        /// <summary>
        /// Provides functionality to set all the form's controls with text.
        /// </summary>
        private void SetAllControlsText()
        {
            // Tooltips are formatted with the configured singular name for a favorite.
            lblNew.Content = CenterpointQuoteControlsResources.Strings.NewShortcutKey;
            btnAdd.ToolTip = string.Format(CenterpointQuoteControlsResources.Strings.AddANewFavorite,
                m_oAppObject.AppConfig.MyFavoritesNameSingular);

            lblCopy.Content = CenterpointQuoteControlsResources.Strings.CopyShortcutKey;
            btnCopy.ToolTip = string.Format(CenterpointQuoteControlsResources.Strings.CopyAnExistingFavorite,
                m_oAppObject.AppConfig.MyFavoritesNameSingular);

            lblEdit.Content = CenterpointQuoteControlsResources.Strings.EditShortcutKey;
            btnEdit.ToolTip = string.Format(CenterpointQuoteControlsResources.Strings.EditAnExistingFavorite,
                m_oAppObject.AppConfig.MyFavoritesNameSingular);

            lblDelete.Content = CenterpointQuoteControlsResources.Strings.DeleteShortcutKey;
            btnDelete.ToolTip = string.Format(CenterpointQuoteControlsResources.Strings.DeleteAnExistingFavorite,
                m_oAppObject.AppConfig.MyFavoritesNameSingular);

            radSaveAs.Content = CenterpointQuoteControlsResources.Strings.SaveAs;
            radOverwrite.Content = CenterpointQuoteControlsResources.Strings.Overwrite;
            btnConfigureUnit.Content = CenterpointQuoteControlsResources.Strings.ConfigurUnit;
            btnConfigureUnit.ToolTip = string.Format(
                CenterpointQuoteControlsResources.Strings.ConfigureTheUnitForYourFavorite,
                m_oAppObject.AppConfig.MyFavoritesNameSingular);

            btnSave.Content = CenterpointQuoteControlsResources.Strings.SaveShortcutKey;

            // The cancel button reads Close in list mode, where nothing is edited. This depends on
            // m_UserAction, so the method must run after an Initialized call, as it does from
            // Loaded.
            if (m_UserAction == FavoriteActions.ViewFavorites)
            {
                btnCancel.Content = CenterpointQuoteControlsResources.Strings.CloseShortcutKey;
            }
            else
            {
                btnCancel.Content = CenterpointQuoteControlsResources.Strings.CancelShortcutKey;
            }

            lblName.Content = CenterpointQuoteControlsResources.Strings.Name;

            lblClient.Content = string.Format(CenterpointQuoteControlsResources.Strings.PrimaryClient,
                m_oAppObject.AppConfig.SystemNameClientSingular);
        }

        /// <summary>
        /// Provides functionality to set the action that the user will perform when calling this form.
        /// </summary>
        public void InitializedMyFavorite(Guid userID, bool isLocalDateUpToDate)
        {
            // The userID argument is not stored. The date flag chooses between local and remote
            // reads in LoadAllFavorites and GetFavoriteCountInformation.
            m_UserAction = FavoriteActions.ViewFavorites;
            m_IsLocalDataUpTodate = isLocalDateUpToDate;
        }

        public void InitializedAddFavorite(Favorite oFavorite)
        {
            // Mode is set on both the favorite and the window. The favorite then gets the current
            // user and that user's default client, with the client name read from the SQL store
            // for manufacturers and from the remote store otherwise.
            oFavorite.UserAction = FavoriteActions.NewFavorite;
            m_UserAction = FavoriteActions.NewFavorite;

            m_oFavorite = oFavorite;
            m_oFavorite.UserID = m_oAppObject.User.UserID;
            m_oFavorite.ClientID = m_oAppObject.User.ClientDefaultID;

            if (m_oAppObject.User.Manufacturer)
            {
                m_oFavorite.ClientName = m_oAppObject.RemoteDataAccessSQL.GetClientName(m_oAppObject.User.ClientDefaultID);
            }
            else
            {
                string clientName = string.Empty;
                m_oAppObject.RemoteDataAccess.GetClientName(m_oAppObject.User.ClientDefaultID, out clientName);
                m_oFavorite.ClientName = clientName;
            }
        }

        public void InitializedEditFavorite(Favorite oFavorite)
        {
            // Edit mode works on the passed object; btnEdit_Click passes a clone of the selected
            // row.
            oFavorite.UserAction = FavoriteActions.EditFavorite;
            m_UserAction = FavoriteActions.EditFavorite;
            m_oFavorite = oFavorite;
        }

        public void InitializedSaveFavorite(Favorite oFavorite)
        {
            // Save mode, used for copies. The window then shows the Save As and Overwrite choices.
            oFavorite.UserAction = FavoriteActions.SaveFavorite;
            m_UserAction = FavoriteActions.SaveFavorite;
            m_oFavorite = oFavorite;
        }

        #region Controls Events

        private void FavoritesWindows_Loaded(object sender, RoutedEventArgs e)
        {
            // Texts are set before layout, and both read m_UserAction.
            SetAllControlsText();
            UIUpdateOnUserAction();
        }

        /// <summary>
        /// Provides functionality to hide the overflow on ToolBar control.
        /// </summary>
        private void ToolBar_Loaded(object sender, RoutedEventArgs e)
        {
            // Hides the toolbar's overflow part, found by name in its template. If the template
            // has no element named OverflowGrid, nothing changes.
            ToolBar toolBar = sender as ToolBar;
            var overflowGrid = toolBar.Template.FindName("OverflowGrid", toolBar) as FrameworkElement;

            if (overflowGrid != null)
            {
                overflowGrid.Visibility = Visibility.Collapsed;
            }
        }

        /// <summary>
        /// Provides functionality for the different types of UI visibility based on the
        /// action the user performs.
        /// </summary>
        private void UIUpdateOnUserAction()
        {
            // The count is refreshed first because the limit flag it sets drives the list load in
            // save mode and the radio buttons at the end.
            GetFavoriteCountInformation();

            lblClient.Content = string.Format(CenterpointQuoteControlsResources.Strings.PrimaryClient,
                m_oAppObject.AppConfig.SystemNameClientSingular);

            if (m_UserAction == FavoriteActions.EditFavorite || m_UserAction == FavoriteActions.SaveFavorite ||
                m_UserAction == FavoriteActions.NewFavorite || m_UserAction == FavoriteActions.SaveFavoriteAdmin)
            {
                // Replaces m_UserClients with the clients linked to the current user, used by the
                // client search check below.
                m_oAppObject.RemoteDataAccess.GetUsersToClients(out m_UserClients, m_oAppObject.User.UserID);

                m_FavoriteProductView.Initialize(m_oFavorite);

                UserControlPanel.Children.Clear();
                UserControlPanel.Children.Add(m_FavoriteProductView);

                ToolBarOption.Visibility = Visibility.Collapsed;

                txtClient.IsEnabled = false;

                txtClient.Text = m_oFavorite.ClientName;
                txtName.Text = m_oFavorite.Name;

                // Save modes hide the configure panel. At the limit only overwrite is possible, so
                // the list is loaded at once and replaces the detail view just added.
                if (m_UserAction == FavoriteActions.SaveFavorite || m_UserAction == FavoriteActions.SaveFavoriteAdmin)
                {
                    Title = string.Format(
                        CenterpointQuoteControlsResources.Strings.SaveAsFavorite,
                        m_oAppObject.AppConfig.MyFavoritesNameSingular);
                    ConfigurePanel.Visibility = Visibility.Collapsed;

                    if (m_IsAtOrBeyondMaximumFavoriteCount)
                    {
                        LoadAllFavorites();
                    }
                }
                else if (m_UserAction == FavoriteActions.EditFavorite)
                {
                    Title = string.Format(CenterpointQuoteControlsResources.Strings.EditFavoriteTitle,
                        m_oAppObject.AppConfig.MyFavoritesNameSingular);
                    RadioButtonPanel.Visibility = Visibility.Collapsed;
                }
                else if (m_UserAction == FavoriteActions.NewFavorite)
                {
                    Title = string.Format(CenterpointQuoteControlsResources.Strings.AddNewFavoriteTitle,
                        m_oAppObject.AppConfig.MyFavoritesNameSingular);
                    RadioButtonPanel.Visibility = Visibility.Collapsed;
                }

                //The user has no other client than the selected one.
                if (m_UserClients.Count <= 1 && m_UserClients.Contains(m_oFavorite.ClientID))
                {
                    btnClientSearch.IsEnabled = false;
                }
            }
            else if (m_UserAction == FavoriteActions.ViewFavorites)
            {
                // List mode hides every save-related panel and enables the row buttons only when
                // the count is above zero.
                LoadAllFavorites();

                Title = m_oAppObject.AppConfig.MyFavoritesName;
                RadioButtonPanel.Visibility = Visibility.Collapsed;
                ConfigurePanel.Visibility = Visibility.Collapsed;
                btnSave.Visibility = Visibility.Hidden;

                FavoriteInfoPanel.Visibility = Visibility.Collapsed;
                if (m_iFavoriteCount <= 0)
                {
                    btnCopy.IsEnabled = false;
                    btnEdit.IsEnabled = false;
                    btnDelete.IsEnabled = false;
                }
                else
                {
                    btnCopy.IsEnabled = true;
                    btnEdit.IsEnabled = true;
                    btnDelete.IsEnabled = true;
                }
            }

            // Setting IsChecked in code does not raise Click, so m_UserAction is not changed here.
            // ValidateBeforeSaveFavorite checks the limit flag on its own.
            if (m_IsAtOrBeyondMaximumFavoriteCount)
            {
                radOverwrite.IsChecked = true;
                radSaveAs.IsEnabled = false;
            }
            else
            {
                radSaveAs.IsChecked = true;
            }
        }

        private void btnCopy_Click(object sender, RoutedEventArgs e)
        {
            // Copies the selected favorite and opens a child window in save mode. The list is
            // refreshed only when the child reports a completed save.
            if (m_oAppObject.NetworkIsAvailable)
            {
                Favorite tabFavorite = m_ListFavoriteProductView.GetSelectedFavorite();
                if (tabFavorite != null)
                {
                    Favorite newFav = tabFavorite.Copy();

                    using (FavoritesWindows frmSaveFavorites = new FavoritesWindows(m_oAppObject
                    , m_oProgrammingPoints, m_ParentForm))
                    {
                        frmSaveFavorites.InitializedSaveFavorite(newFav);
                        UIHelper.SetWPFWindowWithWinFormsParentWindow(frmSaveFavorites, m_ParentForm);
                        frmSaveFavorites.ShowDialog();
                        if (frmSaveFavorites.SaveFavoriteCompleted)
                        {
                            UIUpdateOnUserAction();
                        }
                    }
                }
            }
            else
            {
                MessageBox.Show(CenterpointQuoteControlsResources.Strings.NetworkConnectionUnavailable,
                    Title, MessageBoxButton.OK, MessageBoxImage.Stop);
            }
        }

        private void btnAdd_Click(object sender, RoutedEventArgs e)
        {
            // The network and limit checks run before a child window is opened in add mode with a
            // new, empty favorite.
            if (m_oAppObject.NetworkIsAvailable == false)
            {
                MessageBox.Show(CenterpointQuoteControlsResources.Strings.NetworkConnectionUnavailable,
                Title, MessageBoxButton.OK, MessageBoxImage.Stop);
                return;
            }

            if (m_IsAtOrBeyondMaximumFavoriteCount)
            {
                MessageBox.Show(CenterpointQuoteControlsResources.Strings.YouHaveReachedTheMaximumAllowedNumberOfItems,
                    Title, MessageBoxButton.OK, MessageBoxImage.Warning);
                return;
            }

            Favorite tabFavorite = new Favorite();
            using (FavoritesWindows frmSaveFavorites = new FavoritesWindows(m_oAppObject
            , m_oProgrammingPoints, m_ParentForm))
            {
                frmSaveFavorites.InitializedAddFavorite(tabFavorite);
                UIHelper.SetWPFWindowWithWinFormsParentWindow(frmSaveFavorites, m_ParentForm);
                frmSaveFavorites.ShowDialog();
                if (frmSaveFavorites.SaveFavoriteCompleted)
                {
                    UIUpdateOnUserAction();
                }
            }
        }

        private void btnEdit_Click(object sender, RoutedEventArgs e)
        {
            if (m_oAppObject.NetworkIsAvailable)
            {
                Favorite tabFavorite = m_ListFavoriteProductView.GetSelectedFavorite();

                if (tabFavorite != null)
                {
                    Favorite tabFavoriteEdit = new Favorite();
                    // The favorite created on the line above is replaced at once by the clone of
                    // the selected row.
                    tabFavoriteEdit = tabFavorite.Clone();

                    using (FavoritesWindows frmSaveFavorites = new FavoritesWindows(m_oAppObject
                    , m_oProgrammingPoints, m_ParentForm))
                    {
                        frmSaveFavorites.InitializedEditFavorite(tabFavoriteEdit);
                        UIHelper.SetWPFWindowWithWinFormsParentWindow(frmSaveFavorites, m_ParentForm);
                        frmSaveFavorites.ShowDialog();
                        if (frmSaveFavorites.SaveFavoriteCompleted)
                        {
                            UIUpdateOnUserAction();
                        }
                    }
                }
            }
            else
            {
                MessageBox.Show(CenterpointQuoteControlsResources.Strings.NetworkConnectionUnavailable,
                    Title, MessageBoxButton.OK, MessageBoxImage.Stop);
            }
        }

        private void btnDelete_Click(object sender, RoutedEventArgs e)
        {
            if (m_oAppObject.NetworkIsAvailable)
            {
                // The list control deletes the selected rows, then the full UI update runs so the
                // count, limit flag and buttons reflect the deletion.
                m_ListFavoriteProductView.DeleteSelectedFavorites();
                UIUpdateOnUserAction();
            }
            else
            {
                MessageBox.Show(CenterpointQuoteControlsResources.Strings.NetworkConnectionUnavailable,
                    Title, MessageBoxButton.OK, MessageBoxImage.Stop);
            }
        }

        private void btnCancel_Click(object sender, RoutedEventArgs e)
        {
            // Close raises Closing, so CloseFormValidation still runs and may keep the window
            // open.
            Close();
        }

        private void lvLineItems_MouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            // Opens a child window in edit mode for a newly created Favorite. The child's
            // SaveFavoriteCompleted is not read afterwards.
            Favorite tabFavoriteEdit = new Favorite();
            using (FavoritesWindows frmSaveFavorites =
                new FavoritesWindows(m_oAppObject, m_oProgrammingPoints, m_ParentForm))
            {
                frmSaveFavorites.InitializedEditFavorite(tabFavoriteEdit);
                UIHelper.SetWPFWindowWithWinFormsParentWindow(frmSaveFavorites, m_ParentForm);
                frmSaveFavorites.ShowDialog();
            }
        }

        private void radSaveAs_Click(object sender, RoutedEventArgs e)
        {
            // Returns to save mode, restores the detail view in the panel and re-enables
            // double-click on the list.
            if (radSaveAs.IsChecked == true)
            {
                m_UserAction = FavoriteActions.SaveFavorite;
                m_oFavorite.UserAction = FavoriteActions.SaveFavorite;
                UserControlPanel.Children.Clear();
                UserControlPanel.Children.Add(m_FavoriteProductView);
                m_ListFavoriteProductView.DisableDoubleClick = false;
            }
        }

        private void radOverwrite_Click(object sender, RoutedEventArgs e)
        {
            if (radOverwrite.IsChecked == true)
            {
                // Single selection gives one target row. The list replaces the detail view, and
                // double-click on it is turned off.
                m_ListFavoriteProductView.lvLineItems.SelectionMode = SelectionMode.Single;
                m_UserAction = FavoriteActions.OverWiteFavorite;
                m_oFavorite.UserAction = FavoriteActions.OverWiteFavorite;
                LoadAllFavorites();
                m_ListFavoriteProductView.DisableDoubleClick = true;
            }
        }

        #endregion

        #region Helper Functions

        /// <summary>
        /// Provides functionality to load all the user favorites list.
        /// </summary>
        private void LoadAllFavorites()
        {
            // Clearing first matters for the remote path, which fills the existing collection in
            // place. The SQL and local paths return a new collection instead.
            m_oFavoriteList.Clear();

            if (m_oAppObject.User.Manufacturer)
            {
                m_oFavoriteList = m_oAppObject.RemoteDataAccessSQL.GetAllUserFavorites(
                                        m_oAppObject.User.UserID, true, true);
            }
            else
            {
                if ((m_IsLocalDataUpTodate == false) && (m_oAppObject.NetworkIsAvailable))
                {
                    m_oAppObject.RemoteDataAccess.GetAllUserFavorites(m_oAppObject.User.UserID, m_oFavoriteList, true);
                }
                else
                {
                    m_oFavoriteList = m_oAppObject.LocalDataAccess.GetAllUserFavorites(
                                            m_oAppObject.User.UserID, true, true);
                }
            }

            // The list view gets the loaded favorites and is swapped into the panel, replacing
            // whichever view was shown.
            m_ListFavoriteProductView.Initialize(m_oFavoriteList, m_oAppObject, m_oProgrammingPoints, m_ParentForm);
            UserControlPanel.Children.Clear();
            UserControlPanel.Children.Add(m_ListFavoriteProductView);
        }

        /// <summary>
        /// Provides functionality to get the total user favorites count and 
        /// information if it is at or beyond the maximum allowed count. 
        /// </summary>

        private void GetFavoriteCountInformation()
        {
            // Uses the same source rules as LoadAllFavorites; the remote call writes the count
            // through ref.
            if (m_oAppObject.User.Manufacturer)
            {
                m_iFavoriteCount = m_oAppObject.RemoteDataAccessSQL.GetUserFavoriteCount(m_oAppObject.User.UserID);
            }
            else
            {
                if ((m_oAppObject.NetworkIsAvailable) && (m_IsLocalDataUpTodate == false))
                {
                    m_oAppObject.RemoteDataAccess.GetUserFavoriteCount(m_oAppObject.User.UserID, ref m_iFavoriteCount);
                }
                else
                {
                    m_iFavoriteCount = m_oAppObject.LocalDataAccess.GetUserFavoriteCount(m_oAppObject.User.UserID);
                }
            }

            int maxFavs = m_oAppObject.AppConfig.MaxMyFavorites;
            // A maximum of 20 with 20 favorites gives true, and with 19 gives false. A maximum of
            // zero or below never sets the flag, so it means no limit.
            m_IsAtOrBeyondMaximumFavoriteCount = (maxFavs > 0) && (maxFavs <= m_iFavoriteCount);
        }

        private void btnConfigureUnit_Click(object sender, RoutedEventArgs e)
        {
            // A client is required because the allowed brands are looked up for the favorite's
            // client. A configure that returns false leaves an earlier true in place.
            if (!string.IsNullOrEmpty(txtClient.Text))
            {
                // The result is added to the flag. A cancelled reconfigure keeps the unsaved
                // marker set by an earlier one.
                m_IsUserModifyItem = ConfigureNewOrEditLIM() || m_IsUserModifyItem;
            }
            else
            {
                MessageBox.Show(string.Format(CenterpointQuoteControlsResources.Strings.PrimaryClientCannotBeBlank,
                m_oAppObject.AppConfig.SystemNameClientSingular), Title, MessageBoxButton.OK, MessageBoxImage.Stop);
            }
        }

        private bool ConfigureNewOrEditLIM()
        {
            bool rVal = false;
            List<Int32> oBrandIDs = null;
            // Only an empty brand list stops the configure; a null result passes this check.
            oBrandIDs = m_oAppObject.DataAccess.GetBrandsAllowed(m_oAppObject.AppConfig.BrandFilter,
                m_oAppObject.User.UserID, m_oFavorite.ClientID, true);

            if (oBrandIDs != null && oBrandIDs.Count <= 0)
            {
                MessageBox.Show(CenterpointQuoteControlsResources.Strings.ThereAreCurrentlyNoBrandsAvailable,
                    Title, MessageBoxButton.OK, MessageBoxImage.Stop);
                return rVal;
            }

            // Newest window-and-door configurator. Its PK version, ID and version are stamped on
            // the LIM in both branches below.
            ConfiguratorStruct tabConfiguratorStruct = m_oAppObject.LocalDataAccess.GetNewestVersion(
                m_oAppObject.LocalDataAccess.GetConfiguratorID(ConfiguratorTypes.WindowAndDoor));

            clsLineItemMaster tabLineItemMaster = new clsLineItemMaster();

            //This is the first time we are setting the line item master.
            if (m_UserAction == FavoriteActions.NewFavorite && m_oFavorite.LineItemMaster == null)
            {
                tabLineItemMaster.ProductKnowledgeVer = tabConfiguratorStruct.PKVersion;
                tabLineItemMaster.ConfiguratorID = tabConfiguratorStruct.ConfiguratorID;
                tabLineItemMaster.ConfiguratorVersion = tabConfiguratorStruct.Version;
                tabLineItemMaster.CallConfiguratorOnQtyChange = false;
                tabLineItemMaster.BrandID = -1;
            }
            else //This is editing an existing line item master.
            {
                // The edit path changes the favorite's own LIM object before the configurator is
                // called.
                tabLineItemMaster = m_oFavorite.LineItemMaster;
                tabLineItemMaster.ProductKnowledgeVer = tabConfiguratorStruct.PKVersion;
                tabLineItemMaster.ConfiguratorID = tabConfiguratorStruct.ConfiguratorID;
                tabLineItemMaster.ConfiguratorVersion = tabConfiguratorStruct.Version;
            }

            CallConfigurator clsCallConfigurator = null;

            ConfiguratorStructList configStructList;

            //Build the configurator hashtable.
            //We need to make sure we are getting the spawn terms for the configurator,
            //so we shouldn't use the stored info in the appObject.
            configStructList = m_oAppObject.LocalDataAccess.GetAllConfigurators(true, false, false);
            // Keyed by ConfiguratorID. Hashtable.Add throws if two configurators share an ID.
            Hashtable configuratorStructCollection = new Hashtable();
            foreach (ConfiguratorStruct config in configStructList)
            {
                configuratorStructCollection.Add(config.ConfiguratorID, config);
            }

            clsQuotation tabQuote = new clsQuotation();
            tabQuote.ClientID = m_oFavorite.ClientID;
            tabQuote.BrandsAllowed = oBrandIDs;

            clsCallConfigurator = new CallConfigurator(tabConfiguratorStruct,
                            m_oAppObject, m_oProgrammingPoints, tabQuote, configuratorStructCollection);
            // Handle of this WPF window, passed to the configurator as its parent.
            clsCallConfigurator.ParentWindowHandle = new System.Windows.Interop.WindowInteropHelper(this).Handle;
            clsCallConfigurator.UseLatestPK = true; // This must be done so that the pk version doesn't come from the lim

            // Same condition as the earlier branch, so the new-LIM path here matches the object
            // built there.
            if (m_UserAction == FavoriteActions.NewFavorite && m_oFavorite.LineItemMaster == null)
            {
                //Create params needed to create the new lim.
                CallConfiguratorNewParams tabParams = new CallConfiguratorNewParams();
                tabParams.LineItemMaster = tabLineItemMaster;

                //Call configurator to create new lim.
                rVal = clsCallConfigurator.NewLineItemMasterSingle(tabParams);
                if (rVal)
                {
                    m_oFavorite.LineItemMaster = tabParams.LineItemMaster;
                }
            }
            else //Edit existing lim.
            {
                //Create params needed to edit the lim.
                CallConfiguratorEditParams tabParams = new CallConfiguratorEditParams();
                tabParams.LineItemMaster = tabLineItemMaster;

                //Call configurator to edit the lim.
                rVal = clsCallConfigurator.CallConfiguratorEditLineItemMaster(tabParams);
                if (rVal)
                {
                    m_oFavorite.LineItemMaster = tabParams.LineItemMaster;
                }
            }

            //We need to update the lim info.
            if (rVal)
            {
                m_oFavorite.BrandID = m_oFavorite.LineItemMaster.BrandID;

                //Update to favorites full object.
                m_oFavorite.UpdateFavorite();
                m_FavoriteProductView.Initialize(m_oFavorite);

                UserControlPanel.Children.Clear();
                UserControlPanel.Children.Add(m_FavoriteProductView);
            }

            // False when no brands are allowed or the configurator returns false; the caller
            // combines it into m_IsUserModifyItem.
            return rVal;
        }

        private void btnClientSearch_Click(object sender, RoutedEventArgs e)
        {
            // Uses the SQL store; non-manufacturer users also get the remote store through
            // Initialized.
            frmSelectClient clientSelectDialog = new frmSelectClient(m_oAppObject.AppConfig, m_oAppObject.AppConfig.ApplicationIconActual
                , m_oAppObject.RemoteDataAccessSQL, false, false, false);

            if (m_oAppObject.User.Manufacturer == false)
            {
                clientSelectDialog.Initialized(m_oAppObject.User.Manufacturer, m_oAppObject.User.UserID, m_oAppObject.RemoteDataAccess);
            }

            clientSelectDialog.ShowDialog();

            //This updated the client information.
            if (clientSelectDialog.SelectedClientNameGuid != null)
            {
                txtClient.Text = clientSelectDialog.SelectedClientNameGuid.ClientName;
                m_oFavorite.ClientID = clientSelectDialog.SelectedClientNameGuid.ClientID;
                m_oFavorite.ClientName = clientSelectDialog.SelectedClientNameGuid.ClientName;
            }
        }

        /// <summary>
        /// Provides functionality to validate before saving the favorite.
        /// </summary>
        private void btnSave_Click(object sender, RoutedEventArgs e)
        {
            // The window closes only when validation saved. Closing then skips the prompt because
            // m_IsFavoriteSaved is set.
            if (ValidateBeforeSaveFavorite())
            {
                Close();
            }
        }

        /// <summary>
        /// Provides functionality to save the favorite to the database.
        /// </summary>
        private void SaveFavorite(Favorite favorite)
        {
            // The timestamp is set before writing. Manufacturer users write only to the SQL store;
            // others write remotely and then locally unless FavoriteID is 0.
            m_IsFavoriteSaved = true;
            favorite.LastUpdatedDate = System.DateTime.Now;

            // Don't save to local data if manufacturer since they don't need to do that.  This will speed up their save process
            if (m_oAppObject.User.Manufacturer)
            {
                m_oAppObject.RemoteDataAccessSQL.SaveFavorite(favorite);
                // Don't cache for manufacturer users.
            }
            else
            {
                m_oAppObject.RemoteDataAccess.SaveFavorite(favorite);

                // Don't save favorites that have been deleted.
                if (favorite.FavoriteID != 0)
                {
                    m_oAppObject.LocalDataAccess.SaveFavorite(favorite);
                }
            }
        }

        /// <summary>
        /// Provides functionality for making sure the favorite name is unique.
        /// </summary>
        /// <returns></returns>
        private bool IsFavoriteNameUnique()
        {
            // Names are compared case-insensitively. Editing "Door A" into "door a" counts as
            // unique without asking the store, and so does overwriting with the selected row's
            // name.
            bool isFavoriteUnique = false;

            //Skip checking if the user is editing the same favorite and did not
            //chane its name.
            if (m_UserAction == FavoriteActions.EditFavorite &&
                m_oFavorite.Name.ToLower() == txtName.Text.ToLower())
            {
                isFavoriteUnique = true;
            }

            //Skip checking if the user is over writing the same favorite and did not
            //chane its name.
            if (m_UserAction == FavoriteActions.OverWiteFavorite && m_ListFavoriteProductView.lvLineItems.SelectedItem != null &&
                ((Favorite)m_ListFavoriteProductView.lvLineItems.SelectedItem).Name.ToLower() == txtName.Text.ToLower())
            {
                isFavoriteUnique = true;
                
            }

            //Do validation.
            if (isFavoriteUnique == false)
            {
                if (m_oAppObject.User.Manufacturer)
                {
                    isFavoriteUnique = m_oAppObject.RemoteDataAccessSQL.IsFavoriteNameUnique(m_oAppObject.User.UserID, txtName.Text);
                }
                else
                {
                    // The remote check writes its result through ref into the same flag.
                    m_oAppObject.RemoteDataAccess.IsFavoriteNameUnique(m_oAppObject.User.UserID, txtName.Text, ref isFavoriteUnique);
                }
            }

            return isFavoriteUnique;
        }

        private void WPFWrapper_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Cancelling the event keeps the window open.
            if (!CloseFormValidation())
            {
                e.Cancel = true;
            }
        }

        private bool CloseFormValidation()
        {
            // The prompt appears only when nothing was saved and either the unit was configured or
            // the name or client text differs from the favorite. Save returns the validation
            // result, Cancel keeps the window open, and Don't Save lets it close.
            bool IsInputValidForProcess = true;

            //Prevent prompting the message box if the favorite had been saved
            if (m_IsFavoriteSaved == false)
            {
                //This validation only applies to user who can modify the favorite item or
                //user who didn' modify the favorite item but modify the name or primary client
                if ( (m_IsUserModifyItem) ||
                    ( (m_oFavorite.Name != txtName.Text) || 
                       (m_oFavorite.ClientName != txtClient.Text)))
                {
                    FENMEROMessageBox msgBox = new FENMEROMessageBox();
                    msgBox.Caption = Title;
                    msgBox.Text = CenterpointQuoteControlsResources.Strings.ThereAreUnsavedChangesOnThisFormDoYouWantToSaveBeforeProceeding;
                    msgBox.Icon = StandardMessageBoxIcons.Warning;

                    FENMEROMessageBoxButton btnSave = new FENMEROMessageBoxButton();
                    btnSave.Text = CenterpointQuoteControlsResources.Strings.Save;
                    btnSave.Value = "Save";
                    msgBox.AddButton(btnSave);

                    FENMEROMessageBoxButton btnDontSave = new FENMEROMessageBoxButton();
                    btnDontSave.Text = CenterpointQuoteControlsResources.Strings.DontSaveButtonLabel;
                    btnDontSave.Value = "DontSave";
                    msgBox.AddButton(btnDontSave);

                    FENMEROMessageBoxButton btnCancel = new FENMEROMessageBoxButton();
                    btnCancel.Text = CenterpointQuoteControlsResources.Strings.Cancel;
                    btnCancel.Value = "Cancel";
                    msgBox.AddButton(btnCancel);

                    string rv = msgBox.Show();

                    if (rv == btnSave.Value)
                    {
                        IsInputValidForProcess = ValidateBeforeSaveFavorite();
                    }
                    else if (rv == btnCancel.Value)
                    {
                        IsInputValidForProcess = false;
                    }
                }
            }

            return IsInputValidForProcess;
        }

        /// <summary>
        /// Provides functionality for checking all the forms requirements.
        /// </summary>
        /// <returns></returns>
        private bool ValidateBeforeSaveFavorite()
        {
            // Checks run in order: network, name, client, a configured LIM, a unique name and a
            // length of at most 50. The first failure shows its message and returns false; a
            // 51-character name shows TheNameIsTooLong.
            bool rVal = false;
            if (m_oAppObject.NetworkIsAvailable)
            {
                if (!string.IsNullOrEmpty(txtName.Text))
                {
                    if (!string.IsNullOrEmpty(txtClient.Text))
                    {
                        if (m_oFavorite.LineItemMaster != null)
                        {
                            if (IsFavoriteNameUnique())
                            {
                                if (txtName.Text.Length <= 50)
                                {
                                    bool isSuccessSave = true;

                                    // The name is written to the favorite before any overwrite
                                    // confirmation is asked.
                                    m_oFavorite.Name = txtName.Text;

                                    // Confirmation is asked when overwriting or at the limit,
                                    // except in edit mode. Any answer but No proceeds. At the
                                    // limit in save mode with a row selected, Yes saves over that
                                    // row, while No leaves nothing saved and returns false.
                                    if (m_UserAction == FavoriteActions.OverWiteFavorite ||
                                        m_IsAtOrBeyondMaximumFavoriteCount)
                                    {
                                        if (m_UserAction != FavoriteActions.EditFavorite)
                                        {
                                            isSuccessSave = false;
                                            if (MessageBox.Show(
                                                string.Format(CenterpointQuoteControlsResources.Strings.AreYouSureYouWantToOverwriteTheSelectedFavorite,
                                                m_oAppObject.AppConfig.MyFavoritesNameSingular),
                                                CenterpointQuoteControlsResources.Strings.Confirmation,
                                                MessageBoxButton.YesNo) != MessageBoxResult.No)
                                            {
                                                // Overwrite takes the ID of the row selected in the
                                                // list, so the saved favorite replaces that row. If
                                                // no row is selected, nothing is saved.
                                                Favorite selectedFavorite = m_ListFavoriteProductView.GetSelectedFavorite();
                                                if (selectedFavorite != null)
                                                {
                                                    m_oFavorite.FavoriteID = selectedFavorite.FavoriteID;
                                                    m_oFavorite.UserAction = FavoriteActions.OverWiteFavorite;
                                                    isSuccessSave = true;
                                                }
                                            }
                                        }
                                    }
                                    if (isSuccessSave)
                                    {
                                        // Both flags become true together, and the opening window
                                        // reads SaveFavoriteCompleted after its dialog returns.
                                        SaveFavorite(m_oFavorite);
                                        rVal = SaveFavoriteCompleted = true;
                                    }
                                }
                                else
                                {
                                    MessageBox.Show(CenterpointQuoteControlsResources.Strings.TheNameIsTooLong, Title,
                                    MessageBoxButton.OK, MessageBoxImage.Stop);
                                }
                            }
                            else
                            {
                                MessageBox.Show(CenterpointQuoteControlsResources.Strings.DuplicateFavoriteName, Title,
                                    MessageBoxButton.OK, MessageBoxImage.Stop);
                            }

                        }
                        else
                        {
                            MessageBox.Show(CenterpointQuoteControlsResources.Strings.PleaseConfigureAUnit, Title,
                                MessageBoxButton.OK, MessageBoxImage.Stop);
                        }
                    }
                    else
                    {
                        MessageBox.Show(string.Format(CenterpointQuoteControlsResources.Strings.PrimaryClientCannotBeBlank,
                            m_oAppObject.AppConfig.SystemNameClientSingular), Title, MessageBoxButton.OK, MessageBoxImage.Stop);
                    }
                }
                else
                {
                    MessageBox.Show(CenterpointQuoteControlsResources.Strings.NameCannotBeBlank, Title, MessageBoxButton.OK, MessageBoxImage.Stop);
                }
            }
            else
            {
                MessageBox.Show(CenterpointQuoteControlsResources.Strings.NetworkConnectionUnavailable, Title, MessageBoxButton.OK, MessageBoxImage.Stop);
            }
            return rVal;
        }

        #endregion
    }
}
