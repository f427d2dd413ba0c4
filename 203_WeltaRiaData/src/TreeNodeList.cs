using System;
using System.Collections;
using System.Collections.Generic;

namespace WeltaRia.Data
{
    /// <summary>
    /// Summary description for TreeNodeList
    /// </summary>
    public class TreeNodeList : List<TreeNode>
    {
        public TreeNodeList() { }
        
        public TreeNodeList(int capacity) : base(capacity) { }

        public TreeNodeList(IEnumerable<TreeNode> collection) : base(collection) { }

        /// <summary>
        /// Each item is cast to TreeNode; a non-TreeNode element throws InvalidCastException.
        /// </summary>
        public TreeNodeList(ArrayList collection)
        {
            foreach(TreeNode node in collection)
            {
                Add(node);
            }
        }
        
        /// <summary>
        /// Converts this object to an ArrayList.
        /// </summary>
        /// <remarks>
        /// The use of this method is to make this object compatible with ARG, 
        /// which currently deals with the pre 2.0 types only.
        /// </remarks>
        /// <returns></returns>
        public ArrayList ToArrayList()
        {
            return new ArrayList(this);
        }

        /// <summary>
        /// Merges a given TreeNodeList to this one.
        /// </summary>
        /// <param name="lTreeNodes"></param>
        public void Merge(TreeNodeList lTreeNodes)
        {
            foreach (TreeNode sourceNode in this)
            {
                // An index loop is used because matched items are removed from the list being
                // scanned; foreach would throw on modification.
                for (int index = 0; index < lTreeNodes.Count; index++)
                {
                    // Get the target node.
                    TreeNode targetNode = (TreeNode)lTreeNodes[index];

                    // Compare to see if we have a match based on type and display name.
                    if (sourceNode.NodeType == targetNode.NodeType
                        && sourceNode.DisplayName.Equals(targetNode.DisplayName, StringComparison.InvariantCultureIgnoreCase))
                    {
                        // // Populate siblings
                        sourceNode.Siblings.Add(targetNode);

                        // // Continue dealing with the children of the node.
                        if(sourceNode.NodeType == TreeNodeType.Normal)
                        {
                            // Children go through a local because a property cannot be passed by
                            // ref; writing it back keeps a list newly created by MergeChildren.
                            ArrayList sourceChildren = ((NormalTreeNode)sourceNode).Children;
                            MergeChildren(ref sourceChildren, ((NormalTreeNode)targetNode).Children);
                            ((NormalTreeNode)sourceNode).Children = sourceChildren;
                        }

                        // ... And then remove it from the target list since we have no
                        // more use for it
                        lTreeNodes.RemoveAt(index);
                        // // Stay on the same index - Remove shifts the list by one.
                        index--;
                    }
                }
            }

            // // Anything left on the target list, we will concatenate to the main tree.
            this.AddRange(lTreeNodes);
        }

