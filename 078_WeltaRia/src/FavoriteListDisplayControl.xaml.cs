/*
 * Lists favorites in a sortable grid, with a description and preview pane for the selected row,
 * and lets the host edit or delete them. Initialize must be called first, since it supplies the
 * list, the application object used for network, user and store access, the programming points and
 * the Windows Forms owner of the edit dialog. Selection changes refresh the pane and are forwarded
 * through MyFavoriteSelected. A double-click on a row opens the edit dialog, while a double-click
 * elsewhere resets the column widths. A header click sorts by that column and flips the direction
 * on repeated clicks.
 */
using System;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using ZALDETIA.CommonLibrary.UI;
using WeltaRia;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using WeltaRia.ProgrammingPoints;
using WF =  System.Windows.Forms;

namespace WeltaRia
{
    /// <summary>
    /// Interaction logic for FavoriteListDisplayControl.xaml
    /// </summary>
    public partial class FavoriteListDisplayControl : UserControl
    {

        #region members
        /// <summary>
        /// The header last sorted and its direction; lvLineItems_Click uses them to flip the
        /// direction on a repeat click and to clear the old arrow.
        /// </summary>
        GridViewColumnHeader m_lastHeaderClicked = null;
        ListSortDirection m_lastDirection = ListSortDirection.Ascending;

        /// <summary>
        /// Owner window for the edit dialog, set in Initialize after the rows are loaded.
        /// </summary>
        System.Windows.Forms.Form m_ParentForm { get; set; }

        CommonLibrary.Favorites m_oFavoriteList;
        clsApplicationObject m_oAppObject;
        AProgrammingPoints m_oProgrammingPoints;

        /*
         * This member is supposed to protect the contol from loading its child (the Manage Favorites dialog)
         * twice. 
         */
        bool m_bDisableDoubleClick = false;
        /// <summary>
        /// Formatted text of the client column header, kept so that a header click can be matched
        /// back to the ClientName property.
        /// </summary>
        string m_PrimaryClientColumnHeader = null;

        #endregion

        #region interface
        public FavoriteListDisplayControl()
        {
            InitializeComponent();

            // Holds an empty list until Initialize replaces it; no rows are loaded here.
            m_oFavoriteList = new CommonLibrary.Favorites();
        }

        public void Initialize(CommonLibrary.Favorites favorites, clsApplicationObject appObject, AProgrammingPoints programmingPoint, WF.Form parentForm)
        {
            m_oFavoriteList = favorites;
            m_oAppObject = appObject;
            m_oProgrammingPoints = programmingPoint;

            LoadFavorites(lvLineItems);

            m_ParentForm = parentForm;

            //Column Headers
            var oGridView = (GridView)lvLineItems.View;
            oGridView.Columns[0].Header = CenterpointQuoteControlsResources.Strings.Name;
            // The client column title includes the configured singular client name, and the text
            // is kept for sorting.
            m_PrimaryClientColumnHeader =
                String.Format(CenterpointQuoteControlsResources.Strings.PrimaryClient,
                              m_oAppObject.AppConfig.SystemNameClientSingular);
            oGridView.Columns[1].Header = m_PrimaryClientColumnHeader;

            gbxDescription.Header = CenterpointQuoteControlsResources.Strings.Description;
            gbxImageView.Header = CenterpointQuoteControlsResources.Strings.Preview;
            
        }

        public event FavoritesWindows.MyFavoritesUserControlEventHandlerWPF MyFavoriteSelected;

        public bool DisableDoubleClick
        {
            get { return m_bDisableDoubleClick; }
            set { m_bDisableDoubleClick = value; }
        }

        /*
         * End of interface
         */
        #endregion

        #region public methods
        public CommonLibrary.Favorite GetSelectedFavorite()
        {
            CommonLibrary.Favorite oRetFavorite = null;

            // With several rows selected, SelectedItem is the first selected one; the cast relies
            // on every row coming from m_oFavoriteList through LoadFavorites.
            if(lvLineItems.SelectedItem != null)
            {
                oRetFavorite = (CommonLibrary.Favorite)lvLineItems.SelectedItem;
            }

            return oRetFavorite;
        }
        #endregion Desc

        #region helper methods

