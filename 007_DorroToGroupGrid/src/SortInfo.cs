/*
 * Holds a sort order, sort type and sort index, and compares them against iGrid sort items, other
 * SortInfo values or grid columns.
 */
using System;

using TenTec.Windows.iGridLib;

namespace DorroTo.GroupGrid
{
    internal struct SortInfo
    {
        public int SortIndex;
        public iGSortOrder SortOrder;
        public iGSortType SortType;
        
        /// <summary>
        /// Equality looks only at SortOrder and SortType; SortIndex is ignored. For example, two
        /// entries that are both ascending and Default are equal even at different indexes.
        /// </summary>
        public override bool Equals(object obj)
        {
            // compare to iGrid's type
            if (obj is iGSortItem)
            {
                iGSortItem sortInfo = (iGSortItem)obj;
                return (this.SortOrder == sortInfo.SortOrder &&
                        this.SortType == sortInfo.SortType);
            }

            // compare to my struct
            if (obj is SortInfo)
            {
                SortInfo sortInfo = (SortInfo)obj;
                return ((this.SortOrder == sortInfo.SortOrder) &&
                        (this.SortType == sortInfo.SortType));
            }

            // compare to a column type
            if (obj is GroupGridColumn)
            {
                GroupGridColumn column = (GroupGridColumn)obj;
                return ((this.SortOrder == column.SortOrder) &&
                        (this.SortType == column.SortType));
            }

            // Any other object falls back to value-type equality, which compares all three fields
            // with an object of the same type and is false for anything else.
            return base.Equals(obj);
        }

        /// <summary>
        /// Copies the iGrid item's Index into SortIndex along with its order and type.
        /// </summary>
        public SortInfo(iGSortItem iGridSortInfo)
        {
            this.SortOrder = iGridSortInfo.SortOrder;
            this.SortType = iGridSortInfo.SortType;
            this.SortIndex = iGridSortInfo.Index;
        }
    
        /// <summary>
        /// Copies the column's current sort settings at construction; later column changes do not
        /// update this value.
        /// </summary>
        public SortInfo(GroupGridColumn column)
        {
            this.SortOrder = column.SortOrder;
            this.SortType = column.SortType;
            this.SortIndex = column.SortIndex;
        }
    }
}
