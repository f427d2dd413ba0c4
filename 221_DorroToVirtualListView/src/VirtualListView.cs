/*
 * Runs the native list view in owner-data mode and draws every row itself. Row data lives in a
 * nested collection that holds one of several kinds of data: ListViewItems, object arrays, or
 * arbitrary objects read by reflection through MappingNames. After SetItemCount, rows are supplied
 * only by the QueryItem handler. Each change in the stored count is sent to the native control
 * unless BeginUpdate is in effect or no handle exists yet; OnHandleCreated or EndUpdate sends it
 * later. Painting goes through WndProc to OnPaint and OnCustomDraw, which both call
 * DrawListItemDetailsView, which reads rows through the collection indexer. Check marks are kept
 * apart from the items in a hashtable keyed by row index, and the end of a vertical scroll reports
 * the scroll position through ScrollChangeData.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Collections;
using System.Reflection;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Security.Permissions;

namespace DorroTo.VirtualListView
{
    /// <summary>
    /// Stored rows, check states and the native item count all belong to myItems, and every row
    /// drawn is fetched again through Items each time it is painted.
    /// </summary>
    public class VirtualListView : ListView
    {
        #region Events

        /// <summary>
        /// Backing delegates for the four public events; the add and remove accessors are marked
        /// Synchronized, so subscribing and unsubscribing lock on this control instance.
        /// </summary>
        private QueryItemHandler QueryItemH;
        private ScrollChangeDataHandler ScrollChangeDataH;
        private ItemCheckEventHandler ItemCheckH;
        private ItemCheckAllHandler ItemCheckAllH;

        /// <summary>
        /// QueryItem Handler for VirtualModel
        /// </summary>
        public event QueryItemHandler QueryItem
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { QueryItemH += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { QueryItemH -= value; }
        }

        /// <summary>
        /// ScrollChangeData Handler for VirtualModel
        /// </summary>
        public event ScrollChangeDataHandler ScrollChangeData
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { ScrollChangeDataH += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { ScrollChangeDataH -= value; }
        }

        /// <summary>
        /// ItemCheck Event Handler
        /// </summary>
        public event ItemCheckEventHandler ItemCheck
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { ItemCheckH += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { ItemCheckH -= value; }
        }

        /// <summary>
        /// ItemCheckAll Event Handler
        /// </summary>
        public event ItemCheckAllHandler ItemCheckAll
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { ItemCheckAllH += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { ItemCheckAllH -= value; }
        }


        #endregion

        #region Inner Class and Interface

        /// <summary>
        /// Represent the Item Collection in a ListViewItem
        /// </summary>
        [Serializable()]
        public class ListViewItemCollection : ListItemCollectionBase
        {

            /// <summary>
            /// Used by Clear to run owner.Refresh on the control's thread when Clear is called from
            /// another thread.
            /// </summary>
            public delegate void RefreshDelegate();

            /// <summary>
            /// The control that owns this collection; count messages, refreshes and item queries
            /// are all sent through it.
            /// </summary>
            private VirtualListView owner;

            /// <summary>
            /// Virtual Item Count
            /// </summary>
            private int _virtualItemCount = 0;


            /// <summary>
            /// Checked Index Collection
            /// </summary>
            internal CheckedIndexCollection _checkedStates;

            /// <summary>
            /// Mapping Names
            /// </summary>
            internal string[] mapNames = null;

            /// <summary>
            /// QueryItem Handler for request data from client
            /// </summary>
            internal QueryItemHandler OnQueryItem = null;

            /// <summary>
            /// Client Collection Type
            /// </summary>
            private CollectionType _colType;
            /// <summary>
            /// Storage mode of the collection. It is Blank until the first add, is then fixed by
            /// the first kind of data added, and only Clear resets it to Blank. SetItemCount sets
            /// it to QueryFromClient through this setter, and the indexer picks how to build a row
            /// from this value.
            /// </summary>
            internal CollectionType TypeOfCollection
            {
                get
                {
                    return _colType;
                }
                set
                {
                    if (_colType == value)
                        return;

                    _colType = value;
                }
            }

            /// <summary>
            /// Keep track of ClassName of ArrayList
            /// </summary>
            private string _listClassName = string.Empty;


            /// <summary>
            /// Initialization
            /// </summary>
            /// <param name="owner"></param>
            public ListViewItemCollection(VirtualListView owner)
            {
                // The collection keeps its own check-state table, and CheckedIndices on the
                // control returns this same table.
                this.owner = owner;
                this._checkedStates = new CheckedIndexCollection(owner);
            }

            ~ListViewItemCollection()
            {
                owner = null;
            }

            #region Add, Insert, Remove, AddRange

            /// <summary>
            /// For backward compatibility
            /// </summary>
            /// <param name="value"></param>
            /// <returns></returns>
            public int Add(object value)
            {
                // Accepts only ListViewItem values and does not check the current mode before
                // storing; a Blank collection becomes ListViewItemCollection.
                if (value is ListViewItem)
                {
                    int ret = base.Add(value);
                    SetVirtualItemCount();
                    if (_colType == CollectionType.Blank)
                        _colType = CollectionType.ListViewItemCollection;
                    return ret;
                }
                else
                    throw new ArgumentException("value must be of type ListViewItem", "value");
            }

            /// <summary>
            /// Adds one row given as cell values: element 0 is the row text and the rest are
            /// subitems.
            /// </summary>
            public int Add(object[] value)
            {
                // Arrays cannot join a collection of mapped objects.
                if (_colType == CollectionType.ArrayList)
                    throw new ArgumentException("Can not mix ListViewItem with other collection type", "value");

                int ret;
                // In ListViewItem mode the array is turned into a ListViewItem at once, so the
                // list stays uniform; for example, {"A", null, 3} becomes Text "A" with subitems
                // "" and "3". In any other allowed mode the array itself is stored and converted
                // only when the indexer reads it.
                if (_colType == CollectionType.ListViewItemCollection)
                {
                    // make it as ListViewItem
                    ListViewItem lvi = new ListViewItem();
                    ListViewItem.ListViewSubItemCollection subitems = lvi.SubItems;
                    for (int i = 0; i < value.Length; i++)
                    {
                        object obj = value[i];
                        if (i == 0)
                            lvi.Text = obj != null ? obj.ToString() : string.Empty;
                        else if (obj != null)
                            subitems.Add(obj.ToString());
                        else
                            subitems.Add(string.Empty);
                    }

                    ret = base.Add(lvi);
                }
                else
                {
                    // ObjectArray format
                    ret = base.Add(value);
                }

                SetVirtualItemCount();


                // The first array added to an empty collection fixes ObjectArray mode.
                if (_colType == CollectionType.Blank)
                    _colType = CollectionType.ObjectArray;

                return ret;
            }


            /// <summary>
            /// Add ListViewItem
            /// </summary>
            /// <param name="value"></param>
            /// <returns></returns>
            public new ListViewItem Add(ListViewItem value)
            {
                // Only a Blank or ListViewItem collection accepts items; any other mode throws
                // before anything is stored.
                if (_colType != CollectionType.Blank && _colType != CollectionType.ListViewItemCollection)
                    throw new ArgumentException("Can not mix ListViewItem with other collection type", "value");

                base.Add(value);
                SetVirtualItemCount();

                if (_colType == CollectionType.Blank)
                    _colType = CollectionType.ListViewItemCollection;

                return value;
            }


            /// <summary>
            /// Add Item with Text and ImageIndex
            /// </summary>
            /// <param name="text"></param>
            /// <param name="imageIndex"></param>
            /// <returns></returns>
            public ListViewItem Add(string text, int imageIndex)
            {
                // The mode is set before delegating to Add(ListViewItem), which checks it and sets
                // it again.
                if (_colType != CollectionType.Blank && _colType != CollectionType.ListViewItemCollection)
                    throw new ArgumentException("Can not mix ListViewItem with other collection type", "value");

                ListViewItem itm = new ListViewItem(text, imageIndex);

                if (_colType == CollectionType.Blank)
                    _colType = CollectionType.ListViewItemCollection;

                return Add(itm);
            }

            /// <summary>
            /// Add Item with Text
            /// </summary>
            /// <param name="text"></param>
            /// <returns></returns>
            public ListViewItem Add(string text)
            {
                if (_colType != CollectionType.Blank && _colType != CollectionType.ListViewItemCollection)
                    throw new ArgumentException("Can not mix ListViewItem with other collection type", "value");

                ListViewItem itm = new ListViewItem(text);

                if (_colType == CollectionType.Blank)
                    _colType = CollectionType.ListViewItemCollection;

                return Add(itm);
            }


            /// <summary>
            /// AddRange method for ListViewItem.
            /// VirtualModel property must be set to False.
            /// </summary>
            public void AddRange(ListViewItem[] values)
            {
                // Rejects other modes, then appends all items to the inner list in one step and
                // sends the new count once rather than once per item.
                if (_colType != CollectionType.Blank && _colType != CollectionType.ListViewItemCollection)
                    throw new ArgumentException("Can not mix ListViewItem with other collection", "value");

                innerList.AddRange(values);
                _colType = CollectionType.ListViewItemCollection;

                SetVirtualItemCount();
            }

            /// <summary>
            /// AddRange for ArrayList of ListViewItem or Other ValueObjects.
            /// </summary>
            /// <param name="values"></param>
            public void AddRange(ArrayList values)
            {
                // The mode is chosen from the runtime type name of the list passed in, not from
                // the types of its elements.
                string className = values.GetType().FullName;
                switch (className)
                {
                    // A list whose full type name is this nested collection's own is treated as
                    // holding ListViewItems.
                    case "DorroTo.VirtualListView.VirtualListView+ListViewItemCollection":
                        if (_colType != CollectionType.Blank && _colType != CollectionType.ListViewItemCollection)
                            throw new ArgumentException("Can not mix ListViewItemCollection with existing collection", "value");

                        _colType = CollectionType.ListViewItemCollection;
                        break;
                    default:
                        // Any other list type fixes ArrayList mode and records its type name. Once
                        // a name is recorded, a later range must come from a list of the same type
                        // name, and a ListViewItem or ObjectArray collection rejects such a list.
                        if (_colType != CollectionType.Blank && _listClassName != className)
                            throw new ArgumentException("Can not mix different type of collection with existing collection", "value");

                        _colType = CollectionType.ArrayList;
                        _listClassName = className;
                        break;
                }
                // Elements are appended as they are; their types are not checked here.
                innerList.AddRange(values);
                SetVirtualItemCount();

            }

            #endregion


            #region Shared Property and Method


            /// <summary>
            /// Returns how many item in this collection
            /// </summary>
            public new int Count
            {
                // In QueryFromClient mode the count is the number given to SetItemCount, whatever
                // is stored; otherwise it is the number of stored entries.
                get
                {
                    if (_colType == CollectionType.QueryFromClient)
                        return _virtualItemCount;

                    return base.Count;
                }
            }



            /// <summary>
            /// Sort with Comparer
            /// </summary>
            /// <param name="comp"></param>
            public new void Sort(IComparer comp)
            {
                // Reorders the stored entries and repaints; check states are keyed by row index
                // and are not reordered with the entries.
                innerList.Sort(comp);
                owner.Refresh();
            }


            #endregion




            /// <summary>
            /// Builds the row to display at an index. The owner's QueryItem handler is asked first
            /// in every mode, and only a null answer falls back to the stored entry.
            /// </summary>
            public new ListViewItem this[int index]
            {
                get
                {
                    ListViewItem temp = null;

                    // query from client first
                    this.owner.OnQueryItem(index, out temp);

                    // A null answer in QueryFromClient mode throws, since rows in that mode come
                    // only from the handler.
                    if (temp == null)
                    {
                        // send null - will try our own format
                        // default format
                        if (_colType == CollectionType.QueryFromClient)
                            throw new Exception("Query Item Handler was not set");

                        object O = base[index];
                        switch (_colType)
                        {
                            case CollectionType.ListViewItemCollection:
                                temp = O as ListViewItem;
                                break;
                            // A new ListViewItem is built on every read. For example, {"X", 5,
                            // null} gives Text "X" and subitems "5" and "", while a null first
                            // element leaves Text at its default.
                            case CollectionType.ObjectArray:
                                temp = new ListViewItem();
                                ListViewItem.ListViewSubItemCollection subItems = temp.SubItems;
                                object[] objArray = (object[])O;
                                object subItemText = objArray[0];
                                if (subItemText != null)
                                {
                                    temp.Text = subItemText.ToString();
                                }

                                // mapping columns
                                for (int count = 1; count < objArray.Length; count++)
                                {
                                    subItemText = objArray[count];
                                    if (subItemText != null)
                                        subItems.Add(subItemText.ToString());
                                    else
                                        subItems.Add(string.Empty);
                                }

                                break;

                            // Each mapped name is looked up as a public property of the stored
                            // object by reflection on every read.
                            case CollectionType.ArrayList:
                                if (mapNames == null)
                                    throw new Exception("Mapping Names for ArrayList not found.");

                                // mapping column headers to ValueClass.Properties
                                temp = new ListViewItem();
                                Type t = O.GetType();
                                int totalProperties = mapNames.Length;

                                PropertyInfo pInfo;
                                if (totalProperties > 0)
                                {
                                    // The first mapping name supplies the row text.
                                    pInfo = t.GetProperty(mapNames[0]);
                                    if (pInfo != null && pInfo.CanRead)
                                    {
                                        // The value is converted to its string form, so a property
                                        // of any type can be shown.
                                        temp.Text = Convert.ToString(pInfo.GetValue(O, null));
                                    }
                                }

                                // The remaining names supply the subitems in order. A name with no
                                // readable property adds no subitem, so later values move one
                                // column left: names {"Id", "Missing", "Name"} put Name in column
                                // 1.
                                for (int count = 1; count < totalProperties; count++)
                                {
                                    string itemProperty = mapNames[count];
                                    pInfo = t.GetProperty(itemProperty);
                                    if (pInfo != null && pInfo.CanRead)
                                    {
                                        temp.SubItems.Add(Convert.ToString(pInfo.GetValue(O, null)));
                                    }
                                }
                                break;
                        }
                    }

                    // A stored check mark sets Checked on the returned item, and an item already
                    // checked stays checked even without an entry. For stored ListViewItems this
                    // changes the stored object itself.
                    if (!temp.Checked && this._checkedStates.ContainsKey(index))
                    {
                        temp.Checked = (bool)this._checkedStates[index];
                    }

                    return temp;
                }
                set
                {
                    // Replaces the stored entry and records its check state in the table under the
                    // same index.
                    base[index] = value;
                    SetCheckedState(index, value.Checked);
                }
            }


            /// <summary>
            /// Empties the stored entries and check states, returns the mode to Blank and sends the
            /// resulting count to the control.
            /// </summary>
            public new void Clear()
            {
                base.Clear();
                _colType = CollectionType.Blank;
                SetVirtualItemCount();
                _checkedStates.Clear();

                // Refresh must run on the control's thread, so from another thread it is
                // marshalled with Invoke, which waits for it to finish.
                if (owner.InvokeRequired)
                {
                    RefreshDelegate d = new RefreshDelegate(owner.Refresh);
                    owner.Invoke(d);
                }
                else
                    owner.Refresh();
            }

            public new bool Contains(ListViewItem item)
            {
                return base.Contains(item);
            }

            public new int IndexOf(ListViewItem item)
            {
                return base.IndexOf(item);
            }


            /// <summary>
            /// Anything other than a ListViewItem is ignored without error, and the mode is neither
            /// checked nor changed.
            /// </summary>
            public void Insert(int index, object item)
            {
                if (item is ListViewItem)
                {
                    base.Insert(index, item);
                    SetVirtualItemCount();
                }
            }

            /// <summary>
            /// Inserts through the object overload and returns the same item it was given.
            /// </summary>
            public new ListViewItem Insert(int index, ListViewItem item)
            {
                this.Insert(index, (object)item);
                SetVirtualItemCount();
                return item;
            }

            public new ListViewItem Insert(int index, string text)
            {
                return this.Insert(index, new ListViewItem(text));
            }

            public new void Remove(ListViewItem item)
            {
                try
                {
                    // Through RemoveAt, so the check entries of the rows after it move down too.
                    RemoveAt(IndexOf(item));
                }
                catch
                {
                }
            }

            /// <summary>
            /// Removes the check entry for the removed index; entries for the rows after it move
            /// down one index with their rows. Any failure, including an index out of range, is
            /// swallowed.
            /// </summary>
            public new void RemoveAt(int index)
            {
                try
                {
                    // If the base removal throws, nothing after it runs and the exception is
                    // swallowed.
                    base.RemoveAt(index);
                    if (_checkedStates.ContainsKey(index))
                    {
                        _checkedStates.Remove(index);
                    }
                    // Entries above the removed index are collected first, because a Hashtable
                    // cannot be changed while it is enumerated; they are then removed and re-added
                    // one lower. Example: checks on 2, 5 and 7 followed by RemoveAt(5) leave
                    // checks on 2 and 6.
                    ArrayList moved = new ArrayList();
                    foreach (DictionaryEntry de in _checkedStates)
                    {
                        if ((int)de.Key > index)
                            moved.Add(de);
                    }
                    foreach (DictionaryEntry de in moved)
                        _checkedStates.Remove(de.Key);
                    foreach (DictionaryEntry de in moved)
                        _checkedStates.Add((int)de.Key - 1, de.Value);
                    SetVirtualItemCount();
                }
                catch
                {
                }
            }




            /// <summary>
            /// Sends the current Count. In QueryFromClient mode that is the client count itself, so
            /// this re-sends the value given to SetItemCount.
            /// </summary>
            internal void SetVirtualItemCount()
            {
                this.SetVirtualItemCount(this.Count);
            }


            /// <summary>
            /// The count is always stored. The message is sent only once a handle exists and no
            /// BeginUpdate is in effect; OnHandleCreated and EndUpdate send the stored value later.
            /// </summary>
            internal void SetVirtualItemCount(int count)
            {
                _virtualItemCount = count;

                if (!owner.IsHandleCreated)
                    return;

                if (!owner.inUpdate)
                    WindowsFunction.SendMessage(owner.Handle, LVM.SETITEMCOUNT, count, 0);
            }

            /// <summary>
            /// Only checked rows have entries, so an unchecked row is simply absent and the table's
            /// Count equals the number of checked rows. Checking a row that is already checked
            /// leaves it unchanged.
            /// </summary>
            internal void SetCheckedState(int row, bool check)
            {
                if (check)
                {
                    if (!_checkedStates.ContainsKey(row))
                        _checkedStates.Add(row, check);
                }
                else
                {
                    if (_checkedStates.ContainsKey(row))
                        _checkedStates.Remove(row);
                }
            }


            /// <summary>
            /// Checking all replaces the table with one sized to Count, holding one entry per row
            /// from 0 to Count - 1; in QueryFromClient mode, SetItemCount(100000) means 100000
            /// entries. Unchecking all replaces it with an empty table.
            /// </summary>
            internal void SetAllCheckedState(bool check)
            {
                if (check)
                {
                    _checkedStates.ReCreateHash(Count);
                    for (int count = 0; count < Count; count++)
                    {
                        _checkedStates.Add(count, check);
                    }
                }
                else
                {
                    _checkedStates.ReCreateHash(100);
                }
            }

            /// <summary>
            /// A row with no entry reads as unchecked.
            /// </summary>
            internal bool GetCheckedState(int row)
            {
                return (_checkedStates.ContainsKey(row) && (bool)_checkedStates[row]);
            }
        }

        /// <summary>
        /// Represent the Selected ListViewItem Collection in a ListViewItem
        /// </summary>
        public class SelectedListViewItemCollection : ListItemCollectionBase
        {
            private VirtualListView owner;

            public SelectedListViewItemCollection(VirtualListView owner)
            {
                this.owner = owner;
            }

            ~SelectedListViewItemCollection()
            {
                owner = null;
            }


            /// <summary>
            /// Returns a stored item; the owner's SelectedItems getter rebuilds this list on each
            /// access.
            /// </summary>
            public new ListViewItem this[int index]
            {
                get
                {
                    return (ListViewItem)innerList[index];
                }
            }


        }




        /// <summary>
        /// Represent Checked Index Collection
        /// </summary>
        public class CheckedIndexCollection : IEnumerable
        {
            /// <summary>
            /// Wraps a Hashtable that maps row indexes to bool check values. Adding, removing and
            /// clearing are internal, while the indexer setter is public.
            /// </summary>
            private VirtualListView owner;
            private Hashtable _hashTable;

            public CheckedIndexCollection(VirtualListView owner)
            {
                this.owner = owner;
                ReCreateHash(100);
            }

            ~CheckedIndexCollection()
            {
                owner = null;
                _hashTable = null;
            }


            /// <summary>
            /// Swaps in a new empty table; an enumerator taken earlier keeps walking the old one.
            /// </summary>
            internal void ReCreateHash(int capacity)
            {
                _hashTable = new Hashtable(capacity);
            }

            internal bool ContainsKey(object key)
            {
                return this._hashTable.ContainsKey(key);
            }

            internal void Remove(object key)
            {
                this._hashTable.Remove(key);
            }

            public int Count
            {
                get
                {
                    return this._hashTable.Count;
                }
            }

            /// <summary>
            /// Same test as ContainsKey, exposed publicly.
            /// </summary>
            public bool Contains(object key)
            {
                return this._hashTable.Contains(key);
            }

            public object this[object key]
            {
                get
                {
                    return this._hashTable[key];
                }
                set
                {
                    this._hashTable[key] = value;
                }
            }

            /// <summary>
            /// Hashtable.Add throws on a key already present, so callers either test ContainsKey
            /// first or add to a freshly created table.
            /// </summary>
            internal void Add(object key, object value)
            {
                _hashTable.Add(key, value);
            }

            internal void Clear()
            {
                _hashTable.Clear();
            }

            #region IEnumerable Members

            /// <summary>
            /// Yields DictionaryEntry pairs of row index and bool in hashtable order, not sorted by
            /// row.
            /// </summary>
            public IEnumerator GetEnumerator()
            {
                return _hashTable.GetEnumerator();
            }

            #endregion

        }



        #endregion

        #region Enumerator, Constraints and Class Delegates

        /// <summary>
        /// Internal Collection Type
        /// </summary>
        internal enum CollectionType
        {
            /// <summary>
            /// Blank means no data has been added since creation or the last Clear.
            /// </summary>
            Blank,
            ListViewItemCollection,
            ObjectArray,
            ArrayList,
            QueryFromClient
        }

        /// <summary>
        /// The handler sets item for row idx; leaving it null makes the indexer fall back to stored
        /// data.
        /// </summary>
        public delegate void QueryItemHandler(int idx, out ListViewItem item);
        /// <summary>
        /// Receives the vertical scroll position read when a scroll ends.
        /// </summary>
        public delegate void ScrollChangeDataHandler(int positionScroll);
        public delegate void ItemCheckEventHandler(object sender, ItemCheckEventArgs e);
        public delegate void ItemCheckAllHandler(CheckState state);

        #endregion


        #region Variables and Constructor/Destructor

        /// <summary>
        /// Listview Collection
        /// </summary>
        private ListViewItemCollection myItems;
        /// <summary>
        /// Selected Item Collection
        /// </summary>
        private SelectedListViewItemCollection mySelectedItems;
        /// <summary>
        /// Checked Index Collection
        /// </summary>
        private CheckedIndexCollection myCheckedIdxs;

        /// <summary>
        /// in Update State
        /// </summary>
        private bool inUpdate;

        /// <summary>
        /// Header Handle
        /// </summary>
        private IntPtr _header = IntPtr.Zero;    // Header Handle

        /// <summary>
        /// Cell text stays on one line and is cut with an ellipsis when it is wider than its cell;
        /// the constructor adds these flags.
        /// </summary>
        private StringFormat _format = new StringFormat(StringFormatFlags.NoWrap);

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;


        /// <summary>
        /// Draws the check mark, the Marlett glyph for "a", inside the checkbox when checkboxes are
        /// on and no StateImageList is set.
        /// </summary>
        private Font marlettFont = new Font("Marlett", 10);

        /// <summary>
        /// Shared between DrawListItemDetailsView calls for one row. The column 0 call loads the
        /// item and its selection state and later columns reuse them, so column 0 must be drawn
        /// first.
        /// </summary>
        private ListViewItem _lastItem = null;
        private bool _isSelected = false;

        /// <summary>
        /// LVITEM and an unmanaged buffer for LVM.SETITEMSTATE, allocated once when the control is
        /// created and reused by every SetItemActiveState call.
        /// </summary>
        private LVITEM lviLParam = new LVITEM();
        private IntPtr lvPtr = Marshal.AllocHGlobal(Marshal.SizeOf(typeof(LVITEM)));


        /// <summary>
        /// Init Component and Collection
        /// </summary>
        public VirtualListView() : base()
        {
            // Turn off ListView's double buffering
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer, false);

            // Creates the components container that Dispose releases.
            InitializeComponent();



            // initialize listviewitem collection
            myItems = new ListViewItemCollection(this);
            // ItemsCleared is subscribed to the collection's Cleared event and clears
            // myCheckedIdxs.
            myItems.Cleared += new ListItemCollectionBase.ClearHandler(ItemsCleared);
            mySelectedItems = new SelectedListViewItemCollection(this);
            myCheckedIdxs = new CheckedIndexCollection(this);

            _format.FormatFlags |= StringFormatFlags.NoWrap | StringFormatFlags.LineLimit;
            _format.Trimming = StringTrimming.EllipsisCharacter;
        }


        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
                // Dropping the collections before base.Dispose means any OnHandleDestroyed that
                // runs during disposal finds myItems null and skips Clear.
                myItems = null;

                mySelectedItems = null;
            }
            base.Dispose(disposing);
        }


        /// <summary>
        /// Required Designer Method
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
        }
        #endregion

        #region Event Method, Require Overload

        protected override CreateParams CreateParams
        {
            get
            {
                // Owner-data style makes the native control ask for row data by index instead of
                // storing items.
                CreateParams cp = base.CreateParams;
                cp.Style |= 0x1000;    // LVS_OWNERDATA
                cp.ExStyle |= 0x4;
                return cp;
            }
        }


        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);

            // update handle 
            _header = (IntPtr)WindowsFunction.SendMessage(this.Handle, LVM.GETHEADER, 0, 0);

            // store query handler
            ListViewItemCollection i = myItems;
            // The QueryItem handlers are copied as they stand now; the indexer itself reaches
            // handlers through OnQueryItem, which reads the event field directly.
            i.OnQueryItem = QueryItemH;
            // Counts set before the handle existed were only stored, so the stored count is sent
            // to the new window here.
            i.SetVirtualItemCount();
        }


        /// <summary>
        /// Destroying the handle clears all items, the storage mode and the check states, except
        /// when the handle is only being recreated, so data is kept across handle recreation.
        /// </summary>
        protected override void OnHandleDestroyed(EventArgs e)
        {
            if (myItems != null && !RecreatingHandle)
                myItems.Clear();
            base.OnHandleDestroyed(e);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);

            // Ctrl+A selects every row, because index -1 with LVM.SETITEMSTATE applies the state
            // to all items.
            if (e.Control)
            {
                if (e.KeyCode == Keys.A)
                {
                    SetItemActiveState(-1, true);
                }
            }
        }



        /// <summary>
        /// Fixed to Details View
        /// </summary>
        public new View View
        {
            // The getter always reports Details, and the setter ignores its value and puts the
            // base control in details view.
            get
            {
                return View.Details;
            }
            set
            {
                base.View = View.Details;
            }
        }


        /// <summary>
        /// Example: 0x00050004 gives HiWord 5 and LoWord 4.
        /// </summary>
        protected int HiWord(int Number)
        {
            return ((Number >> 16) & 0xffff);
        }

        protected int LoWord(int Number)
        {
            return (Number & 0xffff);
        }

        /// <summary>
        /// Scroll tracking across vertical scroll messages: m_TempHiWord holds the high word of the
        /// latest message that was not an end-scroll, m_HiWord holds the thumb position from the
        /// last completed drag, and m_TempKey records whether a line or page command came before
        /// the end.
        /// </summary>
        private int m_TempHiWord = 0;
        private int m_HiWord = 0;
        private bool m_TempKey = false;

        protected override void WndProc(ref Message m)
        {
            NMHDR nmhdr;
            // When ret is true the message counts as handled here and base.WndProc is not called.
            bool ret = false;


            // While disposing, every message goes straight to the base.
            if (!this.Disposing)
            {
                switch (m.Msg)
                {
                    // Cache hints and custom draw are answered here, while clicks are passed on to
                    // the base after OnClick.
                    case 0x204E:   //OCM_NOTIFY
                        nmhdr = (NMHDR)m.GetLParam(typeof(NMHDR));
                        switch (nmhdr.code)
                        {
                            case NM.CACHEHINT:
                                OnCacheHint(ref m);
                                ret = true;
                                break;
                            case NM.CUSTOMDRAW:
                                OnCustomDraw(ref m);
                                ret = true;
                                break;
                            case NM.CLICK:
                                OnClick(ref m);
                                break;
                            default:
                                break;
                        }
                        break;




                    case 0x0115: // WM_VSCROLL
                        // The whole wParam is compared with the command values, so the line and
                        // page tests match only when its high word is zero; for thumb commands the
                        // high word carries the thumb position.
                        int a1 = m.WParam.ToInt32();
                        if (a1 != (int)EScrollBarCommands.SB_ENDSCROLL)
                        {
                            m_TempHiWord = HiWord(a1);
                        }

                        if (a1 == (int)EScrollBarCommands.SB_LINEUP)
                        {
                            m_TempKey = true;
                        }
                        else if (a1 == (int)EScrollBarCommands.SB_PAGEUP)
                        {
                            m_TempKey = true;
                        }
                        else if (a1 == (int)EScrollBarCommands.SB_LINEDOWN)
                        {
                            m_TempKey = true;
                        }
                        else if (a1 == (int)EScrollBarCommands.SB_PAGEDOWN)
                        {
                            m_TempKey = true;
                        }

                        // At the end of a scroll, each rule below that holds may raise
                        // ScrollChangeData with the current vertical position from GetScrollPos,
                        // and a raised event keeps the message from the base.
                        if (a1 == (int)EScrollBarCommands.SB_ENDSCROLL)
                        {
                            if (m_TempKey == true)
                            {
                                int v = WindowsFunction.GetScrollPos(m.HWnd, WindowsFunction.SB_VERT);
                                OnScrollChangeData(v);
                                ret = true;
                            }

                            // A thumb drag raises the event only when it ends at a larger position
                            // than the previous drag ended at, and the position is recorded either
                            // way. Drags ending at 40, then 30, then 35 raise for 40 and 35 but
                            // not for 30.
                            if (m_TempHiWord > 0)
                            {
                                if (m_TempHiWord > m_HiWord)
                                {
                                    int v = WindowsFunction.GetScrollPos(m.HWnd, WindowsFunction.SB_VERT);
                                    OnScrollChangeData(v);
                                    ret = true;
                                }
                                m_HiWord = m_TempHiWord;
                            }
                            m_TempKey = false;
                        }
                        break;

                    case WM.PAINT:
                        // Painting is done entirely by OnPaint, and the base never receives this
                        // message.
                        OnPaint(ref m);
                        ret = true;
                        break;


                    case WM.ERASEBKGND:
                        // Answering 1 reports the background as erased, so the base does not clear
                        // it; OnPaint fills the update area itself.
                        ret = true;
                        m.Result = new IntPtr(1);
                        break;


                    default:
                        break;
                }
            }

			// Unhandled messages go to the base, and any exception it throws is swallowed.
			if(!ret)
            {
                try
                {
                    base.WndProc(ref m);
                }
                catch(Exception)
                {
                }
            }
        }

        #region Hooking - OnCacheHint, OnClick, OnCustomDraw Method for ListView

        /// <summary>
        /// Raises ScrollChangeData only when a handler is subscribed.
        /// </summary>
        protected void OnScrollChangeData(int positionScroll)
        {
            if (ScrollChangeDataH != null)
            {
                ScrollChangeDataH(positionScroll);
            }
        }

        /// <summary>
        /// Answers the cache hint with zero; because WndProc marks the hint handled, the base never
        /// sees it.
        /// </summary>
        protected void OnCacheHint(ref Message m)
        {
            m.GetLParam(typeof(NMLVCACHEHINT));

            m.Result = IntPtr.Zero;
        }
        protected void OnClick(ref Message m)
        {
            // Without checkboxes the click is left entirely to the base.
            if (!CheckBoxes)
                return;

            NMLISTVIEW notify;
            notify = (NMLISTVIEW)m.GetLParam(typeof(NMLISTVIEW));

            LVHITTESTINFO lvhit = new LVHITTESTINFO();
            lvhit.pt = notify.ptAction;
            // The hit-test structure is copied to unmanaged memory, filled by LVM.HITTEST and
            // copied back before the buffer is freed.
            IntPtr ptrLvhit = Marshal.AllocHGlobal(Marshal.SizeOf(typeof(LVHITTESTINFO)));
            Marshal.StructureToPtr(lvhit, ptrLvhit, true);

            WindowsFunction.SendMessagePtr(
                this.Handle,	//HWND
                LVM.HITTEST,	//LVM_HITTEST
                0,						//Unused wParam
                ptrLvhit                //LParam being the IntPtr
                );
            lvhit = (LVHITTESTINFO)Marshal.PtrToStructure(ptrLvhit, typeof(LVHITTESTINFO));
            Marshal.FreeHGlobal(ptrLvhit);

            // A click toggles only when it lands on the state icon of a row's first column, and
            // only when the flags equal exactly that value.
            if (lvhit.iSubItem == 0 && lvhit.iItem > -1 && lvhit.flags == LVHT.ONITEMSTATEICON)
            {
                ToggleCheckBox(lvhit.iItem);
                m.Result = IntPtr.Zero;
            }
        }

        protected void OnPaint(ref Message m)
        {
            PAINTSTRUCT p = new PAINTSTRUCT();

            Rectangle r;

            // BeginPaint supplies the update rectangle and device context, and EndPaint must
            // follow on every path, including an empty rectangle.
            WindowsFunction.BeginPaint(Handle, ref p);

            int itemCount = 0;

            r = p.rcPaint;

            if (!(r.IsEmpty))
            {
                itemCount = myItems.Count;

                // Drawing covers the top visible row through one extra row for a partly shown last
                // line, capped at the item count. Example: top 10, 20 rows per page and 100 items
                // draw rows 10 to 30; with 25 items, rows 10 to 24.
                int firstVisible = WindowsFunction.SendMessage(Handle, LVM.GETTOPINDEX, 0, 0);
                int lastVisible = firstVisible + WindowsFunction.SendMessage(Handle, LVM.GETCOUNTPERPAGE, 0, 0);
                if (lastVisible > itemCount) lastVisible = itemCount;
                else if (lastVisible < itemCount) lastVisible++;


                // Rows are drawn into an off-screen bitmap the size of the update rectangle,
                // filled with the window color first, then copied to the screen in a single draw.
                Bitmap bmp = new Bitmap(r.Width, r.Height);
                Graphics g = Graphics.FromImage(bmp);
                g.FillRectangle(SystemBrushes.Window, 0, 0, bmp.Width, bmp.Height);

                // The rectangle's top-left is the bitmap's origin, while row bounds are in client
                // coordinates, so drawing is translated by the rectangle's offset. The rendering
                // origin only moves the origin for brush patterns.
                g.RenderingOrigin = new Point(-(r.Left), -(r.Top));
                g.TranslateTransform(-(r.Left), -(r.Top));

                if (itemCount > 0)
                {
                    for (int n = firstVisible; n < lastVisible; n++)
                    {
                        // Only rows whose bounds meet the update rectangle are drawn, column by
                        // column from 0, the order DrawListItemDetailsView needs.
                        if (GetItemBounds(n).IntersectsWith(r))
                        {
                            for (int i = 0; i < this.Columns.Count; i++)
                            {
                                DrawListItemDetailsView(g, n, i);
                            }
                        }
                    }
                }

                g.RenderingOrigin = new Point(0, 0);
                Graphics gx = Graphics.FromHdc(p.hdc);
                // The bitmap is drawn at the top-left of the update rectangle.
                gx.DrawImage(bmp, r.Left, r.Top);
                gx.Dispose();

                // clean all the stuff
                g.Dispose();
                bmp.Dispose();
            }
            WindowsFunction.EndPaint(Handle, ref p);
            m.Result = IntPtr.Zero;
        }





        // events to comunicate with User Control
        public virtual void OnQueryItem(int index, out ListViewItem item)
        {
            // item starts null, so a missing handler or disposal makes the indexer use stored
            // data.
            item = null;

            if (Disposing)
                return;

            if (QueryItemH != null)
            {
                // With several handlers, each writes the same out variable, so the last handler's
                // value is the one returned.
                QueryItemH(index, out item);
            }
                
        }


        /// <summary>
        /// ToggleCheckBox calls this after the new state is already stored in the table.
        /// </summary>
        public virtual void OnItemCheck(ItemCheckEventArgs ea)
        {
            if (ItemCheckH != null)
            {
                ItemCheckH(this, ea);
            }
        }

        /// <summary>
        /// SetItemCheckedState calls this when index -1 checks or unchecks every row.
        /// </summary>
        public virtual void OnItemCheckAll(CheckState state)
        {
            if (ItemCheckAllH != null)
            {
                ItemCheckAllH(state);
            }
        }

        private void ItemsCleared()
        {
            // Clears the control's own myCheckedIdxs, a table separate from the one CheckedIndices
            // returns.
            myCheckedIdxs.Clear();
        }

        private void ToggleCheckBox(int row)
        {
            ItemCheckEventArgs ea = null;

            // The new state is the opposite of the clicked row's current state.
            bool state = !myItems.GetCheckedState(row);

            // A click on a row that is part of a multi-row selection applies that state to every
            // selected row, raises one ItemCheck per row and repaints the whole control. Otherwise
            // only the clicked row changes and only its first cell is repainted. Example: with
            // rows 2, 3 and 4 selected and row 3 unchecked, a click on row 3 checks all three.
            if ((SelectedIndices.Count > 1) && (SelectedIndices.IndexOf(row) > -1))
            {
                for (int count = 0; count < SelectedIndices.Count; count++)
                {
                    myItems.SetCheckedState(SelectedIndices[count], state);
                    // The event args carry the new value and, as the current value, its opposite.
                    ea = new ItemCheckEventArgs(SelectedIndices[count], state ? CheckState.Checked : CheckState.Unchecked, state ? CheckState.Unchecked : CheckState.Checked);
                    OnItemCheck(ea);
                }
                Invalidate();
            }
            else
            {
                myItems.SetCheckedState(row, state);

                Invalidate(GetSubItemBounds(row, 0));
                ea = new ItemCheckEventArgs(row, state ? CheckState.Checked : CheckState.Unchecked, state ? CheckState.Unchecked : CheckState.Checked);
                OnItemCheck(ea);
            }
        }

        protected void OnCustomDraw(ref Message m)
        {
            NMCUSTOMDRAW nmcustomdraw = new NMCUSTOMDRAW();

            nmcustomdraw = (NMCUSTOMDRAW)m.GetLParam(typeof(NMCUSTOMDRAW));
            // Notifications from other windows are left untouched.
            if (nmcustomdraw.hdr.hwndFrom != Handle)
                return;

            switch (nmcustomdraw.dwDrawStage)
            {
                // Asks for per-item and then per-subitem notifications, so that each cell reaches
                // the subitem stage.
                case CDDS.PREPAINT:
                    m.Result = (IntPtr)CDRF.NOTIFYITEMDRAW;
                    return;
                case CDDS.ITEMPREPAINT:
                    m.Result = (IntPtr)CDRF.NOTIFYSUBITEMDRAW;
                    return;
                // Each cell is drawn here on the control's device context and default drawing is
                // skipped; every other stage also answers SKIPDEFAULT.
                case (CDDS.ITEM | CDDS.SUBITEM | CDDS.PREPAINT):
                    NMLVCUSTOMDRAW lvstruct = (NMLVCUSTOMDRAW)m.GetLParam(typeof(NMLVCUSTOMDRAW));

                    Graphics g = Graphics.FromHdc(lvstruct.nmcd.hdc);

                    DrawListItemDetailsView(g, (int)lvstruct.nmcd.dwItemSpec, (int)lvstruct.iSubItem);
                    g.Dispose();

                    // skip default handling
                    m.Result = (IntPtr)CDRF.SKIPDEFAULT;
                    return;
                default:
                    m.Result = (IntPtr)CDRF.SKIPDEFAULT;
                    return;
            }
        }

        private void DrawListItemDetailsView(Graphics g, int row, int col)
        {
            // Starts from the cell rectangle; in column 0 the rectangle shrinks for the state
            // image or checkbox and for the small image before the text is drawn.
            RectangleF layout = (RectangleF)GetSubItemBounds(row, col);

            string strText = string.Empty;

            if (col == 0)
            {
                // Reading Items runs the indexer, so QueryItem, array conversion or property
                // mapping happens here for the row.
                _lastItem = this.Items[row];

                strText = _lastItem.Text;
                // The row's selected bit is requested with LVIS.SELECTED as the mask and compared
                // with that bit.
                int v = WindowsFunction.SendMessage(Handle, LVM.GETITEMSTATE, row, (int)LVIS.SELECTED);
                _isSelected = (v == LVIS.SELECTED);
            }
            else
            {
                // Columns beyond the item's subitems draw no text.
                if (_lastItem.SubItems.Count > col)
                    strText = _lastItem.SubItems[col].Text;
                else
                    // must not be null
                    strText = string.Empty;
            }

            Brush bkgrndBrush, fntBrush;
            // Selected rows use highlight colors when the control has focus and control colors
            // otherwise; other rows get new brushes made from the item's own colors.
            if (_isSelected)
            {
                if (Focused)
                {
                    bkgrndBrush = SystemBrushes.Highlight;
                    fntBrush = SystemBrushes.HighlightText;
                }
                else
                {
                    bkgrndBrush = SystemBrushes.Control;
                    fntBrush = SystemBrushes.ControlText;
                }
            }
            else
            {
                bkgrndBrush = new SolidBrush(_lastItem.BackColor);
                fntBrush = new SolidBrush(_lastItem.ForeColor);
            }

            if (col == 0)
            {
                int imgIndex = _lastItem.StateImageIndex;
                //Check StateImageList
                if (this.StateImageList != null)
                {
                    //need this check sinceAppearance Editor allows setting of an -1 and larger than 
                    //than Images.count-1 as indexed value
                    if (imgIndex >= 0 && imgIndex < this.StateImageList.Images.Count)
                    {
                        this.StateImageList.Draw(g, (int)layout.X, (int)layout.Y, 16, 16, imgIndex);
                    }
                    // Shrinking by 10 on each side moves X right 10 and cuts the width by 20, and
                    // the offset moves it another 10. Example: X 0 and width 100 become X 20 and
                    // width 80.
                    layout.Inflate(-10, 0);
                    layout.Offset(10, 0);
                }
                else if (CheckBoxes)
                {
                    // A 12 by 12 box is drawn 3 pixels in and 2 down, with the mark only when the
                    // table has the row checked; a StateImageList takes the place of this box.
                    g.DrawRectangle(SystemPens.WindowFrame, layout.X + 3, layout.Y + 2, 12, 12);
                    if (myItems.GetCheckedState(row))
                        g.DrawString("a", marlettFont, SystemBrushes.ControlText, layout.X + 1, layout.Y + 1);
                    layout.Inflate(-10, 0);
                    layout.Offset(10, 0);
                }

            }

            if (col == 0 && SmallImageList != null)
            {
                int imgIndex = _lastItem.ImageIndex;
                //need this check since Appearance Editor allows setting of an -1 and larger than 
                //than Images.count-1 as indexed value
                if (imgIndex >= 0 && imgIndex < SmallImageList.Images.Count)
                {
                    SmallImageList.Draw(g, (int)layout.X, (int)layout.Y, 16, 16, imgIndex);
                }

                // Room for the small image is reserved even when its index is out of range.
                layout.Inflate(-10, 0);
                layout.Offset(10, 0);
            }

            // The background is filled only over the remaining text area, so images and the
            // checkbox drawn to its left stay visible.
            g.FillRectangle(bkgrndBrush, layout);
            if (strText.Length > 0)
                g.DrawString(strText, _lastItem.Font, fntBrush, layout, _format);

            // System brushes are shared and must not be disposed; only the brushes created for
            // unselected rows are disposed.
            if (!_isSelected)
            {
                bkgrndBrush.Dispose();
                fntBrush.Dispose();
            }
        }


        #endregion

        #endregion

        #region Property and Method for ListView

        private Rectangle GetItemBounds(int row)
        {
            RECT r = new RECT();
            // On input the rectangle's left field carries the rectangle code for LVM.GETITEMRECT;
            // the result is copied back, the buffer freed and the bounds returned in client
            // coordinates.
            IntPtr ptrR = Marshal.AllocHGlobal(Marshal.SizeOf(r));

            r.left = 0;
            Marshal.StructureToPtr(r, ptrR, true);
            WindowsFunction.SendMessagePtr(Handle, LVM.GETITEMRECT, row, ptrR);
            r = (RECT)Marshal.PtrToStructure(ptrR, typeof(RECT));
            Marshal.FreeHGlobal(ptrR);
            return Rectangle.FromLTRB(r.left, r.top, r.right, r.bottom);
        }


        private Rectangle GetSubItemBounds(int row, int col)
        {
            int headerWidth;
            RECT subItem = new RECT();

            // For column 0 the width comes from the header's first item and the left edge from the
            // item's icon rectangle, moved 20 pixels left when checkboxes are on. Other columns
            // use LVM.GETSUBITEMRECT with the subitem index in top and a rectangle code in left.
            if (col == 0)
            {
                WindowsFunction.SendMessage(_header, HDM.GETITEMRECT, col, ref subItem);
                headerWidth = subItem.right - subItem.left;
                subItem.top = col;
                subItem.left = CO.ICON;
                WindowsFunction.SendMessage(Handle, LVM.GETITEMRECT, row, ref subItem);

                if (CheckBoxes)
                    subItem.left = (subItem.left - 20);

                subItem.right = (subItem.left + headerWidth);
            }
            else
            {
                subItem.top = col;
                subItem.left = CO.BOUNDS;
                WindowsFunction.SendMessage(Handle, LVM.GETSUBITEMRECT, row, ref subItem);
            }

            return Rectangle.FromLTRB(subItem.left, subItem.top, subItem.right, subItem.bottom);
        }

        private string GetItemText(int row, int col, ref ListViewItem lvi)
        {
            string ret = string.Empty;

            try
            {
                // Fetches the row through the indexer into lvi; a missing subitem or any exception
                // yields an empty string.
                lvi = myItems[row];
                if (col > 0)
                {
                    if (lvi.SubItems.Count > col)
                        ret = lvi.SubItems[col].Text;
                }
                else
                {
                    ret = lvi.Text;
                }
            }
            catch
            {
            }
            return ret;
        }




        /// <summary>
        /// Items
        /// </summary>
        [Category("Appearance")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public new ListViewItemCollection Items
        {
            get
            {
                return this.myItems;
            }
        }

        /// <summary>
        /// SelectedItems
        /// </summary>
        [Browsable(false)]
        public new SelectedListViewItemCollection SelectedItems
        {
            get
            {
                // Rebuilt on every access: the previous list is cleared, then each selected row is
                // found with LVM.GETNEXTITEM starting from -1 and fetched through the indexer, so
                // QueryItem runs once per selected row. The same collection instance is returned
                // each time.
                mySelectedItems.Clear();   // clear all the previous selections
                if (!this.Disposing)
                {
                    int r = -1, count;
                    count = WindowsFunction.SendMessage(Handle, LVM.GETSELECTEDCOUNT, 0, 0);
                    for (int items = 0; items < count; items++)
                    {
                        r = WindowsFunction.SendMessage(Handle, LVM.GETNEXTITEM, r, LVNI.SELECTED);
                        mySelectedItems.Add(myItems[r]);
                    }
                }
                return mySelectedItems;
            }
        }

        /// <summary>
        /// Use CheckBox in Every Item
        /// </summary>
        public new bool CheckBoxes
        {
            get
            {
                return base.CheckBoxes;
            }
            set
            {
                // Besides the base property, the checkbox extended style is set or cleared
                // directly on an existing window.
                base.CheckBoxes = value;

                if (!IsHandleCreated)
                    return;

                if (value)
                    WindowsFunction.SendMessage(Handle, LVM.SETEXTENDEDLISTVIEWSTYLE, (int)LVS_EX.CHECKBOXES, (int)LVS_EX.CHECKBOXES);
                else
                    WindowsFunction.SendMessage(Handle, LVM.SETEXTENDEDLISTVIEWSTYLE, (int)LVS_EX.CHECKBOXES, 0);
            }
        }


        /// <summary>
        /// List of Checked Items
        /// </summary>
        [Browsable(false)]
        public new CheckedIndexCollection CheckedIndices
        {
            get
            {
                // Keys are indexes of checked rows only. The same collection object is returned
                // each time, while check-all and uncheck-all replace its inner table.
                return this.myItems._checkedStates;
            }
        }


        /// <summary>
        /// Mapping Col Header and Property Name
        /// </summary>
        public string[] MappingNames
        {
            get
            {
                // Property names read from objects in ArrayList mode: the first gives the row text
                // and the rest give the subitems in order; without them the indexer throws in that
                // mode.
                return this.myItems.mapNames;
            }
            set
            {
                this.myItems.mapNames = value;
            }
        }
        #endregion
        #region Method for ListView
        /// <summary>
        /// Set Item Count in List
        /// </summary>
        /// <param name="count"></param>
        public void SetItemCount(int count)
        {
            ListViewItemCollection items = this.Items;
            // Switches to client mode, where Count is the given number and each row must come from
            // QueryItem; stored entries remain but are not shown, and later calls only change the
            // count.
            items.TypeOfCollection = CollectionType.QueryFromClient;
            items.SetVirtualItemCount(count);
        }



        /// <summary>
        /// Set an item active state
        /// </summary>
        /// <param name="index"></param>
        /// <param name="active"></param>
        public void SetItemActiveState(int index, bool active)
        {
            // Sets or clears only the selected bit of one row, or of every row for index -1, using
            // the shared unmanaged buffer.
            if (active)
            {
                lviLParam.state = (int)LVIS.SELECTED;
            }
            else
            {
                lviLParam.state = 0;
            }

            lviLParam.stateMask = (int)LVIS.SELECTED;
            lviLParam.mask = (int)LVIF.STATE;

            Marshal.StructureToPtr(lviLParam, lvPtr, true);
            WindowsFunction.SendMessagePtr(Handle, LVM.SETITEMSTATE, index, lvPtr);
        }


        /// <summary>
        /// Set Checked State of an Item.
        /// Supply an Index = -1 to CheckAll
        /// </summary>
        /// <param name="index"></param>
        /// <param name="bChecked"></param>
        public void SetItemCheckedState(int index, bool bChecked)
        {
            // A single row changes without an ItemCheck event, while index -1 checks or unchecks
            // every row and raises ItemCheckAll; either way the control repaints.
            if (index > -1)
            {
                myItems.SetCheckedState(index, bChecked);
            }
            else
            {
                myItems.SetAllCheckedState(bChecked);
                OnItemCheckAll(bChecked ? CheckState.Checked : CheckState.Unchecked);
            }

            Refresh();
        }

        /// <summary>
        /// BeginUpdate
        /// </summary>
        public void BeginUpdate()
        {
            // Only holds back item-count messages. Calls do not nest, so one EndUpdate ends any
            // number of BeginUpdate calls.
            inUpdate = true;
        }

        /// <summary>
        /// EndUpdate
        /// </summary>
        public void EndUpdate()
        {
            // Sends the count that was held back while updating.
            inUpdate = false;
            myItems.SetVirtualItemCount();
        }


        /// <summary>
        /// Ensure the Row Visible
        /// </summary>
        /// <param name="row"></param>
        public void EnsureVisible(int row)
        {
            // lParam 0 asks for the row to be made fully visible rather than partly.
            WindowsFunction.SendMessage(Handle, LVM.ENSUREVISIBLE, row, 0);
        }

        public void Sort(IComparer comp)
        {
            // Sorts the stored entries and repaints through the collection.
            this.myItems.Sort(comp);
        }
        #endregion
    }
}
