/*
 * Models performance ratings. Each definition holds a rating's backend key, display text, Order,
 * placeholder texts and visibility. Each value holds one rating's shown result, tied to a
 * definition through its BackendName. The definition list is a BindingList that sorts itself by
 * Order and tells bound controls to reload. The value list finds values by definition or by
 * backend name. Both lists clone their items one by one.
 */
using System.Collections.Generic;
using System.ComponentModel;


namespace WeltaRia
{
    public class PerformanceRatingDefinition
    {
        public string BackendName
        {
            get;
            set;
        }
        public string Description
        {
            get;
            set;
        }
        public string DisplayName
        {
            get;
            set;
        }
        public string NotApplicableValue
        {
            get;
            set;
        }
        public string NotSetValue
        {
            get;
            set;
        }
        public int Order
        {
            get;
            set;
        }
        public PerformanceRatingDefinitionVisibility Visibility
        {
            get;
            set;
        }

        /// <summary>
        /// The default constructor sets Order to -1, Visibility to Always and every string to
        /// empty.
        /// </summary>
        public PerformanceRatingDefinition()
            : this(string.Empty, string.Empty, -1, string.Empty, string.Empty, string.Empty, PerformanceRatingDefinitionVisibility.Always)
        {
        }
        public PerformanceRatingDefinition(string sBackendName, string sDisplayName, int iOrder, string sDesc, string sNotApplicableValue, string sNotSetValue, PerformanceRatingDefinitionVisibility eVisibility)
        {
            BackendName = sBackendName;
            Description = sDesc;
            DisplayName = sDisplayName;
            NotApplicableValue = sNotApplicableValue;
            NotSetValue = sNotSetValue;
            Order = iOrder;
            Visibility = eVisibility;
        }
        /// <summary>
        /// Builds the copy through the default constructor and then overwrites each of its seven
        /// properties.
        /// </summary>
        public PerformanceRatingDefinition Clone()
        {
            return new PerformanceRatingDefinition()
            {
                BackendName = this.BackendName,
                Description = this.Description,
                DisplayName = this.DisplayName,
                NotApplicableValue = this.NotApplicableValue,
                NotSetValue = this.NotSetValue,
                Order = this.Order,
                Visibility = this.Visibility
            };
        }

        public override string ToString()
        {
            return DisplayName;
        }
    }

    public class PerformanceRatingDefinitionList : BindingList<PerformanceRatingDefinition>
    {
        /// <summary>
        /// Sort state read back by SortDirectionCore and SortPropertyCore. sortProperty stays null
        /// until a sort is applied, and sortDirection starts as Ascending.
        /// </summary>
        ListSortDirection sortDirection;
        PropertyDescriptor sortProperty;

        /// <summary>
        /// Clones each definition so that edits to the copy leave this list's items alone. The copy
        /// does not take over the sort property or sort direction.
        /// </summary>
        public PerformanceRatingDefinitionList Clone()
        {
            PerformanceRatingDefinitionList oPRDL = new PerformanceRatingDefinitionList();
            foreach (PerformanceRatingDefinition oPRD in this)
            {
                oPRDL.Add(oPRD.Clone());
            }
            return oPRDL;
        }

        /// <summary>
        /// Ascending by Order, so Orders 3, 1, 2 become 1, 2, 3.
        /// </summary>
        public void Sort()
        { this.Sort(ListSortDirection.Ascending); }


        public void Sort(ListSortDirection Direction)
        {
            // The Order descriptor is looked up by name on a throwaway instance. The lookup is
            // case-sensitive, so if the property is renamed, Find returns null and the comparer
            // treats every pair as equal.
            this.ApplySortCore(TypeDescriptor.GetProperties(new PerformanceRatingDefinition()).Find("Order", false), Direction);
        }

        /// <summary>
        /// Reporting sorting support lets binding sources call ApplySortCore.
        /// </summary>
        protected override bool SupportsSortingCore
        {
            get { return true; }
        }

        /// <summary>
        /// Checks each adjacent pair against the stored property and direction every time it is
        /// read; nothing is cached. It is true with no sort property or fewer than two items. For
        /// example, ascending Orders 1, 3, 2 give diff &gt; 0 for the pair (3, 2), so the result is
        /// false.
        /// </summary>
        protected override bool IsSortedCore
        {
            get
            {
                for (int iIdx = 0; iIdx < Items.Count - 1; ++iIdx)
                {
                    PerformanceRatingDefinition lhs = Items[iIdx];
                    PerformanceRatingDefinition rhs = Items[1 + iIdx];

                    PropertyDescriptor prop = SortPropertyCore;
                    if (prop != null)
                    {
                        object lhsV = lhs == null ? null : prop.GetValue(lhs);
                        object rhsV = rhs == null ? null : prop.GetValue(rhs);

                        int diff;

                        // A null value on the left always counts as smaller, even when the right
                        // value is also null.
                        if (lhsV == null) diff = -1;    // nulls go at start
                        else if (rhsV == null) diff = 1;    // nulls go at start
                        else diff = Comparer<object>.Default.Compare(lhsV, rhsV);

                        if (this.SortDirectionCore == ListSortDirection.Descending) diff = -diff; // reverse new order

                        if (diff > 0)
                            return false;
                    }
                }
                return true;
            }
        }

        protected override ListSortDirection SortDirectionCore
        {
            get
            {
                return sortDirection;
            }
        }

