/*
 * Sorts objects by the value of one named public property, read by reflection from each object.
 * The stored Type is not checked against the property; it only tells ZALDETIAComparer how to parse
 * the two values, and String is used when a constructor omits it. The sort order is applied
 * afterwards by flipping the sign, and all three settings can be changed through properties
 * between sorts.
 */
using System;
using System.Collections;
using System.Reflection;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Non-generic comparer that sorts objects by a named public property using ZALDETIAComparer.
    /// </summary>
    public class ObjectComparer : IComparer
    {
        /// <summary>
        /// Only Descending changes the result; None sorts the same as Ascending.
        /// </summary>
        public enum SortOrders : int { None = 0, Ascending = 1, Descending = 2 };

        private string m_sPropertyName;
        private Type m_oPropertyType;
        private SortOrders m_eSortOrder;

        public ObjectComparer(string propertyName)
            : this(propertyName, typeof(String), SortOrders.Ascending)
        {
        }

        public ObjectComparer(string propertyName, Type propertyType)
            : this(propertyName, propertyType, SortOrders.Ascending)
        {
        }

        public ObjectComparer(string propertyName, SortOrders order)
            : this(propertyName, typeof(String), order)
        {
        }

        public ObjectComparer(string propertyName, Type propertyType, SortOrders order)
        {
            m_sPropertyName = propertyName;
            m_oPropertyType = propertyType;
            m_eSortOrder = order;
        }

        public int Compare(Object o1, Object o2)
        {
            Type loObjType1 = o1.GetType();
            Type loObjType2 = o2.GetType();
            // Always type-checking a vital part of any robust Compare
            if (loObjType1 != loObjType2)
            {
                // A subclass and its base count as different types here, since GetType returns the
                // exact runtime type.
                throw new ArgumentException("The objects are not of the same type.");
            }

            // GetProperty matches the name case-sensitively among public properties.
            PropertyInfo pi1 = loObjType1.GetProperty(m_sPropertyName);
            PropertyInfo pi2 = loObjType2.GetProperty(m_sPropertyName);
            object val1 = pi1.GetValue(o1, null);
            object val2 = pi2.GetValue(o2, null);
            int liCompareResult = ZALDETIAComparer.Compare(val1, val2, m_oPropertyType);
            if (this.m_eSortOrder == SortOrders.Descending)
            {
                // Descending flips the sign: values 3 and 7 compared as Int32 give -1, which is
                // returned as 1.
                liCompareResult *= -1;
            }
            return liCompareResult;
        }

        public string PropertyName
        {
            get { return this.m_sPropertyName; }
            set { this.m_sPropertyName = value; }
        }

        public Type PropertyType
        {
            get { return this.m_oPropertyType; }
            set { this.m_oPropertyType = value; }
        }

        public SortOrders SortOrder
        {
            get { return this.m_eSortOrder; }
            set { this.m_eSortOrder = value; }
        }
    }
}
