using System;
using System.Collections;
using System.Collections.Generic;

namespace WeltaRia.Data
{
    /// <summary>
    /// A TreeNode Order comparer.
    /// </summary>
    public class TreeNodeComparer : MarshalByRefObject, IComparer, IComparer<TreeNode>
    {
        /// <summary>
        /// Given two TreeNodes performs a comparison based on its Order.
        /// </summary>
        /// <param name="obj1">TreeNode 1</param>
        /// <param name="obj2">TreeNode 2</param>
        /// <returns></returns>
        public int Compare(Object obj1, Object obj2)
        {
            // Null arguments compare equal; non-TreeNode objects throw InvalidCastException.
            if (obj1 != null && obj2 != null)
            {
                return Compare((TreeNode)obj1, (TreeNode)obj2);
            }

            return 0;
        }
    
        /// <inheritdoc/>
        public int Compare(TreeNode q1, TreeNode q2)
        {
            int order1 = q1.Order;
            int order2 = q2.Order;

            if (order1 < order2)
            {
                return -1;
            }
            else if (order1 > order2)
            {
                return 1;
            }
            else
            {
                return 0;
            }
        }
    }
}