        private void LoadFavorites(ListView lvLineItems)
        {
            // Rebuilds the rows from m_oFavoriteList and selects the first row when the list is
            // not empty, so GetSelectedFavorite and EditFavorite have a row to work on.
            lvLineItems.Items.Clear();
            foreach (var item in m_oFavoriteList)
                lvLineItems.Items.Add(item);

            if (lvLineItems.Items.Count > 0)
                lvLineItems.SelectedIndex = 0;
        }

        private void lvLineItems_MouseDoubleClick(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            // Don't allow double-clicking in certain circumstances
            if (m_bDisableDoubleClick)
                return;

            bool bIsControl = true;
            // Walks up the visual tree from the clicked element until it reaches lvLineItems.
            // Finding a ListViewItem on the way means a row was double-clicked; otherwise the
            // click hit a header or empty space.
            DependencyObject dObject = (DependencyObject)e.OriginalSource;

            while (dObject != null && dObject != lvLineItems)
            {
                if (dObject.GetType() == typeof(ListViewItem))
                {
                    bIsControl = false;
                    break;
                }

                dObject = VisualTreeHelper.GetParent(dObject);
            }

            if (!bIsControl)
            {
                // Editing needs the network; without it, an error box titled with the favorites
                // name is shown instead.
                if (m_oAppObject.NetworkIsAvailable)
                    EditFavorite();
                else
                    MessageBox.Show(CenterpointQuoteControlsResources.Strings.NetworkConnectionUnavailable,
                                    m_oAppObject.AppConfig.MyFavoritesName,
                                    MessageBoxButton.OK, MessageBoxImage.Error);
            }
            else
            {
                //allow the list to return to the column auto width.
                var oGridView = (GridView)lvLineItems.View;
                foreach (GridViewColumn oColumn in oGridView.Columns)
                {
                    // A NaN width makes each GridViewColumn size to its content again after manual
                    // resizing.
                    oColumn.Width = double.NaN;
                }
            }
        }

        /// <summary>
        /// Opens the edit dialog modally for the selected favorite, owned by the Windows Forms
        /// parent, and disposes it at the end of the using block. After a completed save, the same
        /// object is put back at its index and the list refreshed so the changed fields show.
        /// </summary>
        public void EditFavorite()
        {
            if (lvLineItems.SelectedItem != null)
            {
                CommonLibrary.Favorite oEditSelectedItem = (CommonLibrary.Favorite) lvLineItems.SelectedItem;

                using (var oFavoritesWindow = new FavoritesWindows(m_oAppObject, m_oProgrammingPoints, m_ParentForm))
                {
                    oFavoritesWindow.InitializedEditFavorite(oEditSelectedItem);

                    //sets the WPF modal dialog to the owner of the win form
                    UIHelper.SetWPFWindowWithWinFormsParentWindow(oFavoritesWindow, m_ParentForm);

                    oFavoritesWindow.ShowDialog();

                    if (oFavoritesWindow.SaveFavoriteCompleted)
                    {
                        lvLineItems.Items[lvLineItems.SelectedIndex] = oEditSelectedItem;
                        lvLineItems.Items.Refresh();
                    }
                }
            }
        }

        /// <summary>
        /// After a Yes to the confirmation, each selected favorite is deleted from the remote
        /// store, SQL for manufacturer users, and then from the local store. The rows themselves
        /// are not removed from lvLineItems here.
        /// </summary>
        public void DeleteSelectedFavorites()
        {
            if (lvLineItems.SelectedItems.Count > 0)
            {
                if (MessageBox.Show(CenterpointQuoteControlsResources.Strings.AreYouSureYouWantToDeleteTheSelectedItemS, 
                                    CenterpointQuoteControlsResources.Strings.Confirmation, MessageBoxButton.YesNo) ==
                    MessageBoxResult.Yes)
                {
                    foreach (CommonLibrary.Favorite oFavoriteProduct in lvLineItems.SelectedItems)
                    {
                        if(m_oAppObject.User.Manufacturer)
                            m_oAppObject.RemoteDataAccessSQL.DeleteFavorite(oFavoriteProduct.FavoriteID, oFavoriteProduct.UserID);
                        else
                            m_oAppObject.RemoteDataAccess.DeleteFavorite(oFavoriteProduct.FavoriteID, oFavoriteProduct.UserID);

                        m_oAppObject.LocalDataAccess.DeleteFavorite(oFavoriteProduct.FavoriteID, oFavoriteProduct.UserID);
                    }
                }
            }
        }
        #region ListView and BitmapImage handling

