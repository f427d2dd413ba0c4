using System;
using System.Collections.Generic;
using System.Windows.Forms;
using DorroTo.GroupGrid;
using TenTec.Windows.iGridLib;
using DorroTo.GroupGrid.Aggregates;

namespace ZALDETIA.View.ViewGridAdapter
{
    /// <summary>
    /// Adapts the items of a view for presentation in a group grid control.
    /// </summary>
    public class ViewGridAdapter
    {
        /// <summary>
        /// A row's grid key is its index in this list, which FormatValue and the Get*Items methods
        /// use to map rows back to items. Items are therefore only appended; the list is emptied
        /// only through Clear.
        /// </summary>
        private List<ViewItem> m_oGridItems = new List<ViewItem>();
        /// <summary>
        /// Records which page numbers have been loaded since the last Clear. Only the keys are
        /// used.
        /// </summary>
        private Dictionary<int, int> m_oPages = new Dictionary<int, int>();

        public ViewGridAdapter(GroupGridControl Grid)
        {
            this.View = null;
            this.Grid = Grid;
            this.AutoGroup = true;
            // Runs the virtual Init from inside the base constructor, so a subclass's Init runs
            // before that subclass's own constructor body and field initialisers.
            Init();
        }

        /// <summary>
        /// Gets/sets whether or not to automatically group data in the grid based on the 
        /// configuration.
        /// </summary>
        public bool AutoGroup { get; set; }

        /// <summary>
        /// Gets/sets the CheckBoxBehavior object used by the grid.
        /// </summary>
        public CheckBoxBehavior CheckBoxBehavior
        {
            get
            {
                return Grid.CheckBoxBehavior;
            }
            set
            {
                Grid.CheckBoxBehavior = value;
            }
        }

        /// <summary>
        /// Gets/Sets whether or not the groups closes themselves as items are loaded.
        /// </summary>
        public bool CollapseGroupsWhileLoading
        {
            get
            {
                return Grid.CollapseGroupsWhenLoading;
            }
            set
            {
                Grid.CollapseGroupsWhenLoading = value;
            }
        }

        /// <summary>
        /// Gets the Grid to adapt.
        /// </summary>
        protected GroupGridControl Grid { get; set; }

        /// <summary>
        /// Gets/Sets whether or not to include the group control height in the grid area or not
        /// </summary>
        public bool HideGroupBox
        {
            get
            {
                return Grid.HideGroupBox;
            }
            set
            {
                Grid.HideGroupBox = value;
            }
        }

        /// <summary>
        /// Gets/sets the formatter for the grid.
        /// </summary>
        public IGroupGridCellFormatter RowFormatter
        {
            get
            {
                return Grid.RowFormatter;
            }
            set
            {
                Grid.RowFormatter = value;
            }
        }  

        /// <summary>
        /// Gets/sets the status images
        /// </summary>
        public ImageList StatusImages
        {
            get
            {
                return Grid.ImageList;
            }
            set
            {
                Grid.ImageList = value;
            }
        }

        /// <summary>
        /// Gets/sets the view being presented.
        /// </summary>
        public IView View { get; set; }

        /// <summary>
        /// Applies the current group configuration to the grid.
        /// </summary>
        public void ApplyGrouping()
        {
            Grid.Group();
        }

        /// <summary>
        /// Disables painting and sets a property on the grid indicating that data is in the process of loading.
        /// </summary>
        public void BeginLoading()
        {
            Grid.BeginLoading();
        }

        /// <summary>
        /// Disables painting and sets a property on the grid indicating that data is in the process of loading.
        /// </summary>
        public void BeginLoading(string message)
        {
            Grid.BeginLoading(message);
        }

        /// <summary>
        /// Checks all checkable items in the grid.
        /// </summary>
        public void CheckAllItems()
        {
            Grid.CheckAll();
        }

        /// <summary>
        /// Clears the data within the grid and resets grid configuration information.
        /// </summary>
        public void Clear()
        {
            this.Clear(true);
        }

        /// <summary>
        /// Clears the data within the grid and resets grid configuration information.
        /// </summary>
        public void Clear(bool SaveGroupSort)
        {
            this.m_oGridItems.Clear();
            Grid.Clear(SaveGroupSort);
            this.m_oPages.Clear();
        }

        /// <summary>
        /// Clears any checked items from the grid.
        /// </summary>
        public void ClearCheckedItems()
        {
            Grid.UncheckAll();
        }

        /// <summary>
        /// Deselects all items within the grid.
        /// </summary>
        public void ClearSelection()
        {
            Grid.ClearSelection();
        }

