/*
 * Drives ModelOverviewControl through its toolbar buttons and plays the host's part with handlers
 * for SimpleModelsRefreshRequested and SimpleModelDetailsRequested. It selects a stored model and
 * starts an edit, which disables the listing panel. It then cancels, after which the control
 * reloads the list, selects the same model again by ID and asks again for its details. All and
 * Click search the whole control tree by name, toolbar items included.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.TELDATORCore.Elements.ConnectionPoint;
using ZALDETIA.TELDATORCore.Elements.Model;
using ZALDETIA.TELDATORCore.Elements.Point;
using ZALDETIA.TELDATORCore.Elements.Value;
using ZALDETIA.TELDATORDesigner.Controls;
using ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls;
using Xunit;

namespace Suite.Tests
{
    public class ModelOverviewControlTests
    {
        private static IEnumerable<Control> All(Control parent)
        {
            // Yields each child before its descendants, at every level of the tree.
            return parent.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(All(c)));
        }

        private static void Click(Control parent, string name)
        {
            // Single fails unless exactly one toolbar item in the whole tree carries the name.
            All(parent).OfType<ToolStrip>().SelectMany(t => t.Items.Cast<ToolStripItem>()).Single(i => i.Name == name).PerformClick();
        }

        [Fact]
        public void TheOverviewListsTheStoredModelsAndAfterACancelledEditShowsThePartsOfTheSameModelAgain()
        {
            SimpleModel frame = new SimpleModel { BackendID = 3, ID = "Frame" };
            GenericConnectionPoint head = new GenericConnectionPoint("Head", new TwoDimensionalPoint(new StaticValue("0", "Double"), new StaticValue("10", "Double")));
            frame.ConnectionPoints.Add(head);

            using (Form form = new Form())
            {
                ModelOverviewControl overview = new ModelOverviewControl();
                form.Controls.Add(overview);
                // the host's part: the stored models' list, and the model a row stands for
                ModelOverview requested = null;
                overview.SimpleModelsRefreshRequested += (s, e) =>
                {
                    overview.SimpleModelsSource.Clear();
                    // The reload puts the Sash first, which moves the Frame (ID 3) to the second
                    // row. This shows that the reselection follows the ID and not the row index.
                    overview.SimpleModelsSource.Add(new ModelOverview { ID = 4, Name = "Sash" });
                    overview.SimpleModelsSource.Add(new ModelOverview { ID = 3, Name = "Frame" });
                };
                // Setting SimpleModelDetails in answer to the request is what fills the control's
                // child lists, and requested records which model was asked for.
                overview.SimpleModelDetailsRequested += (s, e) => { requested = e.Model; overview.SimpleModelDetails = frame; };
                overview.SimpleModelsSource.Add(new ModelOverview { ID = 3, Name = "Frame" });

                DataGridView grid = All(overview).OfType<DataGridView>().Single(g => g.Name == "dgvSimpleModels");
                // Column 1 holds the name; before any refresh, the only row is the seeded Frame.
                Assert.Equal("Frame", grid.Rows[0].Cells[1].Value);
                // Making a cell current selects the row that the edit button acts on.
                grid.CurrentCell = grid.Rows[0].Cells[0];

                Click(overview, "btnEditSimpleModel");
                Assert.True(overview.EditingSimpleModel);
                Assert.False(All(overview).Single(c => c.Name == "pnlSimpleModelListing").Enabled);

                // cancelling reloads the list and finds the model again by its ID, now in the second row
                Click(overview, "btnCancelSimpleModel");
                Assert.False(overview.EditingSimpleModel);
                Assert.Equal(2, grid.Rows.Count);
                // Index 1 is the Frame's new row after the reload.
                Assert.Equal(1, grid.CurrentRow.Index);
                Assert.Equal(3, requested.ID);
                ConnectionPointListControl points = All(overview).OfType<ConnectionPointListControl>().Single(l => l.Name == "oConnectionPointList");
                // The list shows the Frame's head point, which arrived through SimpleModelDetails
                // in the handler.
                Assert.Equal(new AConnectionPoint[] { head }, points.SourcePoints.ToArray());
            }
        }
    }
}
