/*
 * Parses and orders four-part dotted version numbers, and gives data-bound lists sorting and
 * searching by property. AdvancedVersionDetails builds its four fields from a string, and all its
 * relational operators share one field-by-field comparison. SortableBindingList turns a sort
 * request from a bound control into a PropertyComparer, sorts its backing list in place, records
 * the property and direction, and raises a Reset so views redraw. PropertyComparer reads the named
 * property by reflection and compares the values with the default comparer.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Collections;
using System.Reflection;

namespace ZALDETIA.BOMGenerator.Logic
{
    public class AdvancedVersionDetails
    {
        private int iMajorVersion;
        private int iMinorVersion;
        private int iBuildVersion;
        private int iRevisionVersion;

        public AdvancedVersionDetails()
        { }

        /// <summary>
        /// Only an exactly four-part string is parsed, so "1.2.3" yields 0.0.0.0. A part that isn't
        /// an integer makes Convert.ToInt32 throw, and a null string throws at Split.
        /// </summary>
        public static AdvancedVersionDetails CreateDetailsFromString(string Version)
        {
            AdvancedVersionDetails oNewVersion = new AdvancedVersionDetails();
            string[] VersionParts = Version.Split(new string[] { "." }, StringSplitOptions.None);
            if (VersionParts.Length == 4)
            {
                oNewVersion.MajorVersion = Convert.ToInt32(VersionParts[0]);
                oNewVersion.MinorVersion = Convert.ToInt32(VersionParts[1]);
                oNewVersion.BuildVersion = Convert.ToInt32(VersionParts[2]);
                oNewVersion.RevisionVersion = Convert.ToInt32(VersionParts[3]);
            }
            return oNewVersion;
        }

        private static int CompareVersions(AdvancedVersionDetails Version1, AdvancedVersionDetails Version2)
        {
            if (Version1.MajorVersion != Version2.MajorVersion)
                return Version1.MajorVersion.CompareTo(Version2.MajorVersion);
            if (Version1.MinorVersion != Version2.MinorVersion)
                return Version1.MinorVersion.CompareTo(Version2.MinorVersion);
            if (Version1.BuildVersion != Version2.BuildVersion)
                return Version1.BuildVersion.CompareTo(Version2.BuildVersion);
            return Version1.RevisionVersion.CompareTo(Version2.RevisionVersion);
        }

        public static bool operator <(AdvancedVersionDetails Version1, AdvancedVersionDetails Version2)
        {
            return CompareVersions(Version1, Version2) < 0;
        }

        public static bool operator >(AdvancedVersionDetails Version1, AdvancedVersionDetails Version2)
        {
            return CompareVersions(Version1, Version2) > 0;
        }

        public static bool operator <=(AdvancedVersionDetails Version1, AdvancedVersionDetails Version2)
        {
            return CompareVersions(Version1, Version2) <= 0;
        }

        public static bool operator >=(AdvancedVersionDetails Version1, AdvancedVersionDetails Version2)
        {
            return CompareVersions(Version1, Version2) >= 0;
        }

        public int MajorVersion
        {
            get { return iMajorVersion; }
            set { iMajorVersion = value; }
        }

        public int MinorVersion
        {
            get { return iMinorVersion; }
            set { iMinorVersion = value; }
        }

        public int BuildVersion
        {
            get { return iBuildVersion; }
            set { iBuildVersion = value; }
        }

        public int RevisionVersion
        {
            get { return iRevisionVersion; }
            set { iRevisionVersion = value; }
        }
    }

    public class PropertyComparer<T> : IComparer<T>
    {
        private readonly PropertyInfo _propertyInfo;
        private readonly ListSortDirection _sortDirection;

        /// <summary>
        /// The lookup ignores case and includes inherited public instance properties. If no
        /// property matches, _propertyInfo stays null and Compare throws.
        /// </summary>
        public PropertyComparer(ListSortDirection sortDirection, string propertyToSort)
        {
            _sortDirection = sortDirection;
            _propertyInfo = typeof(T).GetProperty(propertyToSort, BindingFlags.Instance | BindingFlags.Public | BindingFlags.IgnoreCase | BindingFlags.FlattenHierarchy);
        }

        #region IComparer<T> Members

        /// <summary>
        /// Descending order is produced by swapping the arguments rather than negating the result.
        /// Comparer.Default puts null before any value and throws if a value isn't IComparable.
        /// </summary>
        public int Compare(T x, T y)
        {
            object xValue = _propertyInfo.GetValue(x, null);
            object yValue = _propertyInfo.GetValue(y, null);

            if (_sortDirection == ListSortDirection.Ascending)
                return System.Collections.Comparer.Default.Compare(xValue, yValue);
            else
                return System.Collections.Comparer.Default.Compare(yValue, xValue);
        }

        #endregion
    }

    public class SortableBindingList<T> : BindingList<T>
    {
        /// <summary>
        /// Sort state that the BindingList sort API reads back through IsSortedCore,
        /// SortPropertyCore and SortDirectionCore.
        /// </summary>
        bool bIsSorted;
        PropertyDescriptor oCurrentSortProperty;
        ListSortDirection oCurrentSortDirection;

        protected override bool SupportsSortingCore
        {
            get { return true; }
        }

        protected override bool IsSortedCore
        {
            get { return bIsSorted; }
        }

        /// <summary>
        /// Only clears the flag; items keep their current sorted order.
        /// </summary>
        protected override void RemoveSortCore()
        {
            bIsSorted = false;
        }

        /// <summary>
        /// Linear scan returning the first index whose property value equals key, or -1.
        /// object.Equals lets null match a null value.
        /// </summary>
        protected override int FindCore(PropertyDescriptor prop, object key)
        {
            for (int i = 0; i < Count; ++i)
            {
                T item = this[i];
                if (object.Equals(prop.GetValue(item), key))
                {
                    return i;
                }
            }
            return -1;
        }

        protected override ListSortDirection SortDirectionCore
        {
            get { return oCurrentSortDirection; }
        }

        protected override PropertyDescriptor SortPropertyCore
        {
            get { return oCurrentSortProperty; }
        }

        /// <summary>
        /// Sorting needs the backing store to be a List&lt;T&gt;, which the parameterless
        /// BindingList constructor provides. A list wrapped around another IList&lt;T&gt; is left
        /// unsorted and reported unsorted.
        /// </summary>
        protected override void ApplySortCore(PropertyDescriptor prop, ListSortDirection direction)
        {
            List<T> items = this.Items as List<T>;

            if (items != null)
            {
                oCurrentSortProperty = prop;
                oCurrentSortDirection = direction;
                PropertyComparer<T> pc = new PropertyComparer<T>(direction, prop.Name);
                // List.Sort is not stable, so items with equal keys may swap places on each sort.
                items.Sort(pc);
                bIsSorted = true;
            }
            else
                bIsSorted = false;
            // Let bound controls know they should refresh their views
            this.OnListChanged(new ListChangedEventArgs(ListChangedType.Reset, -1));
        }
    }
}
