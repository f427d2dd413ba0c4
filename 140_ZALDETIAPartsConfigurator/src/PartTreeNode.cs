using System;
using System.Collections.Generic;
using System.Linq;

namespace ZALDETIA.PartsConfigurator
{
    /// <summary>
    /// Node of the parts browser tree. Children are either loaded into ChildNodes and PartIds, or
    /// known only as TreeIDs until loaded.
    /// </summary>
    public class PartTreeNode
    {
        #region Private Constants
        /// <summary>
        /// Sentinel ID for the browser root; it equals int.MinValue + 1.
        /// </summary>
        public const int PART_BROWSER_ROOT_NODE = -2147483647;
        #endregion

        #region Public Properties
        public int ID
        {
            get;
            set;
        }

        public string Label
        {
            get;
            set;
        }

        public string ToolTip
        {
            get;
            set;
        }

        /// <summary>
        /// Node Type
        /// </summary>
        public PartTreeNodeType Type
        {
            get;
            set;
        }

        /// <summary>
        /// True if this node's children have been loaded
        /// </summary>
        public bool ChildrenLoaded
        {
            get;
            set;
        }

        /// <summary>
        /// Hidden siblings
        /// </summary>
        public List<int> HiddenSiblings
        {
            get;
            set;
        }

        /// <summary>
        /// AdditionalDatabaseID of the entity which this node represents
        /// </summary>
        public int AdditionalDatabaseID
        {
            get;
            set;
        }

        public string ImageLocation
        {
            get;
            set;
        }

        public string QuestionName
        {
            get;
            set;
        }

        public int ParentID
        {
            get;
            set;
        }

        /// <summary>
        /// New as of PPx.5.12.13.2
        /// </summary>
        public List<string> AssociatedProductGroups
        {
            get;
            set;
        }

        /// <summary>
        /// Returns what it is. If filtering occurs, it would still tell you whether the part or node that the selected one is stock or not
        /// </summary>
        public bool StockItem
        {
            get;
            set;
        }

        public Part CustomPart { get; set; }
        
        #region Loaded Children
        public List<PartTreeNode> ChildNodes
        {
            get;
            set;
        }

        public HashSet<int> PartIds
        {
            get;
            set;
        }
        #endregion
        #region ChildrenMustBeLoaded
        /// <summary>
        /// This is the ID's of the sub-items of the node
        /// To get these, the children have not been loaded
        /// </summary>
        public List<int> TreeIDs
        {
            get;
            set;
        }
        #endregion

        #endregion

        #region Constructors
        public PartTreeNode()
        {
        }
        /// <summary>
        /// A custom node takes its additional database from the part, which therefore must not be
        /// null.
        /// </summary>
        public PartTreeNode(Part customPart):this( PartTreeNodeType.Custom, customPart.AdditionalDatabaseID)
        {
            this.CustomPart = customPart;
        }


        /// <summary>
        /// Creates a node of the given type for the given additional database
        /// </summary>
        /// <param name="Type"></param>
        /// <param name="intAdditionalDatabaseID"></param>
        public PartTreeNode(PartTreeNodeType Type, int intAdditionalDatabaseID)
        {
            ID = -1;
            Label = string.Empty;
            ToolTip = string.Empty;
            this.Type = Type;
            this.ChildrenLoaded = false;
            // Stays null until HideDuplicates adds the first hidden ID.
            this.HiddenSiblings = null;
            this.AdditionalDatabaseID = intAdditionalDatabaseID;
            this.ImageLocation = string.Empty;
            this.QuestionName = string.Empty;
            this.ParentID = 0;
            this.StockItem = false;
            this.AssociatedProductGroups = new List<string>();
            PartIds = new HashSet<int>();
            ChildNodes = new List<PartTreeNode>();
        }

        #endregion Constructors

        #region Public Methods
        /// <summary>
        /// Collapses only adjacent nodes with the same label and additional database, so the input
        /// must already be sorted for all duplicates to merge. Example: A, A, B, A gives A (one
        /// hidden), B, A. The IDs of hidden nodes are added to the kept first node of each run,
        /// which changes that node.
        /// </summary>
        public static List<PartTreeNode> HideDuplicates(List<PartTreeNode> nodes)
        {
            if (nodes.Count < 2)
            {
                // With fewer than two nodes the same list instance is returned, not a copy.
                return nodes;
            }
            else
            {
                List<PartTreeNode> newList = new List<PartTreeNode>(nodes.Count);
                PartTreeNode prev = nodes[0];
                newList.Add(prev);

                for (int i = 1; i < nodes.Count; i++)
                {
                    if (prev.Label.Equals(nodes[i].Label) && prev.AdditionalDatabaseID == nodes[i].AdditionalDatabaseID)
                    {
                        if (prev.HiddenSiblings == null)
                        {
                            prev.HiddenSiblings = new List<int>();
                        }
                        prev.HiddenSiblings.Add(nodes[i].ID);
                    }
                    else
                    {
                        prev = nodes[i];
                        newList.Add(nodes[i]);
                    }
                }
                return newList;
            }
        }

        /// <summary>
        /// New as of PPx.5.12.13.2
        /// </summary>
        /// <param name="TreeNodes"></param>
        /// <param name="filteringProductGroups"></param>
        /// <param name="FilteringOnly"></param>
        public static void FilteringTreeNodesOnProductGroups(List<PartTreeNode> TreeNodes, List<string> filteringProductGroups, bool FilteringOnly)
        {
            bool productGroupMatch;
            List<string> productGroupsToRemove;
            for (int i = 0; i < TreeNodes.Count; i++)
            {
                productGroupMatch = false;
                productGroupsToRemove = new List<string>();
                if (TreeNodes[i].AssociatedProductGroups.Count > 0)
                {
                    //Ok there are Product Groups in this TreeNode.  Keep only those in our Filtering list; without any match the node is removed
                    for (int j = 0; j < TreeNodes[i].AssociatedProductGroups.Count; j++)
                    {
                        if (filteringProductGroups.Contains(TreeNodes[i].AssociatedProductGroups[j]))
                        {
                            productGroupMatch = true;
                            productGroupsToRemove.Add(TreeNodes[i].AssociatedProductGroups[j]);
                        }
                    }
                    TreeNodes[i].AssociatedProductGroups = productGroupsToRemove;
                }
                else
                {
                    //Ok IF there are no Product Groups, the node keeps and takes the filtering list
                    productGroupMatch = true;
                    TreeNodes[i].AssociatedProductGroups = filteringProductGroups;
                }
                if (!productGroupMatch)
                {
                    TreeNodes.RemoveAt(i);
                    // Stepping back keeps the next node, which moved into index i, from being
                    // skipped.
                    i--;
                }
            }
        }
        #endregion Public Methods
    }
}
