// The WPF line item list that WPFLineItemControl hosts in its ElementHost (missing from the part; written from its
// callers in 232, 078 and 009): the column header above a list of LineItemDisplayData rows, one row per line item
// master and, when a master has several lines and children are shown, one per visible line item. It keeps the
// selection, passes the rows' events on to the host and lets the custom line item regions know what changed.
namespace DorroTo.LineItemControl
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.IO;
    using System.Linq;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Data;
    using System.Windows.Interop;
    using System.Windows.Markup;
    using System.Windows.Media;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Brands;
    using ZALDETIA.CommonLibrary.Quotation;
    using ZALDETIA.CustomUIFramework.Events;
    using WeltaRia.ProgrammingPoints;
    using DorroTo.LineItemControl.CustomUI;

    public class WPFLineItemContainer : UserControl
    {
        #region Static options and styles

        /// <summary>
        /// The view and child-line choice the user last left a quote with; the next container starts from it.
        /// Cleared (null) when the preferences change, so the next container takes the user's preferred view again.
        /// </summary>
        public static LineItemViewOptions LineItemViewOption { get { return LineItemViewOptions.Kept; } set { LineItemViewOptions.Kept = value; } }

        /// <summary>
        /// The styles and brushes the rows and header use (see StyleHelper); built once by BuildStyleDictionary,
        /// dropped (null) when they must be built again.
        /// </summary>
        public static ResourceDictionary Styles { get; set; }

        /// <summary>
        /// The file in the style folder whose styles override the built-in ones (the Custom... keys StyleHelper reads).
        /// </summary>
        private const string CustomStylesFileName = "LineItemControlStyles.xaml";

        /// <summary>
        /// Builds the shared styles: the row brushes the list items read (HightlightedLine, SelectedBackgroundBrush,
        /// SelectedItemColor), merged with the custom styles file of styleFolder when there is one.
        /// </summary>
        public static void BuildStyleDictionary(bool forceSoftwareRender, bool rebuild, string styleFolder)
        {
            if (forceSoftwareRender)
            {
                RenderOptions.ProcessRenderMode = RenderMode.SoftwareOnly;
            }
            if (Styles != null && !rebuild)
            {
                return;
            }

            ResourceDictionary styles = new ResourceDictionary();
            Color highlight = SystemColors.HighlightColor;
            LinearGradientBrush highlighted = new LinearGradientBrush(Color.FromArgb(0x40, highlight.R, highlight.G, highlight.B),
                                                                      Color.FromArgb(0x80, highlight.R, highlight.G, highlight.B), 90.0);
            highlighted.Freeze();
            SolidColorBrush selected = new SolidColorBrush(Color.FromArgb(0xA0, highlight.R, highlight.G, highlight.B));
            selected.Freeze();
            styles["HightlightedLine"] = highlighted;
            styles["SelectedBackgroundBrush"] = selected;
            styles["SelectedItemColor"] = selected;

            if (!string.IsNullOrEmpty(styleFolder))
            {
                string customFile = Path.Combine(styleFolder, CustomStylesFileName);
                if (File.Exists(customFile))
                {
                    using (FileStream stream = File.OpenRead(customFile))
                    {
                        styles.MergedDictionaries.Add((ResourceDictionary)XamlReader.Load(stream));
                    }
                }
            }
            Styles = styles;
        }

        #endregion

        #region Fields

        private readonly ObservableCollection<LineItemDisplayData> m_oRows = new ObservableCollection<LineItemDisplayData>();
        private readonly LineItemDisplayDataList m_oLineItemCollection;
        private readonly WPFLineItemHeaderControl m_oHeader;
        private readonly WPFLineItemControlListView m_oListView;
        private readonly IEventAggregator m_oCustomRegionEvents = new EventAggregator();
        private LineItemControlSharedResources m_oSharedResources;
        private bool m_bAllowDragAndDrop;
        private bool m_bUseTwoStepPrice;
        private bool m_bTwoStepUser;

        #endregion

        #region Events

        public event LineItemSelectedEventHandler LineItemSelected;
        public event LineItemSelectedEventHandler LineItemDoubleClick;
        public event LineItemSelectedEventHandler LineItemRightClick;
        public event LineItemSelectedEventHandler LineItemDirty;
        public event LineItemEditEventHandler LineItemDataEdited;
        public event LineItemSelectedDragEventHandler LineItemDragIn;
        public event LineItemButtonClickEventHandler LineItemButtonClick;
        public event LineItemIconClickEventHandler LineItemIconClick;
        /// <summary>Raised (after the current event is done) when a row changed which child lines show: the host redisplays the quote.</summary>
        public event EventHandler PerformDeferredDisplayQuote;

        #endregion

        #region Constructor

        public WPFLineItemContainer()
        {
            m_oLineItemCollection = new LineItemDisplayDataList(m_oRows);

            m_oHeader = new WPFLineItemHeaderControl();

            m_oListView = new WPFLineItemControlListView();
            m_oListView.SelectionMode = SelectionMode.Extended;
            m_oListView.HorizontalContentAlignment = HorizontalAlignment.Stretch;
            m_oListView.ItemsPanel = new ItemsPanelTemplate(new FrameworkElementFactory(typeof(WPFVirtualizingStackPanel)));
            VirtualizingStackPanel.SetIsVirtualizing(m_oListView, true);
            ScrollViewer.SetHorizontalScrollBarVisibility(m_oListView, ScrollBarVisibility.Disabled);

            // Each row is drawn by a WPFLineItemDisplayControl whose LineItemInformation is the row's data.
            FrameworkElementFactory rowControl = new FrameworkElementFactory(typeof(WPFLineItemDisplayControl));
            rowControl.SetBinding(WPFLineItemDisplayControl.LineItemInformationProperty, new Binding());
            m_oListView.ItemTemplate = new DataTemplate(typeof(LineItemDisplayData)) { VisualTree = rowControl };
            m_oListView.ItemsSource = m_oRows;
            m_oListView.SelectionChanged += ListView_SelectionChanged;
            m_oListView.Drop += ListView_Drop;

            DockPanel panel = new DockPanel() { LastChildFill = true };
            DockPanel.SetDock(m_oHeader, Dock.Top);
            panel.Children.Add(m_oHeader);
            panel.Children.Add(m_oListView);
            this.Content = panel;
        }

        #endregion

        #region Properties

        public LineItemControlSettings Settings { get; private set; }

        /// <summary>The rows as they are shown, master rows followed by their line rows.</summary>
        public LineItemDisplayDataList LineItemCollection
        {
            get { return m_oLineItemCollection; }
        }

        public WPFLineItemHeaderControl LineItemHeaderControl
        {
            get { return m_oHeader; }
        }

        /// <summary>The row the user (or SelectLineItemMaster) selected last; null when none is.</summary>
        public LineItemDisplayData SelectedLineItem
        {
            get { return m_oListView.SelectedItem as LineItemDisplayData; }
        }

        public int SelectedIndex
        {
            get { return m_oListView.SelectedIndex; }
            set { m_oListView.SelectedIndex = value; }
        }

        /// <summary>The line item masters of the selected rows, each once.</summary>
        public List<Guid> SelectedLineItemIDs
        {
            get { return GetSelectedLines().Select(row => row.LineItemMaster.LineItemMasterID).Distinct().ToList(); }
        }

        /// <summary>Whether rows may be dragged to another place in the list to renumber them.</summary>
        public bool AllowDragAndDropReNumbering
        {
            get { return m_bAllowDragAndDrop; }
            set
            {
                m_bAllowDragAndDrop = value;
                m_oListView.AllowDrop = value;
            }
        }

        /// <summary>Whether the list price shows; kept in the settings the rows and header read.</summary>
        public bool ShowHideListPrice
        {
            get { return Settings != null && Settings.ListPriceVisible; }
            set
            {
                if (Settings != null)
                {
                    Settings.ListPriceVisible = value;
                }
            }
        }

        /// <summary>True while a row runs an edit event (the host then holds back its own reaction to the edit).</summary>
        public bool InEditEvent { get; private set; }

        /// <summary>True while a row shows an edit box for a value the user is typing.</summary>
        public bool EditTextBoxVisible { get; private set; }

        #endregion

        #region Setting up

        /// <summary>
        /// Takes the settings the rows are drawn with and builds the header's columns. The last view the user
        /// chose (LineItemViewOption, at first the user's preferred view) wins over the settings' view.
        /// </summary>
        public void Initialize(LineItemControlSettings settings, bool allowDragAndDrop, bool useTwoStepPrice, bool twoStepUser)
        {
            Settings = settings;
            m_bUseTwoStepPrice = useTwoStepPrice;
            m_bTwoStepUser = twoStepUser;
            AllowDragAndDropReNumbering = allowDragAndDrop;

            // With no view kept yet (or the preferences just changed), the user's preferred view is taken.
            if (LineItemViewOption == null && settings.AppObject != null && settings.AppObject.User != null && settings.AppObject.User.ApplicationPreferences != null)
            {
                LineItemViewOption = new LineItemViewOptions()
                {
                    LineItemControlView = settings.AppObject.User.ApplicationPreferences.LineItemControlView,
                    ShowLineItemChildren = settings.AppObject.User.ApplicationPreferences.ShowChildLineItems
                };
            }
            if (LineItemViewOption != null)
            {
                settings.LineItemControlView = LineItemViewOption.LineItemControlView;
                settings.ShowLineItemChildren = LineItemViewOption.ShowLineItemChildren;
            }

            if (Styles == null)
            {
                BuildStyleDictionary(false, false, null);
            }
            m_oSharedResources = new LineItemControlSharedResources(settings, m_oHeader, Styles, new ResourceDictionary());
            m_oHeader.Initialize(settings, Styles);
        }

        /// <summary>Keeps the current view and child-line choice for the next container (LineItemViewOption).</summary>
        public void SaveStaticOptions()
        {
            if (Settings != null)
            {
                LineItemViewOption = new LineItemViewOptions()
                {
                    LineItemControlView = Settings.LineItemControlView,
                    ShowLineItemChildren = Settings.ShowLineItemChildren
                };
            }
        }

        /// <summary>Builds the header's columns again for the settings' view; previousView is the view the old widths belong to.</summary>
        public void ReDrawColumns(LineItemControlViews previousView)
        {
            m_oHeader.RefreshColumnData(previousView);
        }

        /// <summary>
        /// Notes that the master shows a brand icon; true when this makes the brand icon column appear (the host then
        /// redisplays the quote).
        /// </summary>
        public bool UpdateBrandIconColumn(clsLineItemMaster lineItemMaster)
        {
            if (Settings == null || lineItemMaster == null || Settings.LineItemMasterBrandIcons.Contains(lineItemMaster.LineItemMasterID))
            {
                return false;
            }
            bool columnWasShown = Settings.LineItemMasterBrandIcons.Count > 0;
            CPBrandList brands = Settings.AppObject.DataAccess.GetAllBrands(true);
            foreach (CPBrand brand in brands)
            {
                if (brand.BrandID == lineItemMaster.BrandID && !string.IsNullOrEmpty(brand.ProductTreeImageLocation))
                {
                    Settings.LineItemMasterBrandIcons.Add(lineItemMaster.LineItemMasterID);
                    break;
                }
            }
            return !columnWasShown && Settings.LineItemMasterBrandIcons.Count > 0;
        }

        #endregion

        #region Rows

        /// <summary>Adds the rows of a line item master at the end of the list.</summary>
        public void AddLineItemMaster(clsLineItemMaster lineItemMaster)
        {
            foreach (LineItemDisplayData row in CreateRows(lineItemMaster))
            {
                m_oRows.Add(row);
            }
            m_oCustomRegionEvents.GetEvent<AddLIMCustomRegionEvent>().Publish(lineItemMaster.LineItemMasterID);
        }

        /// <summary>Removes the rows of a line item master.</summary>
        public void DeleteLineItemMaster(clsLineItemMaster lineItemMaster)
        {
            foreach (LineItemDisplayData row in m_oRows.Where(r => r.LineItemMaster.LineItemMasterID == lineItemMaster.LineItemMasterID).ToList())
            {
                RemoveRow(row);
            }
            m_oCustomRegionEvents.GetEvent<DeleteLIMCustomRegionEvent>().Publish(lineItemMaster.LineItemMasterID);
        }

        /// <summary>Builds the rows of a line item master again from the quote, in the same place.</summary>
        public void RefreshLineItemMaster(Guid lineItemMasterID)
        {
            int index = m_oRows.ToList().FindIndex(r => r.LineItemMaster.LineItemMasterID == lineItemMasterID);
            if (index < 0)
            {
                return;
            }
            bool wasSelected = SelectedLineItem != null && SelectedLineItem.LineItemMaster.LineItemMasterID == lineItemMasterID;
            clsLineItemMaster lineItemMaster = m_oRows[index].LineItemMaster;
            if (Settings != null && Settings.Quote != null && Settings.Quote.LineItemMasters.GetLineItemMaster(lineItemMasterID) != null)
            {
                lineItemMaster = Settings.Quote.LineItemMasters.GetLineItemMaster(lineItemMasterID);
            }
            foreach (LineItemDisplayData row in m_oRows.Where(r => r.LineItemMaster.LineItemMasterID == lineItemMasterID).ToList())
            {
                RemoveRow(row);
            }
            foreach (LineItemDisplayData row in CreateRows(lineItemMaster))
            {
                m_oRows.Insert(index++, row);
            }
            if (wasSelected)
            {
                SelectLineItemMaster(lineItemMaster);
            }
            m_oCustomRegionEvents.GetEvent<RefreshLIMCustomRegionEvent>().Publish(lineItemMasterID);
        }

        /// <summary>Prices every row again and redraws it; with a master (and line) given, selects that row afterwards.</summary>
        public void RefreshAllLines(bool clearExistingControls = false, Guid lineItemMasterID = default(Guid), Guid lineItemID = default(Guid))
        {
            foreach (LineItemDisplayData row in m_oRows)
            {
                row.CalculatePrices();
                row.RefreshAllInformation(clearExistingControls);
            }
            if (lineItemMasterID != Guid.Empty)
            {
                LineItemDisplayData row = (lineItemID != Guid.Empty ? m_oLineItemCollection.FindLineItem(lineItemID) : null)
                                          ?? m_oLineItemCollection.FindLineItemMaster(lineItemMasterID);
                if (row != null)
                {
                    m_oListView.SelectedItem = row;
                    m_oListView.ScrollIntoView(row);
                }
            }
            NotifyCustomRegionRefreshAllLines(null);
        }

        /// <summary>Lets the custom line item regions know that every line was refreshed.</summary>
        public void NotifyCustomRegionRefreshAllLines(object payload)
        {
            m_oCustomRegionEvents.GetEvent<RefreshAllLinesCustomRegionEvent>().Publish(payload);
        }

        /// <summary>Removes every row; clearSelection also forgets the selection.</summary>
        public void ClearAllItems(bool clearSelection)
        {
            if (clearSelection)
            {
                m_oListView.UnselectAll();
            }
            foreach (LineItemDisplayData row in m_oRows.ToList())
            {
                RemoveRow(row);
            }
            m_oCustomRegionEvents.GetEvent<ClearAllItemsCustomRegionEvent>().Publish(null);
        }

        private List<LineItemDisplayData> CreateRows(clsLineItemMaster lineItemMaster)
        {
            List<LineItemDisplayData> rows = new List<LineItemDisplayData>();
            List<clsLineItem> lineItems = lineItemMaster.LineItems.Cast<clsLineItem>().ToList();

            // A master with one line shows it on its own row; with several, the master row carries no line.
            rows.Add(CreateRow(lineItemMaster, lineItems.Count == 1 ? lineItems[0] : null, LineItemDisplayType.LineItemMaster));
            if (lineItems.Count > 1 && Settings.ShowLineItemChildren && !Settings.ShowFirstLIOnly)
            {
                foreach (clsLineItem lineItem in lineItems.Where(li => li.ChildLineItemVisible == VisibleFlag.True))
                {
                    rows.Add(CreateRow(lineItemMaster, lineItem, LineItemDisplayType.LineItem));
                }
            }
            return rows;
        }

        private LineItemDisplayData CreateRow(clsLineItemMaster lineItemMaster, clsLineItem lineItem, LineItemDisplayType displayType)
        {
            LineItemDisplayData row = new LineItemDisplayData(lineItemMaster, lineItem, displayType, m_bUseTwoStepPrice, m_bTwoStepUser,
                                                              new LineItemStyle(LineItemViews.QuoteView), m_oSharedResources, m_bAllowDragAndDrop);
            row.LineItemButtonClick += Row_LineItemButtonClick;
            row.LineItemIconClick += Row_LineItemIconClick;
            row.LineItemDoubleClick += Row_LineItemDoubleClick;
            row.LineItemRightClick += Row_LineItemRightClick;
            row.LineItemDirty += Row_LineItemDirty;
            row.LineItemDataEdited += Row_LineItemDataEdited;
            row.LineItemSingleClick += Row_LineItemSingleClick;
            row.RefreshChildLines += Row_RefreshChildLines;
            row.RefreshParentLine += Row_RefreshParentLine;
            row.ChangeChildLineVisibleProperty += Row_ChangeChildLineVisibleProperty;
            row.LineItemControlDataEdit += Row_LineItemControlDataEdit;
            row.LineItemControlDataEditEventInProgress += Row_LineItemControlDataEditEventInProgress;
            return row;
        }

        private void RemoveRow(LineItemDisplayData row)
        {
            m_oRows.Remove(row);
            row.LineItemButtonClick -= Row_LineItemButtonClick;
            row.LineItemIconClick -= Row_LineItemIconClick;
            row.LineItemDoubleClick -= Row_LineItemDoubleClick;
            row.LineItemRightClick -= Row_LineItemRightClick;
            row.LineItemDirty -= Row_LineItemDirty;
            row.LineItemDataEdited -= Row_LineItemDataEdited;
            row.LineItemSingleClick -= Row_LineItemSingleClick;
            row.RefreshChildLines -= Row_RefreshChildLines;
            row.RefreshParentLine -= Row_RefreshParentLine;
            row.ChangeChildLineVisibleProperty -= Row_ChangeChildLineVisibleProperty;
            row.LineItemControlDataEdit -= Row_LineItemControlDataEdit;
            row.LineItemControlDataEditEventInProgress -= Row_LineItemControlDataEditEventInProgress;
            row.Dispose();
        }

        #endregion

        #region Selection

        /// <summary>Selects the row of a line item master (null: selects nothing) and scrolls it into view.</summary>
        public void SelectLineItemMaster(clsLineItemMaster lineItemMaster)
        {
            if (lineItemMaster == null)
            {
                m_oListView.UnselectAll();
                return;
            }
            LineItemDisplayData row = m_oLineItemCollection.FindLineItemMaster(lineItemMaster.LineItemMasterID);
            if (row != null)
            {
                row.SelectedViaCode = true;
                m_oListView.SelectedItem = row;
                m_oListView.ScrollIntoView(row);
            }
        }

        /// <summary>The selected rows in list order.</summary>
        public List<LineItemDisplayData> GetSelectedLines()
        {
            return m_oRows.Where(row => m_oListView.SelectedItems.Contains(row)).ToList();
        }

        /// <summary>Selects again the rows of the given lines and masters (after the list was built anew).</summary>
        public void AddLineItemsToSelectedList(List<clsLineItem> lineItems, List<clsLineItemMaster> lineItemMasters)
        {
            foreach (clsLineItem lineItem in lineItems)
            {
                LineItemDisplayData row = m_oLineItemCollection.FindLineItem(lineItem.LineItemID);
                if (row != null && !m_oListView.SelectedItems.Contains(row))
                {
                    m_oListView.SelectedItems.Add(row);
                }
            }
            foreach (clsLineItemMaster lineItemMaster in lineItemMasters)
            {
                LineItemDisplayData row = m_oLineItemCollection.FindLineItemMaster(lineItemMaster.LineItemMasterID);
                if (row != null && !m_oListView.SelectedItems.Contains(row))
                {
                    m_oListView.SelectedItems.Add(row);
                }
            }
        }

        /// <summary>Takes the focus out of the rows, so a value being typed is committed.</summary>
        public void ForceFocusChange()
        {
            foreach (LineItemDisplayData row in m_oRows)
            {
                WPFLineItemDisplayControl rowControl = row.Parent as WPFLineItemDisplayControl;
                if (rowControl != null)
                {
                    rowControl.ForceLooseFocus();
                }
            }
        }

        private void ListView_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            LineItemDisplayData row = SelectedLineItem;
            if (row != null)
            {
                row.LineItemSelected();
            }
            if (LineItemSelected != null)
            {
                LineItemSelected(row != null ? row.LineItemMaster : null, row != null ? row.LineItem : null);
            }
        }

        #endregion

        #region Row events

        private void Row_LineItemSingleClick(LineItemDisplayData selected)
        {
            if (!m_oListView.SelectedItems.Contains(selected))
            {
                m_oListView.SelectedItem = selected;
            }
        }

        private void Row_LineItemDoubleClick(clsLineItemMaster lineItemMaster, clsLineItem lineItem)
        {
            if (LineItemDoubleClick != null)
                LineItemDoubleClick(lineItemMaster, lineItem);
        }

        private void Row_LineItemRightClick(clsLineItemMaster lineItemMaster, clsLineItem lineItem)
        {
            if (LineItemRightClick != null)
                LineItemRightClick(lineItemMaster, lineItem);
        }

        private void Row_LineItemDirty(clsLineItemMaster lineItemMaster, clsLineItem lineItem)
        {
            if (LineItemDirty != null)
                LineItemDirty(lineItemMaster, lineItem);
        }

        private void Row_LineItemDataEdited(clsLineItemMaster lineItemMaster, clsLineItem lineItem, LineItemEditType editType, LineItemEditedData newData)
        {
            if (LineItemDataEdited != null)
                LineItemDataEdited(lineItemMaster, lineItem, editType, newData);
        }

        private void Row_LineItemButtonClick(CellInformationButtons buttonInformation)
        {
            if (LineItemButtonClick != null)
                LineItemButtonClick(buttonInformation);
        }

        private void Row_LineItemIconClick(IconInformation iconInformation)
        {
            if (LineItemIconClick != null)
                LineItemIconClick(iconInformation);
        }

        private void Row_LineItemControlDataEdit(LineItemDisplayData sender, bool editInProgress)
        {
            EditTextBoxVisible = editInProgress;
        }

        private void Row_LineItemControlDataEditEventInProgress(LineItemDisplayData sender, bool editInProgress)
        {
            InEditEvent = editInProgress;
        }

        /// <summary>Redraws the line rows of the sender's master.</summary>
        private void Row_RefreshChildLines(LineItemDisplayData sender, bool clearExistingControls)
        {
            foreach (LineItemDisplayData row in m_oRows.Where(r => r.IsLineItem && r.LineItemMaster == sender.LineItemMaster).ToList())
            {
                row.RefreshAllInformation(clearExistingControls);
            }
        }

        /// <summary>Redraws the master row of the sender's master.</summary>
        private void Row_RefreshParentLine(LineItemDisplayData sender, bool clearExistingControls)
        {
            LineItemDisplayData masterRow = m_oRows.FirstOrDefault(r => r.IsLineItemMaster && r.LineItemMaster == sender.LineItemMaster);
            if (masterRow != null && masterRow != sender)
            {
                masterRow.RefreshAllInformation(clearExistingControls);
            }
        }

        /// <summary>A master's child lines were shown or hidden: the host redisplays the quote once this event is done.</summary>
        private void Row_ChangeChildLineVisibleProperty(clsLineItemMaster lineItemMaster)
        {
            Dispatcher.BeginInvoke(new Action(() =>
            {
                if (PerformDeferredDisplayQuote != null)
                    PerformDeferredDisplayQuote(this, EventArgs.Empty);
            }));
        }

        /// <summary>Rows dropped on the list: the host moves the dragged rows to the master they were dropped on.</summary>
        private void ListView_Drop(object sender, DragEventArgs e)
        {
            if (!m_bAllowDragAndDrop || LineItemDragIn == null)
            {
                return;
            }
            DependencyObject target = e.OriginalSource as DependencyObject;
            while (target != null && !(target is ListViewItem))
            {
                target = VisualTreeHelper.GetParent(target);
            }
            LineItemDisplayData targetRow = target != null ? ((ListViewItem)target).DataContext as LineItemDisplayData : null;
            ObservableCollection<LineItemDisplayData> dragged = new ObservableCollection<LineItemDisplayData>(GetSelectedLines());
            if (dragged.Count > 0)
            {
                LineItemDragIn(new LineItemDisplayDataList(dragged), targetRow != null ? targetRow.LineItemMaster : null, new ProcessDropEventArgs<LineItemDisplayDataList>());
            }
        }

        #endregion

        /// <summary>Removes every row, lets the custom regions go and saves the header's column widths.</summary>
        public void Dispose()
        {
            ClearAllItems(true);
            m_oCustomRegionEvents.GetEvent<DisposeCustomRegionEvent>().Publish(null);
            if (Settings != null)
            {
                m_oHeader.Dispose();
            }
            m_oListView.SelectionChanged -= ListView_SelectionChanged;
            m_oListView.Drop -= ListView_Drop;
        }
    }
}