        /// <summary>
        /// Merges the children of two matching tree nodes in a willy-nilly fashion.
        /// </summary>
        /// <param name="oMainTreeChildren"></param>
        /// <param name="oTreeChildren"></param>
        private void MergeChildren(ref ArrayList oMainTreeChildren, ArrayList oTreeChildren)
        {
            // Do the secondary parsing of the tree.
            if (oMainTreeChildren != null)
            {
                foreach (TreeNode sourceNode in oMainTreeChildren)
                {
                    // Go to next node if for some magical reason the target children are null.
                    if (oTreeChildren == null)
                    {
                        break;
                    }

                    for (int index = 0; index < oTreeChildren.Count; index++)
                    {
                        TreeNode targetNode = (TreeNode)oTreeChildren[index];

                        // Compare to see if we have a match based on type and display name.
                        if (sourceNode.NodeType == targetNode.NodeType
                            && sourceNode.DisplayName.Equals(targetNode.DisplayName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            // // Populate siblings
                            sourceNode.Siblings.Add(targetNode);

                            // // Continue dealing with the children of the node.
                            if (sourceNode.NodeType == TreeNodeType.Normal)
                            {
                                ArrayList oSourceNode2 = ((NormalTreeNode)sourceNode).Children;
                                MergeChildren(ref oSourceNode2, ((NormalTreeNode)targetNode).Children);
                                ((NormalTreeNode)sourceNode).Children = oSourceNode2;
                            }

                            // ... And then remove it from the target list since we have no
                            // more use for it
                            oTreeChildren.RemoveAt(index);
                            // // Stay on the same index - Remove shifts the list by one.
                            index--;
                        }
                    }
                }
            }

            // Anything left on the target list, we will concatenate to the main tree.
            if (oTreeChildren != null)
            {
                // With a null main list, every leftover target child is adopted as is.
                if (oMainTreeChildren == null)
                {
                    oMainTreeChildren = new ArrayList();
                }
                
                oMainTreeChildren.AddRange(oTreeChildren);
            }
        }

        /// <summary>
        /// Assigns unique IDs.
        /// </summary>
        public void AssignUniqueIdentifiers()
        {
            foreach (TreeNode node in this)
            {
                if (node is NormalTreeNode)
                {
                    ((NormalTreeNode)node).AssignUniqueIdentifiers();
                }
                else
                {
                    node.UniqueID = Guid.NewGuid();
                }
            }
        }

        /// <summary>
        /// Finds a tree node using a unique ID.
        /// </summary>
        /// <param name="UniqueIdentifier">Tree Node UUID.</param>
        /// <returns></returns>
        public TreeNode FindTreeNodeByUUID(Guid UniqueIdentifier)
        {
            TreeNode oFoundNode = null;

            // First thing we do is a finger count.
            // This benefits from the fact that most trees only have a handful
            // of roots (usually five).
            foreach (TreeNode oNode in this)
            {
                if (oNode.UniqueID == UniqueIdentifier)
                {
                    oFoundNode = oNode;
                    break;
                }
            }

            // If we didn't find it, then...
            if (oFoundNode == null)
            {
                // Then we move on to looping through the children.
                foreach (TreeNode oNode in this)
                {
                    // Only continue down this path if the node has children
                    if (oNode is NormalTreeNode)
                    {
                        oFoundNode = ((NormalTreeNode)oNode).FindTreeNodeByUUID(UniqueIdentifier);

                        // Get out of here when we find it.
                        if (oFoundNode != null)
                        {
                            break;
                        }
                    }
                }
            }

            return oFoundNode;
        }

        /// <summary>
        /// Returns a flat ArrayList with every tree element in a given tree,
        /// where the first element is the lowest one.
        /// </summary>
        /// <returns></returns>
        public ArrayList GetFlatTreeList()
        {
            // The copy is shallow: nodes are shared with the tree.
            ArrayList clonedList = (ArrayList)this.ToArrayList().Clone();
            return GetFlatTreeListHelper(clonedList);
        }

        /// <summary>
        /// A textile of recursion.
        /// </summary>
        /// <param name="baseList"></param>
        /// <returns></returns>
        private ArrayList GetFlatTreeListHelper(ArrayList baseList)
        {
            ArrayList retVal = new ArrayList();
            ArrayList partialList = new ArrayList();
            
            if(baseList != null)
            {
                foreach(TreeNode oNode in baseList)
                {
                    if(oNode.NodeType ==  TreeNodeType.Normal
                        || oNode.NodeType == TreeNodeType.Brand
                        || oNode.NodeType == TreeNodeType.SeriesFamily)
                    {
                        retVal.Add(oNode);
                        // Cast assumes Brand and SeriesFamily nodes are NormalTreeNode instances;
                        // other classes with those types throw.
                        partialList = this.GetFlatTreeListHelper(((NormalTreeNode)oNode).Children);
                        
                        if(partialList != null)
                        {
                            retVal.AddRange(partialList);
                            partialList.Clear();
                        }
                    }
                }
            }

            return retVal;
        }
    }
}
