/*
 * Describes one grid column: its key and name, the aggregate used in its group summaries, sorting,
 * width, image display and an optional formatter. GroupGridCellInfo records a value together with
 * the owning column's index and key at the moment it is built.
 */
using System;
using System.Collections;

using DorroTo.GroupGrid.Aggregates;
using TenTec.Windows.iGridLib;

namespace DorroTo.GroupGrid
{
    [Serializable]
    public class GroupGridColumn
    {
        private IComparer m_oSortComparer;

        public GroupGridColumn()
        {
            Width = 0;
            SortType = iGSortType.Default;
            SortOrder = iGSortOrder.Ascending;
            AggregateAction = AggregateAction.None;
            ImageDisplayStyle = CellImageDisplayStyle.Text;
            // The identity generator makes GenerateItem return cell values unchanged unless a
            // custom ItemGenerator is assigned.
            ItemGenerator = new Func<object, object>(DefaultItemGenerator);
            HideSummary = false;
        }

        public AggregateAction AggregateAction { get; set; }

        public IGroupGridCellFormatter CellFormatProvider { get; set; }

        public int CollectionIndex { get; set; }

        public CellImageDisplayStyle ImageDisplayStyle { get; set; }

        public bool IsGroup { get; set; }

        public string Key { get; set; }

        public string Name { get; set; }

        public bool HideSummary { get; set; }

        /// <summary>
        /// Assigning a comparer switches SortType to CustomCompareMethod, and assigning null
        /// switches it back to Default. Setting SortType directly afterwards can change this
        /// pairing again.
        /// </summary>
        public IComparer SortComparer
        {
            get { return m_oSortComparer; }
            set
            {
                m_oSortComparer = value;
                if (value != null)
                    SortType = iGSortType.CustomCompareMethod;
                else
                    SortType = iGSortType.Default;
            }
        }

        public int SortIndex { get; set; }

        public iGSortOrder SortOrder { get; set; }

        public iGSortType SortType { get; set; }

        public Type ValueType { get; set; }

        public int Width { get; set; }

        /// <summary>
        /// Falls back to the identity generator when ItemGenerator has been set to null, so a value
        /// is always returned.
        /// </summary>
        public object GenerateItem(object value)
        {
            if (ItemGenerator != null)
                return ItemGenerator(value);
            return this.DefaultItemGenerator(value);
        }

        public Func<object, object> ItemGenerator { get; set; }

        private object DefaultItemGenerator(object value)
        {
            return value;
        }
    }

    [Serializable]
    public struct GroupGridCellInfo
    {
        public string OwnerKey { get; set; }
        public int CollectionIndex { get; set; }
        public object Value { get; set; }

        /// <summary>
        /// OwningColumn must be non-null. Key is copied as is, without falling back to Name, and
        /// later changes to the column do not update this struct.
        /// </summary>
        public GroupGridCellInfo(object Value, GroupGridColumn OwningColumn)
            : this()
        {
            CollectionIndex = OwningColumn.CollectionIndex;
            OwnerKey = OwningColumn.Key;
            this.Value = Value;
        }
    }
}
