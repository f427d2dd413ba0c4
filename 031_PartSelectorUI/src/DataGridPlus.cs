/*
 * Extension helpers that find the WPF containers for a given row and cell of a DataGrid, creating
 * them on demand when the grid has not generated them yet. GetCell first calls GetRow, which asks
 * the grid's ItemContainerGenerator for the row and, if there is none, updates layout and scrolls
 * the item into view before asking again. GetCell then uses GetVisualChild to search the row's
 * visual tree for the cells presenter and asks that presenter's generator for the cell. Any lookup
 * that still finds nothing returns null.
 */
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media;

namespace PartSelectorUI
{
    /// <summary>
    /// Handle to DataGrid helper functions
    /// </summary>
    public static class DataGridPlus
    {
        /// <summary>
        /// Returns null when the row can't be created or when the presenter is still missing after
        /// the template is applied. columnIndex indexes both dataGrid.Columns and the presenter's
        /// cells, so index 5 means the sixth column.
        /// </summary>
        public static DataGridCell GetCell(this DataGrid dataGrid, int rowIndex, int columnIndex)
        {
            DataGridRow row = dataGrid.GetRow(rowIndex);
            if (row != null)
            {
                // This assumes the row template contains a DataGridCellsPresenter. A newly created
                // row may not have its template applied yet, so it is applied and the search retried.
                DataGridCellsPresenter presenter = DataGridPlus.GetVisualChild<DataGridCellsPresenter>(row);
                if (presenter == null)
                {
                    row.ApplyTemplate();
                    // Scrolling makes the grid lay out the row so that its template parts,
                    // including the presenter, exist for the second search.
                    dataGrid.ScrollIntoView(row, dataGrid.Columns[columnIndex]);
                    presenter = DataGridPlus.GetVisualChild<DataGridCellsPresenter>(row);
                    if (presenter == null)
                    {
                        return null;
                    }
                }
                DataGridCell cell = (DataGridCell)presenter.ItemContainerGenerator.ContainerFromIndex(columnIndex);
                if (cell == null)
                {
                    // A cell in a column that is off screen may not be generated yet, so scrolling
                    // to that column gives the second lookup a chance to find it.
                    dataGrid.ScrollIntoView(row, dataGrid.Columns[columnIndex]);
                    cell = (DataGridCell)presenter.ItemContainerGenerator.ContainerFromIndex(columnIndex);
                }
                return cell;
            }
            return null;
        }

        public static DataGridRow GetRow(this DataGrid dataGrid, int rowIndex)
        {
            DataGridRow row = (DataGridRow)dataGrid.ItemContainerGenerator.ContainerFromIndex(rowIndex);
            if (row == null)
            {
                // UpdateLayout lets pending layout finish first; an index of Items.Count or more
                // throws on the next line.
                dataGrid.UpdateLayout();
                dataGrid.ScrollIntoView(dataGrid.Items[rowIndex]);
                row = (DataGridRow)dataGrid.ItemContainerGenerator.ContainerFromIndex(rowIndex);
            }
            return row;
        }

        /// <summary>
        /// Depth-first, pre-order search: each child is tested, then its subtree, before the next
        /// sibling. For example, row → border → presenter returns the presenter, and the result is
        /// null if nothing matches.
        /// </summary>
        public static T GetVisualChild<T>(Visual parent) where T : Visual
        {
            T child = default(T);
            int numVisuals = VisualTreeHelper.GetChildrenCount(parent);
            for (int i = 0; i < numVisuals; i++)
            {
                Visual visual = (Visual)VisualTreeHelper.GetChild(parent, i);
                child = visual as T;
                if (child == null)
                {
                    child = GetVisualChild<T>(visual);
                }
                if (child != null)
                {
                    break;
                }
            }
            return child;
        }
    }
}