        protected override PropertyDescriptor SortPropertyCore
        {
            get
            {
                return sortProperty;
            }
        }

        /// <summary>
        /// The property and direction are stored before sorting because the comparison delegate
        /// reads these fields. The cast relies on Items being the List&lt;T&gt; that BindingList's
        /// parameterless constructor creates. List.Sort is not stable, so definitions with equal
        /// Order may swap places.
        /// </summary>
        protected override void ApplySortCore(PropertyDescriptor prop, ListSortDirection direction)
        {
            sortProperty = prop;
            sortDirection = direction;

            ((List<PerformanceRatingDefinition>)Items).Sort(delegate(PerformanceRatingDefinition lhs,
                PerformanceRatingDefinition rhs)
            {
                if (sortProperty != null)
                {
                    object lhsV = lhs == null ? null : sortProperty.GetValue(lhs);
                    object rhsV = rhs == null ? null : sortProperty.GetValue(rhs);

                    int diff;

                    if (lhsV == null) diff = -1;    // nulls go at start
                    else if (rhsV == null) diff = 1;    // nulls go at start
                    else diff = Comparer<object>.Default.Compare(lhsV, rhsV);

                    if (sortDirection == ListSortDirection.Descending) diff = -diff; // reverse order
                    return diff;
                }
                // With no sort property, every pair compares as equal.
                return 0;
            }
            );
            // Sorting Items directly raises no per-item events, so one Reset notification tells
            // bound controls to reload the whole list.
            OnListChanged(new ListChangedEventArgs(ListChangedType.Reset, -1));
        }

        /// <summary>
        /// Clears the sort state but leaves the items in their current order.
        /// </summary>
        protected override void RemoveSortCore()
        {
            sortDirection = ListSortDirection.Ascending;
            sortProperty = null;
        }
    }

    public class PerformanceRatingValue
    {
        public string DefinitionBackendName
        {
            get;
            set;
        }
        public string DisplayTextValue
        {
            get;
            set;
        }
        public string ImageFileName
        {
            get;
            set;
        }
        public bool NotApplicable
        {
            get;
            set;
        }
        public bool NotSet
        {
            get;
            set;
        }
        public PerformanceRatingValueType Type
        {
            get;
            set;
        }

        /// <summary>
        /// Defaults to empty strings, both flags false, and the Text type.
        /// </summary>
        public PerformanceRatingValue()
            : this(string.Empty, string.Empty, string.Empty, false, false, PerformanceRatingValueType.Text)
        {
        }

        public PerformanceRatingValue(string sDefinitionBackendName, string sDisplayTextValue, string sImageFileName, bool bNotApplicable, bool bNotSet, PerformanceRatingValueType eType)
        {
            DefinitionBackendName = sDefinitionBackendName;
            DisplayTextValue = sDisplayTextValue;
            ImageFileName = sImageFileName;
            NotApplicable = bNotApplicable;
            NotSet = bNotSet;
            Type = eType;
        }

        public PerformanceRatingValue Clone()
        {
            return new PerformanceRatingValue()
            {
                DefinitionBackendName = this.DefinitionBackendName,
                DisplayTextValue = this.DisplayTextValue,
                ImageFileName = this.ImageFileName,
                NotApplicable = this.NotApplicable,
                NotSet = this.NotSet,
                Type = this.Type
            };
        }

        public override string ToString()
        {
            return DisplayTextValue;
        }
    }

    public class PerformanceRatingValueList : List<PerformanceRatingValue>
    {
        /// <summary>
        /// Delegates to the name indexer using the definition's BackendName; a null definition
        /// returns null instead of throwing.
        /// </summary>
        public PerformanceRatingValue this[PerformanceRatingDefinition oDefinition]
        {
            get
            {
                if (oDefinition == null) return null;
                return this[oDefinition.BackendName];
            }
        }

        /// <summary>
        /// Searches the list in order and returns the first value whose DefinitionBackendName
        /// equals the key, using case-sensitive ordinal comparison; returns null if none match.
        /// Equals is called on each stored name, so every value checked needs a non-null
        /// DefinitionBackendName.
        /// </summary>
        public PerformanceRatingValue this[string DefinitionBackendName]
        {
            get
            {
                foreach (PerformanceRatingValue oPRV in this)
                {
                    if (oPRV.DefinitionBackendName.Equals(DefinitionBackendName))
                    {
                        return oPRV;
                    }
                }
                return null;
            }
        }

        /// <summary>
        /// Copies item by item through PerformanceRatingValue.Clone, so the returned values can be
        /// edited without changing this list's.
        /// </summary>
        public PerformanceRatingValueList Clone()
        {
            PerformanceRatingValueList oPRVL = new PerformanceRatingValueList();
            foreach (PerformanceRatingValue oPRV in this)
            {
                oPRVL.Add(oPRV.Clone());
            }
            return oPRVL;
        }

        /// <summary>
        /// A string overload next to List.Contains that uses the same matching as the name indexer,
        /// so it is true exactly when that indexer returns a value.
        /// </summary>
        public bool Contains(string DefinitionBackendName)
        {
            foreach (PerformanceRatingValue oPRV in this)
            {
                if (oPRV.DefinitionBackendName.Equals(DefinitionBackendName))
                {
                    return true;
                }
            }
            return false;
        }

    }
}
