using System;

namespace DorroTo.LineItemControl
{
    /// <summary>
    /// What a drop of dragged line items carries to a LineItemSelectedDragEventHandler; the items themselves
    /// are handed on beside it.
    /// </summary>
    public class ProcessDropEventArgs<ItemType> : EventArgs where ItemType : class
    {
    }
}
