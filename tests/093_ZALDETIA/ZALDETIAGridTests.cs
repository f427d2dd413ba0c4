/*
 * Exercises ZALDETIAGrid's cell array, hit testing, selection and clearing, and its group locking,
 * which is reported through the AfterLocked and AfterUnlocked events. Each test creates its grid
 * in a using block, so the grid is disposed after the asserts.
 */
using System.Windows.Forms;
using Xunit;
using ZALDETIA;

namespace Suite.Tests
{
    public class ZALDETIAGridTests
    {
        [Fact]
        public void CellsAreFilledAndRead()
        {
            using (var grid = new ZALDETIAGrid())
            {
                grid.Rows = 3;
                grid.Cols = 4;
                // Setting Rows and then Cols sizes Cells with the row as the first index and the
                // column as the second, as the Row and Col checks below confirm.
                Assert.Equal(3, grid.Cells.GetLength(0));
                Assert.Equal(4, grid.Cells.GetLength(1));
                grid.Cells[2, 3].Text = "W1";
                Assert.Equal("W1", grid.Cells[2, 3].Text);
                Assert.Equal(2, grid.Cells[2, 3].Row);
                Assert.Equal(3, grid.Cells[2, 3].Col);
                var at = grid.Cells[2, 3].Location;
                // A point one pixel inside the cell's Location must hit that cell, so GetCellAt
                // uses the same coordinates as Location.
                Assert.Same(grid.Cells[2, 3], grid.GetCellAt(at.X + 1, at.Y + 1));
                grid.Cells[2, 3].Selected = true;
                Assert.Same(grid.Cells[2, 3], grid.SelectedCells[0]);
                grid.ClearSelectedItems();
                Assert.Empty(grid.SelectedCells);
                // Clear empties the text but keeps the cell array, so indexing [2, 3] still works
                // afterwards.
                grid.Clear();
                Assert.Equal("", grid.Cells[2, 3].Text);
            }
        }

        [Fact]
        public void UnlockingOneCellReleasesItsGroup()
        {
            using (var grid = new ZALDETIAGrid())
            {
                CellCollection locked = null, unlocked = null;
                grid.AfterLocked += (s, e) => locked = e.Cells;
                grid.AfterUnlocked += (s, e) => unlocked = e.Cells;
                var group = new CellCollection();
                group.Add(grid.Cells[0, 0]);
                group.Add(grid.Cells[0, 1]);
                // Locking a group writes the given text into each of its cells and raises
                // AfterLocked with the whole group.
                grid.LockCells(group, true, "WS");
                Assert.Equal(2, locked.Count);
                Assert.True(grid.Cells[0, 1].Locked);
                Assert.Equal("WS", grid.Cells[0, 1].Text);

                var one = new CellCollection();
                one.Add(grid.Cells[0, 0]);
                // Unlocking just one member releases the whole group it was locked with, so
                // AfterUnlocked reports both cells and the other cell also gets the empty text.
                grid.LockCells(one, false, "");
                Assert.Equal(2, unlocked.Count);
                Assert.False(grid.Cells[0, 1].Locked);
                Assert.Equal("", grid.Cells[0, 1].Text);
            }
        }
    }
}
