/*
 * Declares the sort settings GenericComparer uses, a column name, an order and an object type,
 * plus Sort.
 */
using System;

namespace ZALDETIA.BOMGenerator.Logic
{
    public interface ISortable
    {
        string SortColumn
        {
            get;
            set;
        }
        GenericComparer.SortOrder SortingOrder
        {
            get;
            set;
        }
        Type SortObjectType
        {
            get;
            set;
        }
        void Sort();
    }
}
