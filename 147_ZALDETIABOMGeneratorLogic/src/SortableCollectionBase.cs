using System;
using System.Collections;

namespace ZALDETIA.BOMGenerator.Logic
{
    /// <summary>
    /// The base of the BOM generator's typed lists: a CollectionBase that sorts its items on the
    /// property named by SortColumn (through GenericComparer) in SortingOrder.
    /// </summary>
    public class SortableCollectionBase : CollectionBase, ISortable
    {
        private string sSortColumn = "";
        private GenericComparer.SortOrder eSortingOrder = GenericComparer.SortOrder.Ascending;
        private Type oSortObjectType;

        public string SortColumn { get { return sSortColumn; } set { sSortColumn = value; } }

        public GenericComparer.SortOrder SortingOrder { get { return eSortingOrder; } set { eSortingOrder = value; } }

        public Type SortObjectType { get { return oSortObjectType; } set { oSortObjectType = value; } }

        protected void SetSortColumn(string NewSortColumn)
        {
            sSortColumn = NewSortColumn;
        }

        public void Sort()
        {
            GenericComparer oComparer = new GenericComparer();
            oComparer.ObjectType = oSortObjectType;
            oComparer.SortColumn = sSortColumn;
            oComparer.SortingOrder = (int)eSortingOrder;
            InnerList.Sort(oComparer);
        }
    }
}
