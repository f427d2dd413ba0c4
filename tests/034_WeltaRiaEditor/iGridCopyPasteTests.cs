/*
 * Checks iGridCopyPasteManager on a grid with two rows and three columns: an int, a string and a
 * read-only one. Tab-separated clipboard text pastes from the current cell and is converted to
 * each column's value type. Cells copied from one row paste into the selected row or, with nothing
 * selected, at the current cell. The tests go through the real Windows clipboard.
 */
using System.Windows.Forms;
using TenTec.Windows.iGridLib;
using WeltaRiaEditor;
using Xunit;

namespace Suite.Tests
{
    public class iGridCopyPasteTests
    {
        /// <summary>
        /// Two empty rows give a copied row somewhere to go, and column 2 is read-only for the
        /// locked-cell check.
        /// </summary>
        private static iGrid MakeGrid()
        {
            iGrid grid = new iGrid();
            grid.Cols.Add("Width", "Width").CellStyle.ValueType = typeof(int);
            grid.Cols.Add("Name", "Name").CellStyle.ValueType = typeof(string);
            grid.Cols.Add("Part", "Part").CellStyle.ReadOnly = iGBool.True;
            grid.Rows.Add();
            grid.Rows.Add();
            return grid;
        }

        [Fact]
        public void PastedTextFillsTheCellsByTheirValueTypesAndSkipsLockedOnes()
        {
            iGrid grid = MakeGrid();
            grid.Cells[0, 2].Value = "Sill";
            grid.SetCurCell(0, 0);
            // Three tab-separated values starting at column 0: "36" becomes the int 36, "Frame"
            // stays a string, and "Head" lands on the read-only column and is dropped.
            Clipboard.SetText("36\tFrame\tHead");
            new iGridCopyPasteManager().PasteCellsFromClipboard(grid);
            Assert.Equal(36, grid.Cells[0, 0].Value);
            Assert.Equal("Frame", grid.Cells[0, 1].Value);
            Assert.Equal("Sill", grid.Cells[0, 2].Value);

            // Text that the cell's type does not parse leaves the cell as it was.
            Clipboard.SetText("wide");
            new iGridCopyPasteManager().PasteCellsFromClipboard(grid);
            Assert.Equal(36, grid.Cells[0, 0].Value);
        }

        [Fact]
        public void CopiedCellsOfARowPasteIntoTheSelectedRow()
        {
            iGrid grid = MakeGrid();
            grid.Cells[0, 0].Value = 24;
            grid.Cells[0, 1].Value = "Jamb";
            iGridCopyPasteManager manager = new iGridCopyPasteManager();
            grid.Rows[0].Selected = true;
            manager.CopyCellsToClipboard(grid);

            // Clearing every selection leaves only row 1 selected, which the last assertion checks
            // still holds after the paste.
            iGridHelper.ClearGridSelections(grid, true, true);
            grid.Rows[1].Selected = true;
            Assert.True(manager.CanPasteCellsFromClipboard(grid));
            manager.PasteCellsFromClipboard(grid);
            Assert.Equal(24, grid.Cells[1, 0].Value);
            Assert.Equal("Jamb", grid.Cells[1, 1].Value);
            Assert.Equal(new[] { 1 }, iGridHelper.GetSelectedRowNumbers(grid).ToArray());
        }

        [Fact]
        public void CopiedCellsPasteAtTheCurrentCellWhenNothingIsSelected()
        {
            iGrid grid = MakeGrid();
            grid.Cells[0, 0].Value = 24;
            grid.Cells[0, 1].Value = "Jamb";
            iGridCopyPasteManager manager = new iGridCopyPasteManager();
            grid.Rows[0].Selected = true;
            manager.CopyCellsToClipboard(grid);

            iGridHelper.ClearGridSelections(grid, true, true);
            // With no rows selected, the paste starts at the current cell, row 1 column 0.
            grid.SetCurCell(1, 0);
            manager.PasteCellsFromClipboard(grid);
            Assert.Equal(24, grid.Cells[1, 0].Value);
            Assert.Equal("Jamb", grid.Cells[1, 1].Value);
        }
    }
}
