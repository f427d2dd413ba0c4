/*
 * Builds a quantity grid in code from its data context. Across the top, a horizontal line shows
 * the HeaderCells collection. Below it, a scroll viewer lists Rows, and each row is templated as
 * its own horizontal line bound to that row's Cells. Every cell, header or row, is templated by a
 * BuildMoreCellDataTemplateSelector.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;

namespace WeltaRia.DECGraphic.BuildMore
{
    /// <summary>
    /// The Build More quantity grid: the data context's header cells on top, then one line of cells
    /// a row, each cell shown in the template that BuildMoreCellDataTemplateSelector picks for it.
    /// </summary>
    public class BuildMoreAnswerGrid : DockPanel
    {
        public BuildMoreAnswerGrid()
        {
            ItemsControl header = NewCellLine("HeaderCells");
            DockPanel.SetDock(header, Dock.Top);
            Children.Add(header);

            // A FrameworkElementFactory is used because the row template must create a separate
            // ItemsControl for each row. Its "Cells" binding resolves against that row item.
            FrameworkElementFactory rowCells = new FrameworkElementFactory(typeof(ItemsControl));
            rowCells.SetBinding(ItemsControl.ItemsSourceProperty, new Binding("Cells"));
            rowCells.SetValue(ItemsControl.ItemTemplateSelectorProperty, new BuildMoreCellDataTemplateSelector());
            rowCells.SetValue(ItemsControl.ItemsPanelProperty, HorizontalPanel());

            ItemsControl rows = new ItemsControl { ItemTemplate = new DataTemplate { VisualTree = rowCells } };
            rows.SetBinding(ItemsControl.ItemsSourceProperty, new Binding("Rows"));
            // Only the rows scroll. The header stays docked on top, and this last child fills the
            // rest of the panel.
            Children.Add(new ScrollViewer { Content = rows });
        }

        private static ItemsControl NewCellLine(string path)
        {
            ItemsControl line = new ItemsControl { ItemTemplateSelector = new BuildMoreCellDataTemplateSelector(), ItemsPanel = HorizontalPanel() };
            line.SetBinding(ItemsControl.ItemsSourceProperty, new Binding(path));
            return line;
        }

        private static ItemsPanelTemplate HorizontalPanel()
        {
            // Each call returns a new horizontal StackPanel template, so the header line and the
            // row template do not share one instance.
            FrameworkElementFactory panel = new FrameworkElementFactory(typeof(StackPanel));
            panel.SetValue(StackPanel.OrientationProperty, Orientation.Horizontal);
            return new ItemsPanelTemplate(panel);
        }
    }
}
