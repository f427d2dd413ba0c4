/*
 * Checks that ComplexModelChildModelDetailItemListControl keeps a single selected child until
 * AllowMultiSelect is set, and raises SelectionChanged once for each choice. It also checks that
 * GetHiddenModelDetails returns the children whose Visible is false.
 */
using ZALDETIA.TELDATORCore.Elements.Model;
using ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls;
using Xunit;

namespace Suite.Tests
{
    public class ComplexModelChildModelDetailItemListControlTests
    {
        [Fact]
        public void TheChildModelListSelectsOneChildAtATimeAndKeepsItsHiddenChildren()
        {
            ComplexModelChildModelDetail frame = new ComplexModelChildModelDetail { ChildID = "Frame" };
            // Visible = false is what places the sash in the hidden list that is checked at the
            // end.
            ComplexModelChildModelDetail sash = new ComplexModelChildModelDetail { ChildID = "Sash", Visible = false };

            using (ComplexModelChildModelDetailItemListControl list = new ComplexModelChildModelDetailItemListControl())
            {
                int changes = 0;
                list.SelectionChanged += (s, e) => changes++;
                list.SourceItems.Add(frame);
                list.SourceItems.Add(sash);

                // single select: choosing the sash drops the frame, and each choice is told once
                list.SetSelection(frame, true);
                list.SetSelection(sash, true);
                Assert.Equal(new[] { sash }, list.GetSelectedItems());
                // Two changes for two choices: dropping the frame when the sash is chosen does not
                // raise a separate event.
                Assert.Equal(2, changes);

                // With multi-select on, choosing the frame adds it to the sash instead of
                // replacing it, so two items end up selected.
                list.AllowMultiSelect = true;
                list.SetSelection(frame, true);
                Assert.Equal(2, list.GetSelectedItems().Length);

                Assert.Equal(new[] { sash }, list.GetHiddenModelDetails());
            }
        }
    }
}
