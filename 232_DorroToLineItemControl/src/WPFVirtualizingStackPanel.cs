/*
 * Adds row cleanup to virtualization: when an item's container is cleaned up, a
 * LineItemDisplayData row with a parent has that parent disposed and its own cleanup run.
 */
using System.Windows.Controls;

namespace DorroTo.LineItemControl
{
    public class WPFVirtualizingStackPanel : VirtualizingStackPanel
    {
        protected override void OnCleanUpVirtualizedItem(CleanUpVirtualizedItemEventArgs e)
        {
            // Values of any other type get only the base cleanup.
            LineItemDisplayData rowData = e.Value as LineItemDisplayData;

            base.OnCleanUpVirtualizedItem(e);
            if (rowData != null && rowData.Parent != null)
            {
                ((WPFLineItemDisplayControl)rowData.Parent).Dispose();
                rowData.VirtualizedItemCleanUp();
            }
        }
    }
}
