/*
 * Builds a mocked room with two walls, shows its tree control on a form and checks that every wall
 * gets a node under the walls branch, even a wall whose index has no entry in the room's wall-name
 * map.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Moq;
using WeltaRia;
using WeltaRia.RoomConfigurator;
using Xunit;

namespace Suite.Tests
{
    public class RoomTreeControlTests
    {
        [Fact]
        public void AWallWithoutAStoredNameStillGetsItsNodeInTheTree()
        {
            var room = new Mock<ARoom>();
            room.SetupGet(r => r.RoomStyle).Returns("Gable");
            room.SetupGet(r => r.Walls).Returns(new WindowGroupList { new Mock<AWindowGroup>().Object, new Mock<AWindowGroup>().Object });
            // Only index 0 has a name, so the second wall, at index 1, is expected to show up as a
            // node with empty text.
            room.SetupGet(r => r.WallNames).Returns(new Dictionary<int, string> { { 0, "Front" } });

            using (Form form = new Form())
            {
                RoomTreeControl tree = new RoomTreeControl();
                form.Controls.Add(tree);
                tree.Initialize(room.Object);

                // The walls branch is the first child of the tree view's first root node, and
                // Single() fails unless the control holds exactly one TreeView.
                TreeNode walls = tree.Controls.OfType<TreeView>().Single().Nodes[0].Nodes[0];
                Assert.Equal(new[] { "Front", "" }, walls.Nodes.Cast<TreeNode>().Select(n => n.Text));
            }
        }
    }
}