        /// <summary>
        /// Resets the sort values of the grid.
        /// </summary>
        public void ResetSort()
        {
            // Resets only the non-group columns that have a sort applied, which leaves the group
            // ordering in place.
            Grid.ResetSort(Grid.Columns.FindAll(c => { return c.SortIndex >= 0 && !c.IsGroup; }));
        }

        /// <summary>
        /// Enables grid painting and sets a property on the grid indicating that data is done loading
        /// </summary>
        public void EndLoading()
        {
            Grid.EndLoading();
        }
        /// <summary>
        /// Gets all elements from the grid.
        /// </summary>
        /// <returns></returns>
        public List<ViewItem> GetAllItems()
        {
            // Returns the live internal list, not a copy. Changes a caller makes to it break the
            // row-index mapping.
            return this.m_oGridItems;
        }

        /// <summary>
        /// Gets all checked items within the grid.
        /// </summary>
        /// <returns></returns>
        public List<ViewItem> GetCheckedItems()
        {
            List<ViewItem> Items = new List<ViewItem>();
            foreach (iGRow GridRow in Grid.CheckedRows)
            {
                // Only rows whose Tag holds an int index are mapped to items; all other rows are
                // skipped.
                if (GridRow.Tag != null && GridRow.Tag.GetType() == typeof(int))
                {
                    Items.Add(this.m_oGridItems[(int)GridRow.Tag]);
                }
            }
            return Items;
        }

        /// <summary>
        /// Gets the first selected iGrid item.
        /// </summary>
        /// <returns></returns>
        public ViewItem GetFirstSelectedItem()
        {
            ViewItem selItem = null;
            if (Grid.SelectedRows.Count > 0)
            {
                for (int i = 0; i < Grid.SelectedRows.Count; i++)
                {
                    if (Grid.SelectedRows[i].Tag != null && Grid.SelectedRows[i].Tag.GetType() == typeof(int))
                    {
                        selItem = this.m_oGridItems[(int)Grid.SelectedRows[i].Tag];
                        break;
                    }
                }
            }
            return selItem;
        }

        /// <summary>
        /// Gets a count of the items.
        /// </summary>
        /// <returns></returns>
        public int GetItemCount()
        {
            return this.m_oGridItems.Count;
        }

        /// <summary>
        /// Gets the last selected iGrid item.
        /// </summary>
        /// <returns></returns>
        public ViewItem GetLastSelectedItem()
        {
            ViewItem selItem = null;
            if (Grid.SelectedRows.Count > 0)
            {
                for (int i = Grid.SelectedRows.Count - 1; i >= 0; i--)
                {
                    if (Grid.SelectedRows[i].Tag != null && Grid.SelectedRows[i].Tag.GetType() == typeof(int))
                    {
                        selItem = this.m_oGridItems[(int)Grid.SelectedRows[i].Tag];
                        break;
                    }
                }
            }
            return selItem;
        }

        /// <summary>
        /// Gets all selected items within the grid.
        /// </summary>
        /// <returns></returns>
        public List<ViewItem> GetSelectedItems()
        {
            List<ViewItem> Items = new List<ViewItem>();
            foreach (iGRow GridRow in Grid.SelectedRows)
            {
                if (GridRow.Tag != null && GridRow.Tag.GetType() == typeof(int))
                {
                    Items.Add(this.m_oGridItems[(int)GridRow.Tag]);
                }
            }
            return Items;
        }

        /// <summary>
        /// Gets the sort description from the grid.
        /// </summary>
        /// <returns></returns>
        public string GetSortDescription()
        {
            return Grid.GetSortDescription();
        }

        public ToolStripItem[] GetToolStripItems()
        {
            return Grid.ToolBarButtons.ToArray();
        }

        /// <summary>
        /// Loads all data from a view into the grid adapter.
        /// </summary>
        /// <param name="View"></param>
        public void LoadData(IView View)
        {
            this.LoadData(View, false);
        }

        /// <summary>
        /// Loads all data from a view into the grid adapter.
        /// </summary>
        /// <param name="View"></param>
        public void LoadData(IView View, bool ApplyFilter)
        {
            this.LoadDataPage(View, ApplyFilter, 1);
        }

        public void LoadDataPage(IView View, int PageNumber)
        {
            LoadDataPage(View, false, PageNumber);
        }

