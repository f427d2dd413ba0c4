// The view library's own classes that its grid adapters and the scheduler's parts name and no file of the first commit
// declares; written from their callers (the members they use, nothing more). A view itself (IView) is handed in by the
// screen that shows it.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.View
{
    /// <summary>The kind of a scheduler view (the list a screen shows).</summary>
    public enum ViewTypes
    {
        eGeneral,
        Assembly,
        AssemblyToSchedule,
        AssemblyView,
        Cutlist,
        Dispatch,
        Location,
        Shipping,
        ShippingDetails,
        WorkOrder
    }

    /// <summary>How a view field's column is summed up in a group.</summary>
    public enum ViewFieldSummaryType
    {
        none,
        count,
        min,
        max,
        average,
        last,
        sum,
        percentAll,
        percentGroup,
        countDistinct,
        sumDistinct,
        calculateFromAggregates,
        first,
        median
    }

    /// <summary>A scheduler view: its fields (the columns), its items (the rows), its sort and filter.</summary>
    public interface IView
    {
        /// <summary>The view's ViewField objects, in column order.</summary>
        ArrayList Fields { get; }
        ViewItemCollection ViewItems { get; }
        /// <summary>The sort fields; those that are ISortByViewColumn and IComparer replace the fields' default sort.</summary>
        ArrayList ViewSortFields { get; }
        bool DefaultSortOverridden();
        bool DoesViewItemMatchFilter(ViewItem Item);
    }

    /// <summary>A column of a view.</summary>
    public class ViewField
    {
        public string ID { get; set; }
        public string Name { get; set; }
        public Type ColumnType { get; set; }
        public int ColumnWidth { get; set; }
        public bool IsGroup { get; set; }
        public ViewFieldSummaryType SummaryType { get; set; }
        public SortOrder DefaultSortOrder { get; set; }
        public int DefaultSortIndex { get; set; }
    }

    /// <summary>A sort that orders a view by one of its columns (the column's index).</summary>
    public interface ISortByViewColumn
    {
        int SortField { get; }
    }

    public interface IViewValue
    {
        object Value { get; }
    }

    /// <summary>One cell of a view item.</summary>
    public class ViewValue : IViewValue
    {
        public object Value { get; set; }
    }

    /// <summary>A row of a view: its values, in the order of the view's fields, and the object behind it.</summary>
    public class ViewItem
    {
        public List<IViewValue> Fields { get; } = new List<IViewValue>();
        /// <summary>The object behind the row; the row formatters read its state (Hold, Rework, ...) by name.</summary>
        public dynamic Tag { get; set; }
    }

    public class ViewItemCollection : List<ViewItem>
    {
    }

    /// <summary>The object behind a shipping view's row: its work order.</summary>
    public class ShippingViewTag
    {
        public WorkOrder WorkOrder { get; set; }
        public bool BackOrdered { get; set; }
    }
}
