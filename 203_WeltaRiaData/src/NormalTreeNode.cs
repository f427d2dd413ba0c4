using System;
using System.Collections.Generic;

namespace WeltaRia.Data
{
    /// <summary>
    /// Summary description for NormalTreeNode.
    /// </summary>
    [Serializable]
    public class NormalTreeNode : TreeNode
    {
        /// <summary>
        /// Children is an untyped ArrayList and may be null for a leaf.
        /// </summary>
        private Guid productLine;
        private System.Collections.ArrayList children;

        private string m_sShortInfo;
        private string m_sLongInfo;

        public NormalTreeNode()
        {
            this.NodeType = TreeNodeType.Normal;
            this.m_sShortInfo = string.Empty;
            this.m_sLongInfo = string.Empty;
        }

        public Guid ProductLine
        {
            get { return productLine; }
            set { productLine = value; }
        }

        public System.Collections.ArrayList Children
        {
            get { return children; }
            set { children = value; }
        }

        public string ShortInfo
        {
            get { return this.m_sShortInfo; }
            set { this.m_sShortInfo = value; }
        }

        public string LongInfo
        {
            get { return this.m_sLongInfo; }
            set { this.m_sLongInfo = value; }
        }

        public string ImageRelativePath { get; set; }

        public string QuestionName { get; set; }

        public int PartTreeNodeID { get; set; }

        public Object Tag { get; set; }

        /// <summary>
        /// Clones this object.
        /// </summary>
        /// <returns></returns>
        public NormalTreeNode Clone()
        {
            return this.Clone(null);
        }

        

        /// <summary>
        /// Clones this object. Filters prohibited tree nodes.
        /// </summary>
        /// <param name="filteredTreeNodes">A set of tree nodes that are allowed.</param>
        /// <returns></returns>
        public NormalTreeNode Clone(HashSet<int> filteredTreeNodes)
        {
            NormalTreeNode clone = new NormalTreeNode();

            if (this.children != null)
            {
                clone.children = new System.Collections.ArrayList();
                foreach (Object child in this.children)
                {
                    // Children of other tree node types cannot be cloned here, so an in-scope
                    // one is kept as a shared reference.
                    NormalTreeNode normalChild = child as NormalTreeNode;
                    if (normalChild == null)
                    {
                        TreeNode otherChild = child as TreeNode;
                        if (otherChild != null
                            && (filteredTreeNodes == null || filteredTreeNodes.Contains(otherChild.ID)))
                        {
                            clone.children.Add(otherChild);
                        }
                        continue;
                    }
                    NormalTreeNode cloneChild = normalChild.Clone(filteredTreeNodes);

                    // Only add clone children that are in scope. That is, those that
                    // weren't filtered out. We must add the child if it has children because
                    // we don't know if filtered occupation happens ubiquitously. But, if no 
                    // filtering at all is occurring AND this child has no children, then we
                    // know they won't be prohibited by vanilla filtering, so we add.
                    if ((filteredTreeNodes == null)
                        || (
                            (cloneChild.Children != null && cloneChild.Children.Count > 0 )
                            || (filteredTreeNodes.Contains(cloneChild.ID))
                            )
                        )
                    {
                        // Kept children point at the new clone as parent, not the original.
                        cloneChild.Parent = clone;
                        clone.children.Add(cloneChild);
                    }
                }
            }

            clone.BrandID = this.BrandID;
            clone.DisplayName = this.DisplayName;
            clone.ID = this.ID;
            clone.ImageRelativePath = this.ImageRelativePath;
            clone.LongInfo = this.LongInfo;
            clone.NodeType = this.NodeType;
            clone.Order = this.Order;
            // The clone's own Parent is the original's parent, so a cloned root still links into
            // the source tree.
            clone.Parent = this.Parent;
            clone.PartTreeNodeID = this.PartTreeNodeID;
            clone.ProductLine = this.ProductLine;
            clone.QuestionName = this.QuestionName;
            clone.ShortInfo = this.ShortInfo;
            // Tag, TreeIcon and both info links are shared references, not copies.
            clone.Tag = this.Tag;
            clone.TreeIcon = this.TreeIcon;
            // UniqueID is copied, so clone and original are found by the same UUID.
            clone.UniqueID = this.UniqueID;
            clone.QuestionInfoLink = this.QuestionInfoLink;
            clone.AnswerInfoLink = this.AnswerInfoLink;

            return clone;
        }

        /// <summary>
        /// Assigns given unique id to this tree node and its children.
        /// </summary>
        public void AssignUniqueIdentifiers()
        {
            this.UniqueID = Guid.NewGuid();

            // Get the ID of any children, if available.
            if(this.Children != null)
            {
                // Find the child.
                foreach (TreeNode childNode in this.Children)
                {
                    // If it's a normal tree node, recurse down its children.
                    if (childNode is NormalTreeNode)
                    {
                        ((NormalTreeNode)childNode).AssignUniqueIdentifiers();
                    }
                    // Otherwise, just assign a new UUID to the leaf.
                    else
                    {
                        childNode.UniqueID = Guid.NewGuid();
                    }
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

            if(this.Children != null)
            {
                // First thing we do is a finger count.
                // This benefits from the fact that most trees only have a handful
                // of roots (usually five).
                foreach (TreeNode oNode in this.Children)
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
                    foreach (TreeNode oNode in this.Children)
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
            }

            return oFoundNode;
        }

        /// <summary>
        /// Finds a tree node using a tree node ID, recursing down the tree.
        /// </summary>
        /// <param name="treeNodeID">Target tree node ID.</param>
        /// <returns></returns>
        public NormalTreeNode FindTreeNodeByID(int treeNodeID)
        {
            if (this.ID == treeNodeID)
            {
                return this;
            }
            else if (this.Children != null)
            {
                foreach (var o in this.Children)
                {
                    // Children that are not NormalTreeNode are skipped, so nodes of other types
                    // cannot be found by ID.
                    NormalTreeNode childNode = o as NormalTreeNode;
                    if (childNode != null)
                    {
                        NormalTreeNode selectedNode = childNode.FindTreeNodeByID(treeNodeID);
                        if (selectedNode != null)
                        {
                            return selectedNode;
                        }
                    }
                }
            }

            return null;
        }
    }
}
