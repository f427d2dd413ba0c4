using System;
using System.Collections.Generic;
using System.Linq;

using System.Xml.Serialization;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Represents an imageoverlay tree node object.
    /// </summary>
    public class ImageOverlayTreeNode : ITreeObject
    {
        /// <summary>
        /// Type of object this node references.
        /// </summary>
        public InTreeTypes m_oTreeType;
        /// <summary>
        /// Children.
        /// </summary>
        public InTreeList TreeChildren = null;


        /// <summary>
        /// Holds the ID.
        /// </summary>
        public Int32 ID { get; set; }
        /// <summary>
        /// Holds the Name.
        /// </summary>
        public String Name { get; set; }
        /// <summary>
        /// Holds the relative location of the root (data\imageoverlaybackground\).
        /// Does NOT include extension, defaults to .png.
        /// </summary>
        public String ImageLocation { get; set; }
        /// <summary>
        /// Holds the ID of the parent tree as passed to us.
        /// </summary>
        public Int32 ParentTreeID { get; set; }
        /// <summary>
        /// Holds the order of this object within it's tree (level).
        /// </summary>
        public Int32 TreeOrder { get; set; }
        /// <summary>
        /// Holds the type of object this node references.
        /// </summary>
        public InTreeTypes Type
        {
            get
            {
                // This only changes through SetTreeType; until then it holds the enum's default
                // value.
                return m_oTreeType;
            }
        }

        public DateTime StartDate { get; set; }

        public DateTime EndDate { get; set; }

        /// <summary>
        /// CTOR.
        /// </summary>
        public ImageOverlayTreeNode() :
            base()
        {
            // Starts empty rather than null so path building never sees null.
            ImageLocation = String.Empty;
        }

        public void SetTreeType(InTreeTypes type)
        {
            m_oTreeType = type;
        }
    }

    /// <summary>
    /// Represents a collection of ImageOverlayTreeNodes.
    /// </summary>
    public class InTreeList : List<ITreeObject>, ITreeObjectList
    {
        /// <summary>
        /// Returns a subset of objects whos parent it the provided tree id.
        /// </summary>
        /// <param name="TreeID">TreeID property to search by.</param>
        /// <returns>Collection of in tree objects, may have no members returned.</returns>
        public InTreeList SubsetByParentTreeID(Int32 TreeID)
        {
            // Only direct members are matched; children nested under TreeChildren are not
            // searched.
            InTreeList oSubset = new InTreeList();
            foreach (ITreeObject iobjTreeObj in this)
            {
                if (iobjTreeObj.ParentTreeID.Equals(TreeID))
                {
                    oSubset.Add(iobjTreeObj);
                }
            }

            return oSubset;
        }

        /// <summary>
        /// Sets the parent tree id for all child treenodes.
        /// </summary>
        /// <param name="TreeID">New parent TreeID.</param>
        public void SetParentTreeID(Int32 TreeID)
        {
            // Every member is overwritten, whatever parent it had before.
            foreach (ITreeObject iobjTreeObj in this)
            {
                iobjTreeObj.ParentTreeID = TreeID;
            }
        }

        /// <summary>
        /// Replaces all parent tree ids with the new tree id.
        /// </summary>
        /// <param name="OldTreeID">Old parent TreeID.</param>
        /// <param name="NewTreeID">New parent TreeID.</param>
        public void ReplaceParentTreeID(Int32 OldTreeID, Int32 NewTreeID)
        {
            foreach (ITreeObject iobjTreeObj in this)
            {
                // Only members whose parent equals OldTreeID change; the rest keep their parent.
                if (iobjTreeObj.ParentTreeID == OldTreeID)
                {
                    iobjTreeObj.ParentTreeID = NewTreeID;
                }
            }
        }

        /// <summary>
        /// Finds the item in this list by ID.
        /// </summary>
        /// <param name="ID">Unique ID to search by.</param>
        /// <param name="Recursive">Should this method call itself if the object isn't found?</param>
        /// <returns>ImageOverlayTreeNode within this list.</returns>
        public ImageOverlayTreeNode FindByID(Int32 ID, Boolean Recursive)
        {
            // Every item is cast to ImageOverlayTreeNode, so a list holding any other ITreeObject
            // type throws InvalidCastException here.
            foreach (ImageOverlayTreeNode TreeImageOverlayNode in this)
            {
                if (TreeImageOverlayNode.ID == ID)
                {
                    return TreeImageOverlayNode;
                }
            }

            // The whole current level is checked before any descent, so a match at this level wins
            // over one deeper down. Children are then searched depth first in list order.
            if (Recursive)
            {
                foreach (ImageOverlayTreeNode TreeImageOverlayNode in this)
                {
                    if (TreeImageOverlayNode.TreeChildren != null)
                    {
                        ImageOverlayTreeNode ReturnVal = TreeImageOverlayNode.TreeChildren.FindByID(ID, true);
                        if (ReturnVal != null)
                        {
                            return ReturnVal;
                        }
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// This function should be ran before saving an imageoverlaytreenode
        /// tree. If you do not, you'll get error saving nodes that reference
        /// other nodes that haven't been saved yet.
        /// </summary>
        public void UpdateOrder()
        {
            // A list of zero or one node has no order to keep.
            if (Count < 2)
            {
                return;
            }

            //save what the order is now
            Int32[] StoredOrderArray = new Int32[Count];
            for (Int32 i = 0; i < Count; i++)
            {
                StoredOrderArray[i] = this[i].TreeOrder;
            }

            for (Int32 i = 0; i < Count; i++)
            {
                this[i].TreeOrder = StoredOrderArray[i];
            }
        }

        /// <summary>
        /// Sorts an in tree list by parent id and tree order.
        /// </summary>
        public void SortByTreeData()
        {
            // The copy is needed because OrderBy is lazy and only runs in the foreach after Clear.
            // Sorting this list directly would then yield nothing.
            InTreeList Clone = new InTreeList();
            Clone.AddRange(this);

            // OrderBy and ThenBy are stable. Nodes with the same parent and order keep their
            // current relative order.
            IOrderedEnumerable<ITreeObject> OrderedResults = Clone.OrderBy(item => item.ParentTreeID).ThenBy(item => item.TreeOrder);

            this.Clear();
            foreach (ITreeObject OrderedItem in OrderedResults)
            {
                this.Add(OrderedItem);
            }
        }

        /// <summary>
        /// Creates a imageoverlay tree from a flat list.
        /// </summary>
        /// <param name="FlatList">Flat list of imageoverlay objects.</param>
        /// <returns>A number of top level nodes with tree children.</returns>
        public static InTreeList BuildTreeFromFlatList(InTreeList FlatList)
        {
            // An empty input gives a new empty list, never the input itself.
            if (FlatList.Count == 0)
            {
                return new InTreeList();
            }

            InTreeList TopLevelNodes = new InTreeList();

            ImageOverlayTreeNode LastParentWithChildren = null;

            for (Int32 i = 0; i < FlatList.Count; i++)
            {
                ImageOverlayTreeNode ObjAtPostion = (ImageOverlayTreeNode)FlatList[i];

                // A parent of 0, or a node that names itself as parent, marks a root.
                if (ObjAtPostion.ParentTreeID == 0 || ObjAtPostion.ParentTreeID == ObjAtPostion.ID)
                {
                    TopLevelNodes.Add(ObjAtPostion);
                    continue;
                }
                else
                {
                    // This shortcut pays off when siblings are adjacent, as after SortByTreeData.
                    // For example, parents 5, 5, 5 cost one full search instead of three.
                    if (LastParentWithChildren != null && LastParentWithChildren.ID == ObjAtPostion.ParentTreeID)
                    {
                        //this object parent id matches the prev object's ID in the array,
                        //so we don't have to search the entire tree just to find it
                        LastParentWithChildren.TreeChildren.Add(ObjAtPostion);
                    }
                    else
                    {
                        //search full list for the parent
                        LastParentWithChildren = FlatList.FindByID(ObjAtPostion.ParentTreeID, false);

                        //is this within the tree?
                        if (LastParentWithChildren == null)
                        {
                            //no, so add as a top level node
                            TopLevelNodes.Add(ObjAtPostion);
                        }
                        else
                        {
                            if (LastParentWithChildren.TreeChildren == null)
                            {
                                LastParentWithChildren.TreeChildren = new InTreeList();
                            }

                            LastParentWithChildren.TreeChildren.Add(ObjAtPostion);
                        }
                    }
                    // A node whose own subtree already holds its ID is taken back out of its
                    // parent's children and kept as a root instead.
                    if (LastParentWithChildren != null && ObjAtPostion.TreeChildren != null && ObjAtPostion.TreeChildren.FindByID(ObjAtPostion.ID, true) != null)
                    {
                        //the almost exact same item exists in the chilren list.
                        //the one in the primary list is missing its parents treechildren object so we're going to remove it...
                        LastParentWithChildren.TreeChildren.RemoveAt(LastParentWithChildren.TreeChildren.Count - 1);

                        //and add it back to the primary list like it should have been.
                        TopLevelNodes.Add(ObjAtPostion);

                    }
                }
            }

            return TopLevelNodes;
        }
    }

}