        /// <summary>
        /// Loads a page of data from a view into the grid.
        /// </summary>
        /// <param name="View"></param>
        /// <param name="PageNumber"></param>
        public void LoadDataPage(IView View, bool ApplyFilter, int PageNumber)
        {
            // Reloading a page that is already loaded, or switching to a different view, clears
            // everything first. Otherwise new pages append to the current rows.
            if (this.View != View || m_oPages.ContainsKey(PageNumber))
            {
                //Pages already loaded, or a new view has been loaded, re-initialize
                this.Clear();
                this.View = View;
            }
            // Safe against a duplicate key, because an existing key always triggers the Clear
            // above.
            m_oPages.Add(PageNumber, PageNumber);

            // Every call passes all of the view's items. Items that are already loaded are skipped
            // in UpdateGrid, so only new items are added.
            UpdateGrid(this.View.ViewItems, ApplyFilter);
        }

        /// <summary>
        /// Maps view sort orders to iGrid sort orders.
        /// </summary>
        /// <param name="SortOrder"></param>
        /// <returns></returns>
        public static iGSortOrder MapSortOrder(SortOrder SortOrder)
        {
            // None and any unknown value map to Ascending.
            iGSortOrder Action = iGSortOrder.Ascending;
            switch (SortOrder)
            {
                case SortOrder.Ascending:
                    Action = iGSortOrder.Ascending;
                    break;
                case SortOrder.Descending:
                    Action = iGSortOrder.Descending;
                    break;
                default:
                    Action = iGSortOrder.Ascending;
                    break;
            }
            return Action;
        }

        /// <summary>
        /// Maps view summary types to grid aggregate actions.
        /// </summary>
        /// <param name="SummaryType"></param>
        /// <returns></returns>
        public static AggregateAction MapSummaryToAggregate(ViewFieldSummaryType SummaryType)
        {
            AggregateAction Action;
            switch (SummaryType)
            {
                case ViewFieldSummaryType.none:
                    Action = AggregateAction.None;
                    break;
                case ViewFieldSummaryType.count:   //Count
                    Action = AggregateAction.Count;
                    break;
                case ViewFieldSummaryType.min:   //Min
                    Action = AggregateAction.NumericMin;
                    break;
                case ViewFieldSummaryType.max:   //Max
                    Action = AggregateAction.NumericMax;
                    break;
                case ViewFieldSummaryType.average:   //AVG
                    Action = AggregateAction.NumericAverage;
                    break;
                case ViewFieldSummaryType.last:   //Last
                    Action = AggregateAction.Last;
                    break;
                case ViewFieldSummaryType.sum:   //Sum
                    Action = AggregateAction.NumericSum;
                    break;
                case ViewFieldSummaryType.percentAll:
                    Action = AggregateAction.PercentAll;
                    break;
                case ViewFieldSummaryType.percentGroup:
                    Action = AggregateAction.PercentGroup;
                    break;
                case ViewFieldSummaryType.countDistinct:
                    Action = AggregateAction.CountDistinct;
                    break;
                case ViewFieldSummaryType.sumDistinct:
                    Action = AggregateAction.SumDistinct;
                    break;
                case ViewFieldSummaryType.calculateFromAggregates:
                    Action = AggregateAction.CalculateFromAggregates;
                    break;
                case ViewFieldSummaryType.first:
                    Action = AggregateAction.First;
                    break;
                case ViewFieldSummaryType.median:
                    Action = AggregateAction.Median;
                    break;

                default:
                    Action = AggregateAction.None;
                    break;
            }
            return Action;
        }

        /// <summary>
        /// Selects all items within the grid.
        /// </summary>
        public void SelectAllItems()
        {
            Grid.SelectAll();
        }

        /// <summary>
        /// Selects an item which matches the provided predicate.
        /// </summary>
        /// <param name="match"></param>
        public void SelectItems(Predicate<ViewItem> match)
        {
            List<ViewItem> FoundItems = this.m_oGridItems.FindAll(match);
            foreach (ViewItem Item in FoundItems)
            {
                // Throws if a matching item has no row in the grid, because GetRowKey then returns
                // null.
                Grid.Rows[GetRowKey(Item)].Selected = true;
            }
        }

