/*
 * Checks the grid's tooltip for one chosen column. HoverGrid raises a mouse move just inside a
 * cell and reads the private toolTip1 field by reflection, treating an inactive tooltip as none.
 * The first test sets the tooltip column to 1 and the line limit to 10 after binding a table.
 * Hovering a long cell shows its text wrapped, a short cell shows it as is, and another column
 * shows nothing. The second test chooses the column before binding a view.
 */
using System.Data;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using DorroTo;
using Xunit;

namespace Suite.Tests
{
    public class EldeVioTests
    {
        class HoverGrid : EldeVio
        {
            public void HoverCell(int row, int column)
            {
                Rectangle cell = GetCellBounds(row, column);
                // Two pixels in from the cell's top-left corner keeps the point inside the cell
                // for any cell wider and taller than that.
                OnMouseMove(new MouseEventArgs(MouseButtons.None, 0, cell.X + 2, cell.Y + 2, 0));
            }
            public string ToolTipText()
            {
                ToolTip tip = (ToolTip)typeof(EldeVio).GetField("toolTip1", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(this);
                // An inactive tooltip reads as null, whatever text it still holds for the control.
                return tip.Active ? tip.GetToolTip(this) : null;
            }
        }

        [Fact]
        public void HoveredRowShowsItsCellTextWrappedAsToolTip()
        {
            DataTable table = new DataTable();
            table.Columns.Add("Code");
            table.Columns.Add("Note");
            table.Rows.Add("A", new string('x', 25));
            table.Rows.Add("B", "short");
            using (Form form = new Form())
            {
                HoverGrid grid = new HoverGrid { Dock = DockStyle.Fill };
                form.Controls.Add(grid);
                form.Show();
                grid.DataSource = table;
                grid.UIBasedDisplayColumn = 1;
                grid.MaxCharacterForEachLine = 10;
                Assert.Equal("short", (string)grid[1, 1]);

                grid.HoverCell(0, 1);
                // Twenty-five x's at 10 characters a line give 10, 10, then the remaining 5,
                // joined by the environment's newline.
                Assert.Equal(string.Join(System.Environment.NewLine, "xxxxxxxxxx", "xxxxxxxxxx", "xxxxx"), grid.ToolTipText());
                grid.HoverCell(1, 1);
                Assert.Equal("short", grid.ToolTipText());
                grid.HoverCell(0, 0);
                Assert.Null(grid.ToolTipText());
            }
        }

        // A grid bound through a view, its tooltip column chosen before binding, shows the tooltip when the pointer
        // comes to that column from another cell of the same row.
        [Fact]
        public void ToolTipColumnChosenBeforeBindingShowsOnAViewFromTheSameRow()
        {
            DataTable table = new DataTable();
            table.Columns.Add("Code");
            table.Columns.Add("Note");
            table.Rows.Add("A", "first");
            using (Form form = new Form())
            {
                HoverGrid grid = new HoverGrid { Dock = DockStyle.Fill };
                form.Controls.Add(grid);
                form.Show();
                grid.UIBasedDisplayColumn = 1;
                grid.DataSource = table.DefaultView;

                // Hovering column 0 first puts the pointer in the row's other cell, so the next
                // hover on column 1 comes from the same row.
                grid.HoverCell(0, 0);
                Assert.Null(grid.ToolTipText());
                grid.HoverCell(0, 1);
                Assert.Equal("first", grid.ToolTipText());
            }
        }
    }
}
