/*
 * Exercises the tree node list: merging a second list into a first one, flattening the tree, and
 * finding a nested node by its unique ID once IDs have been assigned.
 */
using System.Collections;
using WeltaRia.Data;
using Xunit;

namespace Suite.Tests
{
    public class TreeNodeListTests
    {
        /// <summary>
        /// Builds a normal node whose children are the given nodes, in the given order.
        /// </summary>
        static NormalTreeNode Node(string name, params TreeNode[] children)
        {
            return new NormalTreeNode { DisplayName = name, Children = new ArrayList(children) };
        }

        [Fact]
        public void MergeJoinsMatchingNodesAndAppendsTheRest()
        {
            NormalTreeNode casement = Node("Casement", Node("Vinyl"));
            TreeNodeList main = new TreeNodeList { casement };
            // "CASEMENT" differs from "Casement" only in case, and the merge is expected to match
            // the two nodes.
            NormalTreeNode otherCasement = Node("CASEMENT", Node("Vinyl"), Node("Wood"));
            NormalTreeNode awning = Node("Awning");

            // The matching node is joined to the existing one and kept in its Siblings. Vinyl
            // merges with Vinyl, Wood is appended as a second child, and Awning, having no match,
            // is appended to the list.
            main.Merge(new TreeNodeList { otherCasement, awning });

            Assert.Equal(2, main.Count);
            Assert.Same(awning, main[1]);
            Assert.Same(otherCasement, casement.Siblings[0]);
            Assert.Equal(2, casement.Children.Count);
            Assert.Equal("Wood", ((TreeNode)casement.Children[1]).DisplayName);
            // The flattened list holds Casement, Vinyl, Wood and Awning: four nodes.
            Assert.Equal(4, main.GetFlatTreeList().Count);
        }

        [Fact]
        public void NestedNodeIsFoundByItsUniqueId()
        {
            NormalTreeNode wood = Node("Wood");
            TreeNodeList tree = new TreeNodeList { Node("Casement", Node("Vinyl", wood)), Node("Awning") };
            // IDs are assigned before the lookup; the search runs by the ID assigned to the node
            // two levels down.
            tree.AssignUniqueIdentifiers();
            Assert.Same(wood, tree.FindTreeNodeByUUID(wood.UniqueID));
        }
    }
}