        /// <summary>
        /// Selects a range of rows from the bottom of the grid.
        /// </summary>
        /// <param name="count"></param>
        public void SelectNext(int count)
        {
            // The range starts at the last selected row that maps to an item and extends for count
            // rows.
            if (Grid.SelectedRows.Count > 0)
            {
                for (int i = Grid.SelectedRows.Count - 1; i >= 0; i--)
                {
                    if (Grid.SelectedRows[i].Tag != null && Grid.SelectedRows[i].Tag.GetType() == typeof(int))
                    {
                        Grid.SelectRange(Grid.SelectedRows[i].Index, count);
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Selects a range of rows from the specified view item.
        /// </summary>
        /// <param name="item"></param>
        /// <param name="count"></param>
        public void SelectRange(ViewItem item, int count)
        {
            string GridRowKey = GetRowKey(item);
            if (GridRowKey != null)
            {
                Grid.SelectRange(Grid.Rows[GridRowKey].Index, count);
            }
        }


        /// <summary>
        /// Gets the cell formatter for the specified column.
        /// </summary>
        /// <param name="field"></param>
        /// <returns></returns>
        protected virtual IGroupGridCellFormatter GetCellFormatter(ViewField field)
        {
            IGroupGridCellFormatter Formatter = null;
            return Formatter;
        }

        /// <summary>
        /// Gets a view item based on the index.
        /// </summary>
        /// <param name="index"></param>
        /// <returns></returns>
        protected ViewItem GetItemByIndex(int index)
        {
            if (index >= 0 && index < this.m_oGridItems.Count)
            {
                return this.m_oGridItems[index];
            }
            return null;
        }

        protected virtual void Init() { }

        private string GetRowKey(ViewItem item)
        {
            int key = this.m_oGridItems.IndexOf(item);
            if (key >= 0)
            {
                if (Grid.Rows.KeyExists(key.ToString()))
                {
                    return key.ToString();
                }
            }
            return null;
        }

        private void SetupViewColumns()
        {
            List<ISortByViewColumn> SaveSortBy = new List<ISortByViewColumn>();
            // Only view sort fields that implement both ISortByViewColumn and IComparer override
            // the default per-field sort.
            if (this.View.DefaultSortOverridden())
            {
                foreach (object SortField in this.View.ViewSortFields)
                {
                    if (SortField is ISortByViewColumn && SortField is System.Collections.IComparer)
                    {
                        SaveSortBy.Add((ISortByViewColumn)SortField);
                    }
                }
            }
            if (Grid.Columns == null)
            {
                Grid.Columns = new GroupGridColumnCollection();
            }
            else
            {
                Grid.Columns.Clear();
            }
            GroupGridColumn Col;
            foreach (ViewField Field in this.View.Fields)
            {
                Col = new GroupGridColumn();
                Col.Name = Field.Name;
                Col.Key = Field.ID;
                Col.ValueType = Field.ColumnType;
                Col.IsGroup = Field.IsGroup;
                Col.Width = Field.ColumnWidth;
                // IndexOf finds the first equal field, so duplicate fields would share an index.
                Col.CollectionIndex = this.View.Fields.IndexOf(Field);
                Col.AggregateAction = MapSummaryToAggregate(Field.SummaryType);
                Col.CellFormatProvider = GetCellFormatter(Field);
                if (Col.CellFormatProvider != null)
                {
                    Col.ImageDisplayStyle = Col.CellFormatProvider.DisplayStyle;
                }
                else
                {
                    Col.ImageDisplayStyle = CellImageDisplayStyle.Text;
                }

                if (SaveSortBy.Count == 0)
                {
                    // These columns are matched by their display name. A rename would drop them
                    // back to the type-based comparer.
                    if (Field.Name == "Quote #" || Field.Name == "SO #")
                    {
                        Col.SortComparer = new ColumnSortComparer(ComparerStrategies.CompareDashDelimited);
                    }
                    else
                    {
                        Col.SortComparer = new ColumnSortComparer(ComparerStrategies.GetComparer(Field.ColumnType));
                    }
                    
                    Col.SortOrder = MapSortOrder(Field.DefaultSortOrder);
                    Col.SortIndex = Field.DefaultSortIndex;
               }
                else
                {
                    // When an override is present, no column keeps its default sort; the override
                    // alone sets the sort order.
                    Col.SortIndex = -1;
                }

                Grid.Columns.Add(Col);
            } //foreach

            if (SaveSortBy.Count > 0)
            {
                for (int i = 0; i < SaveSortBy.Count; i++)
                {
                    ISortByViewColumn Sort = SaveSortBy[i];
                    // SortField is used as a column index. Out-of-range values are skipped
                    // silently, but a negative value would throw.
                    if (Grid.Columns.Count > Sort.SortField)
                    {
                        Grid.Columns[Sort.SortField].SortIndex = i;
                        if (SaveSortBy[i] is System.Collections.IComparer)
                        {
                            Grid.Columns[Sort.SortField].SortComparer = (System.Collections.IComparer)SaveSortBy[i];
                            // Columns from the override are always sorted descending with the
                            // user-defined comparer.
                            Grid.Columns[Sort.SortField].SortOrder = iGSortOrder.Descending;
                            Grid.Columns[Sort.SortField].SortType = iGSortType.UserDefined;
                        }
                    }
                }
            }
        }


        private void UpdateGrid(ViewItemCollection Items)
        {
            this.UpdateGrid(Items, false);
        }

        private void UpdateGrid(ViewItemCollection Items, bool ApplyFilter)
        {
            // An empty collection changes nothing, including grouping and row heights.
            if (Items.Count > 0)
            {
                //Setup the grid columns
                if (Grid.Columns == null || Grid.Columns.Count == 0)
                {
                    // Columns are built from the first non-empty load and kept across Clear(true).
                    SetupViewColumns();
                }

                //Add the rows to the grid
                GroupGridCellInfo[] GridRowFields;
                foreach (ViewItem Item in Items)
                {
                    // List.Contains is a linear search, so a large load costs quadratic time.
                    if (!this.m_oGridItems.Contains(Item))  //Dont load existing items
                    {
                        if (!ApplyFilter || this.View.DoesViewItemMatchFilter(Item))
                        {
                            this.m_oGridItems.Add(Item);
                            GridRowFields = new GroupGridCellInfo[Item.Fields.Count];
                            // Assumes item fields line up one-to-one with the columns by position;
                            // extra fields would go past the column count and throw.
                            for (int x = 0; x < Item.Fields.Count; x++)
                            {
                                //Determine the value type and creat the correct value type for the grid
                                object FieldValue = Item.Fields[x].Value;
                                // Booleans are shown as "No" for null, "not found", "0", "false"
                                // or "no" (any case), and "Yes" for everything else, including
                                // unrecognised text.
                                if (Grid.Columns[x].ValueType == typeof(bool))
                                {
                                    if (FieldValue == null
                                         || FieldValue.ToString().Equals("not found", StringComparison.OrdinalIgnoreCase)
                                         || FieldValue.ToString().Equals("0", StringComparison.OrdinalIgnoreCase)
                                         || FieldValue.ToString().Equals("false", StringComparison.OrdinalIgnoreCase)
                                         || FieldValue.ToString().Equals("no", StringComparison.OrdinalIgnoreCase))
                                    {
                                        FieldValue = "No";
                                    }
                                    else
                                    {
                                        FieldValue = "Yes";
                                    }
                                }
                                else if (FieldValue == null || FieldValue.ToString().Equals("Not Found", StringComparison.OrdinalIgnoreCase))
                                {
                                    FieldValue = null;
                                }
                                else if (Grid.Columns[x].ValueType == typeof(string))
                                {
                                    FieldValue = FieldValue.ToString().Replace("\n", " ").Replace("\r", "").Replace("\t", " ");
                                }
                                else if (Grid.Columns[x].ValueType.IsEnum)
                                {
                                    int No;
                                    if (int.TryParse(FieldValue.ToString(), out No))
                                    {
                                        // Enum.GetName returns null for a number that has no
                                        // defined member, which leaves the cell empty.
                                        FieldValue = Enum.GetName(Grid.Columns[x].ValueType, No);
                                    }
                                }
                                else if (Grid.Columns[x].ValueType == typeof(DateTime))
                                {
                                    DateTime DT;
                                    if (DateTime.TryParse(FieldValue.ToString(), out DT))
                                    {
                                        FieldValue = DT;
                                    }
                                }
                                else if (Grid.Columns[x].ValueType == typeof(int))
                                {
                                    int No;
                                    if (int.TryParse(FieldValue.ToString(), out No))
                                    {
                                        FieldValue = No;
                                    }
                                }
                                else if (Grid.Columns[x].ValueType == typeof(float))
                                {
                                    Single SingleValue;
                                    if (float.TryParse(FieldValue.ToString(), out SingleValue))
                                    {
                                        FieldValue = SingleValue;
                                    }
                                }
                                else if (Grid.Columns[x].ValueType == typeof(SortByQuoteNumber))
                                {
                                    SortByQuoteNumber QNumber = new SortByQuoteNumber(FieldValue.ToString());
                                        FieldValue = QNumber;
                                }

                                GridRowFields[x] = new GroupGridCellInfo(FieldValue, Grid.Columns[x]);
                            }
                            // The row key is the index of the item just appended, matching
                            // m_oGridItems.
                            Grid.AddRow(GridRowFields, this.m_oGridItems.Count - 1);
                        }
                    }
                }

                if (AutoGroup)
                {
                    ApplyGrouping();
                }
                Grid.Rows.AutoHeight();
            }
        }
    }
}
