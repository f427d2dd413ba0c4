/*
 * Sorts objects by one property chosen by name at run time. Compare looks up SortColumn on
 * ObjectType through reflection, reads that property from both objects and compares them as
 * IComparable. SortingOrder is an int checked against the nested SortOrder enum: 0 means
 * Ascending, and any other value reverses the comparison. ObjectType and SortColumn must be set
 * before the first Compare call.
 */
using System;
using System.Collections;
using System.Reflection;

namespace ZALDETIA.BOMGenerator.Logic
{
    public interface IGenericComparer : IComparer
    {
        Type ObjectType { get; set; }
        string SortColumn { get; set; }
        int SortingOrder { get; set; }
    }
    public sealed class GenericComparer : IGenericComparer
    {
        public enum SortOrder
        {
            Ascending,
            Descending
        }

        private Type objectType;
        private int sortingOrder;
        private string sortcolumn = "";

        #region IGenericComparer Members
        public Type ObjectType
        {
            get { return objectType; }
            set { objectType = value; }
        }

        public String SortColumn
        {
            get { return sortcolumn; }
            set { sortcolumn = value; }
        }

        public int SortingOrder
        {
            get { return sortingOrder; }
            set { sortingOrder = value; }
        }
        #endregion

        #region IComparer Members
        public int Compare(object x, object y)
        {
            // If SortColumn names no public property, GetProperty returns null and the next line
            // throws.
            PropertyInfo propertyInfo = ObjectType.GetProperty(sortcolumn);
            IComparable obj1 = (IComparable)propertyInfo.GetValue(x, null);
            // A property value that is not IComparable fails this cast, and a null value on x
            // throws when CompareTo is called on it.
            IComparable obj2 = (IComparable)propertyInfo.GetValue(y, null);

            if (sortingOrder == (int)GenericComparer.SortOrder.Ascending)
            {
                return obj1.CompareTo(obj2);
            }
            else
            {
                // Swapping the operands flips the sign: values 3 and 5 give a negative result
                // ascending and a positive one descending.
                return obj2.CompareTo(obj1);
            }
        }
        #endregion

    }
}
