using System;
using System.Collections.Generic;

//This namespace is for all projects that deal with source code, development, support and testing

namespace WeltaRia
{
    /// <summary>
    /// A list of scripts that can be put in ascending ID order for display or processing.
    /// </summary>
    public class SourceCodeInfoList : List<SourceCodeInfo>
    {
        public void SortByID()
        {
            this.Sort(new SourceCodeInfoComparer());
        }

        // Create an IComparer for sorting by SourceCodeInfo ID
        private class SourceCodeInfoComparer : IComparer<SourceCodeInfo>
        {
            public int Compare(SourceCodeInfo x, SourceCodeInfo y)
            {
                // Compares IDs only, so the order among scripts with equal IDs is unspecified
                // because List.Sort is not stable. A null entry throws here.
                return x.ID.CompareTo(y.ID);  
            }
        }
    }
}
