/*
 * Checks DrawingOffsetListingControl. The offsets given as DataContext fill its grid with one row
 * per offset: the value goes in colmOffset and the offset type object itself in colmOffsetType.
 * Setting DataContext to null leaves the grid bound to the earlier list.
 */
using System.ComponentModel;
using System.Windows.Forms;
using WeltaRiaEditor.DrawingDiscovery.UI;
using WeltaRiaEditor.PKScriptGenerator;
using Xunit;

namespace Suite.Tests
{
    public class DrawingOffsetListingTests
    {
        [Fact]
        public void TheOffsetListingShowsTheOffsetsItIsGiven()
        {
            BindingList<ADrawingOffset> offsets = new BindingList<ADrawingOffset>();
            offsets.Add(new DrawingOffset { OffsetType = new DrawingOffsetType { DisplayName = "Head" }, Value = 1.25f });
            offsets.Add(new DrawingOffset { OffsetType = new DrawingOffsetType { DisplayName = "Sill" }, Value = -0.5f });
            using (Form form = new Form())
            {
                DrawingOffsetListingControl listing = new DrawingOffsetListingControl { ListingHeader = "Glass offsets" };
                form.Controls.Add(listing);
                form.Show();
                listing.DataContext = offsets;
                DataGridView grid = (DataGridView)listing.Controls.Find("dgvOffsets", true)[0];
                Assert.Equal(2, grid.Rows.Count);
                // Rows follow list order, so the second offset, -0.5, is row 1.
                Assert.Equal(-0.5f, grid.Rows[1].Cells["colmOffset"].Value);
                // The cell holds the same DrawingOffsetType instance, not its display name.
                Assert.Same(offsets[0].OffsetType, grid.Rows[0].Cells["colmOffsetType"].Value);

                listing.DataContext = null;
                Assert.Same(offsets, grid.DataSource);
            }
        }
    }
}
