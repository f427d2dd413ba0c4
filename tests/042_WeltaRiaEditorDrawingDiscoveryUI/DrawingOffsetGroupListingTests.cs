/*
 * Checks DrawingOffsetGroupListingControl. Given a binding list of offset groups, it lists them by
 * name, makes the group picked in its list box the current one, and binds that group's offsets to
 * its offset grid. Both groups come from one group type that has a single offset type.
 */
using System.ComponentModel;
using System.Windows.Forms;
using WeltaRiaEditor.DrawingDiscovery.UI;
using WeltaRiaEditor.PKScriptGenerator;
using Xunit;

namespace Suite.Tests
{
    public class DrawingOffsetGroupListingTests
    {
        [Fact]
        public void TheChosenOffsetGroupIsTheCurrentOne_WithItsOffsets()
        {
            DrawingOffsetGroupType type = new DrawingOffsetGroupType();
            type.DrawingOffsetTypes.Add(new DrawingOffsetType { DisplayName = "Head" });
            // GenerateNewOffsetGroup gives the new group one offset for each offset type of its
            // group type, here only "Head".
            DrawingOffsetGroup casement = DrawingOffsetGroup.GenerateNewOffsetGroup(type);
            casement.Name = "Casement";
            DrawingOffsetGroup slider = DrawingOffsetGroup.GenerateNewOffsetGroup(type);
            slider.Name = "Slider";

            using (Form form = new Form())
            {
                DrawingOffsetGroupListingControl listing = new DrawingOffsetGroupListingControl();
                form.Controls.Add(listing);
                form.Show();
                listing.DataContext = new BindingList<DrawingOffsetGroup> { casement, slider };
                ListBox groups = (ListBox)listing.Controls.Find("lbxDrawingOffsetGroups", true)[0];
                Assert.Equal("Slider", groups.GetItemText(groups.Items[1]));

                // Setting SelectedIndex alone is enough to change CurrentOffsetGroup.
                groups.SelectedIndex = 1;
                Assert.Same(slider, listing.CurrentOffsetGroup);
                // the group's editor lists the offsets its type gives, each at 0
                DataGridView offsets = (DataGridView)listing.Controls.Find("dgvOffsets", true)[0];
                Assert.Same(slider.DrawingOffsets, offsets.DataSource);
                Assert.Equal(0f, offsets.Rows[0].Cells["colmOffset"].Value);
            }
        }
    }
}
