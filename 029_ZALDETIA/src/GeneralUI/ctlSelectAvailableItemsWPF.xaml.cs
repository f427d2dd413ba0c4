/*
 * Lets the user move items between an available list and a selected list. Init binds the two
 * ObservableCollections as the ItemsSource of the two ListViews, so changing a collection updates
 * its view. The Add and Remove buttons move the highlighted items across, re-sort the target list
 * by ToString, and then raise SelectItemsCountChangedEvent. Items are matched by Equals when
 * removed, and SelectedItems returns a copy of the selected side.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows.Controls;


namespace ZALDETIA.GeneralUI
{
    /// <summary>
    /// Interaction logic for ctlSelectAvailableItemsWPF.xaml
    /// </summary>
    public partial class ctlSelectAvailableItemsWPF : UserControl
    {
        private ObservableCollection<object> m_oDataSource = new ObservableCollection<object>();
        private ObservableCollection<object> m_oSelectedSource = new ObservableCollection<object>();

        public ctlSelectAvailableItemsWPF()
        {
            this.InitializeComponent();
        }

        public delegate void SelectedItemsCountChangedEventHandler();
        /// <summary>
        /// Raised after each Add or Remove click whose list has a non-null selection, without
        /// checking whether any item actually moved.
        /// </summary>
        public event SelectedItemsCountChangedEventHandler SelectItemsCountChangedEvent;

        public List<object> SelectedItems
        {
            get
            {
                return m_oSelectedSource.ToList();
            }
        }

        public string TitleForAvailable
        {
            get
            {
                return this.tbAvailableItems.Text;
            }
            set
            {
                // Null or empty titles are ignored and the current text is kept.
                if (!string.IsNullOrEmpty(value))
                {
                    this.tbAvailableItems.Text = value;
                }
            }
        }

        public string TitleForSelected
        {
            get
            {
                return this.tbSelectedItems.Text;
            }
            set
            {
                if (!string.IsNullOrEmpty(value))
                {
                    this.tbSelectedItems.Text = value;
                }
            }
        }

        /// <summary>
        /// A null list is treated as empty. Both collections are cleared first, so repeated calls
        /// replace the contents rather than append to them. Unlike Init(List&lt;object&gt;), this
        /// overload does not apply styles.
        /// </summary>
        public void Init<T>(List<T> avaliableListDataSource, List<T> assignedListDataSource)
        {
            m_oDataSource.Clear();
            m_oSelectedSource.Clear();

            if (avaliableListDataSource != null)
            {
                foreach (T avaliable in avaliableListDataSource)
                {
                    m_oDataSource.Add(avaliable);
                }
            }

            if (assignedListDataSource != null)
            {
                foreach (T assigned in assignedListDataSource)
                {
                    m_oSelectedSource.Add(assigned);
                }
            }

            this.lvAvailableItems.ItemsSource = m_oDataSource;
            this.lvSelectedItems.ItemsSource = m_oSelectedSource;
        }

        /// <summary>
        /// Puts every item on the available side and empties the selected side, then applies the
        /// shared styles. A null list throws, because foreach runs on it directly.
        /// </summary>
        public void Init(List<object> dataSource)
        {
            m_oDataSource.Clear();
            m_oSelectedSource.Clear();

            foreach (object item in dataSource)
            {
                m_oDataSource.Add(item);
            }

            this.lvAvailableItems.ItemsSource = m_oDataSource;
            this.lvSelectedItems.ItemsSource = m_oSelectedSource;

            ApplyStyle();
        }

        private void btnAdd_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            if (this.lvAvailableItems.SelectedItems != null)
            {
                AddOrRemoveItems(this.lvAvailableItems, true);
                if (SelectItemsCountChangedEvent != null)
                {
                    SelectItemsCountChangedEvent.Invoke();
                }
            }
        }

        private void btnRemove_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            if (this.lvSelectedItems.SelectedItems != null)
            {
                AddOrRemoveItems(this.lvSelectedItems, false);
                if (SelectItemsCountChangedEvent != null)
                {
                    SelectItemsCountChangedEvent.Invoke();
                }
            }
        }

        private void lvAvailableItems_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (this.lvAvailableItems.SelectedItems != null)
            {
                // The button is enabled only while at least one item is highlighted.
                this.btnAdd.IsEnabled = this.lvAvailableItems.SelectedItems.Count > 0;
            }
        }

        private void lvSelectedItems_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (this.lvSelectedItems.SelectedItems != null)
            {
                this.btnRemove.IsEnabled = this.lvSelectedItems.SelectedItems.Count > 0;
            }
        }

        private void AddOrRemoveItems(ListView listView, bool isAdd)
        {
            List<object> selectedItems = new List<object>();

            // 沒加toList的話foreach listView.SelectedItems 會是空的, 推測是listView.SelectedItems會是WeakReference參考，等到list改變reference會被刪除/改變，導致沒有reference。
            foreach (var selectedItem in listView.SelectedItems)
            {
                selectedItems.Add(selectedItem);
            }

            // Remove deletes only the first item equal to each moved one, so a duplicated value
            // leaves a copy behind.
            foreach (var selectedItem in selectedItems)
            {
                if (isAdd)
                {
                    m_oDataSource.Remove(selectedItem);
                }
                else
                {
                    m_oSelectedSource.Remove(selectedItem);
                }
            }

            if (isAdd)
            {
                // The lists are merged, then rebuilt in ToString order: selected ["Beta"] plus
                // moved ["Gamma", "Alpha"] gives ["Alpha", "Beta", "Gamma"]. Clearing and
                // re-adding keeps the same collection instance, so the ListView binding stays in
                // place.
                List<object> data = m_oSelectedSource.ToList();
                data.AddRange(selectedItems);

                m_oSelectedSource.Clear();
                data.OrderBy(x => x.ToString()).ToList().ForEach(o => m_oSelectedSource.Add(o));
            }
            else
            {
                List<object> data = m_oDataSource.ToList();
                data.AddRange(selectedItems);

                m_oDataSource.Clear();
                data.OrderBy(x => x.ToString()).ToList().ForEach(o => m_oDataSource.Add(o));
            }
        }

        /// <summary>
        /// Styles are looked up by key from the shared InstallationChargeStyleDictionary instance
        /// returned by GetOrCreate.
        /// </summary>
        private void ApplyStyle()
        {
            InstallationChargeStyleDictionary schData = InstallationChargeStyleDictionary.GetOrCreate(null);

            this.tbAvailableItems.Style = schData["BaseTextBlock"];

            this.tbSelectedItems.Style = schData["BaseTextBlock"];

            this.btnAdd.Style = schData["BaseButtonNavigation"];

            this.btnRemove.Style = schData["BaseButtonNavigation"];
        }
    }
}
