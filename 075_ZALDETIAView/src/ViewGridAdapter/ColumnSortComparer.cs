using System;
using System.Collections.Generic;

namespace ZALDETIA.View.ViewGridAdapter
{
    /// <summary>
    /// Created specifically to enable us to pass a delegate as an IComparer class.  
    /// Used by our grid widget.
    /// </summary>
    internal class ColumnSortComparer : System.Collections.IComparer
    {
        private Comparison<string> m_oCompare = null;

        /// <summary>
        /// Initializes an instance of the ColumnSortComparer class with the specified Sort 
        /// delegate. 
        /// </summary>
        /// <param name="comparison">A delegate which will provide this class with the
        /// comparison to use when called upon to compare two items.</param>
        public ColumnSortComparer(Comparison<string> comparison)
        {
            m_oCompare = comparison;
        }

        #region IComparer Members

        /// <summary>
        /// Compares two items, and returns the comparison results to instruct the 
        /// calling entity on the relative sort order of the values.
        /// </summary>
        /// <param name="x"></param>
        /// <param name="y"></param>
        /// <returns></returns>
        public int Compare(object x, object y)
        {
            // A null sorts after any non-null value and two nulls are equal; non-null values are
            // compared by their ToString text only.
            if (!object.ReferenceEquals(x, null))
            {
                if (!object.ReferenceEquals(y, null))
                {
                    return m_oCompare(x.ToString(), y.ToString());
                }
                else
                {
                    return -1;
                }
            }
            else
            {
                if (!object.ReferenceEquals(y, null))
                {
                    return 1;
                }
                else
                {
                    return 0;
                }
            }
        }

        #endregion
    }
}