        /// <summary>
        /// Without a LineItemMaster the previous preview stays; DisplayInformationOnSelectedItem
        /// clears it only when nothing is selected.
        /// </summary>
        private void DisplayImage(CommonLibrary.Favorite favorite)
        {
            if (favorite.LineItemMaster != null)
            {
                var oBitmapImage = new BitmapImage();
                oBitmapImage.BeginInit();
                oBitmapImage.StreamSource = ZALDETIA.CommonLibrary.UI.ImageHelpers.CreateImage(favorite);//stream
                oBitmapImage.EndInit();
                imgPreviewImage.Source = oBitmapImage;
            }
        }

        private void DisplayInformationOnSelectedItem()
        {
            CommonLibrary.Favorite selectedItem = null;

            if (lvLineItems.SelectedItem != null)
            {
                selectedItem = (CommonLibrary.Favorite)lvLineItems.SelectedItem;

                txtDescription.Text = selectedItem.Description;

                DisplayImage(selectedItem);
            }
            else
            {
                //nothing selected
                txtDescription.Text = string.Empty;
                imgPreviewImage.Source = null;
            }
        }

        /// <summary>
        /// Refreshes the pane, then passes the same sender and arguments on to MyFavoriteSelected
        /// subscribers.
        /// </summary>
        private void lvLineItems_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            DisplayInformationOnSelectedItem();

            //because this user control is contained in another user control, all events need to be handled here.
            if (MyFavoriteSelected != null) 
                MyFavoriteSelected(sender,e);
        }

        #endregion

        #region sorting the list view

        /// <summary>
        /// Sorts through the default collection view of the items, with sortBy taken as a property
        /// name. Existing sort descriptions are cleared first, so only one column sorts at a time.
        /// </summary>
        private void Sort(string sortBy, ListSortDirection direction)
        {
            var dataView = System.Windows.Data.CollectionViewSource.GetDefaultView(lvLineItems.Items);

            dataView.SortDescriptions.Clear();
            var sd = new SortDescription(sortBy, direction);
            dataView.SortDescriptions.Add(sd);
            dataView.Refresh();
        }

        private void lvLineItems_Click(object sender, RoutedEventArgs e)
        {
            GridViewColumnHeader headerClicked =
              e.OriginalSource as GridViewColumnHeader;
            ListSortDirection direction;

            // Padding headers, the filler past the last column, are ignored. A new header sorts
            // ascending and a repeat click flips the direction: clicking Name, Name, then client
            // gives ascending, descending, then ascending on the client column.
            if (headerClicked != null &&
              headerClicked.Role != GridViewColumnHeaderRole.Padding)
            {
                if (headerClicked != m_lastHeaderClicked)
                {
                    direction = ListSortDirection.Ascending;
                }
                else
                {
                    if (m_lastDirection == ListSortDirection.Ascending)
                    {
                        direction = ListSortDirection.Descending;
                    }
                    else
                    {
                        direction = ListSortDirection.Ascending;
                    }
                }

                string header = headerClicked.Column.Header as string;

                //sort by ClientName (special case) doing this because the column header was revised
                //to say "Customer"/"Primary Client"
                if(String.Compare(header,m_PrimaryClientColumnHeader,true) == 0)
                {
                    header = "ClientName";
                }

                Sort(header, direction);

                // The arrow templates are looked up in the lvLineItems resources, and a missing
                // key yields a null template.
                if (direction == ListSortDirection.Ascending)
                {
                    headerClicked.Column.HeaderTemplate =
                      lvLineItems.Resources["HeaderTemplateArrowUp"] as DataTemplate;
                }
                else
                {
                    headerClicked.Column.HeaderTemplate =
                      lvLineItems.Resources["HeaderTemplateArrowDown"] as DataTemplate;
                }

                // Remove arrow from previously sorted header
                if (m_lastHeaderClicked != null && m_lastHeaderClicked != headerClicked)
                {
                    m_lastHeaderClicked.Column.HeaderTemplate = null;
                }


                m_lastHeaderClicked = headerClicked;
                m_lastDirection = direction;
            }
        }


        #endregion

        #endregion
    }
}
