/*
 * Shows a window group as a tree in a WinForms user control: an optional dimensions node, one node
 * per window set with its units, sub-units and mulls, a "Wrapping" node listing mull window
 * groups, and group-level mull headers split by orientation. Initialize must run first; until then
 * BuildTree, RefreshData and the SetSelected methods return at once. Four Guid-to-node maps,
 * filled while the tree is built, let callers select a node by model ID. A user selection raises
 * one Select event chosen by the node's tag type. m_IgnoreSelect is shared by all of these methods
 * and stops selections made in code from echoing back as events. RefreshData and the
 * wrapping-generated handler compare the model with the maps to choose between a rebuild and an
 * icon refresh.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using WeltaRia;

namespace WeltaRia.DEC {
    /// <summary>
    /// Each TreeNode carries a WGTreeNode in its Tag, and every handler casts Tag to that type, so
    /// nodes added from outside this class without such a tag would break FindNodeByType, selection
    /// and refresh.
    /// </summary>
    public class WindowGroupTree : System.Windows.Forms.UserControl {

        /// <summary>
        /// These events are raised only from treeView1_AfterSelect for selections the user makes;
        /// selections made through SetSelectedNode are suppressed by m_IgnoreSelect and raise
        /// nothing.
        /// </summary>
        public event SelectUnitHandler SelectUnit;
        public event SelectWindowSetMullHandler SelectWSMull;
        public event SelectMullHandler SelectMull;
        public event SelectWrappingHandler SelectWrapping;
        public event SelectWGDimension SelectWGDim;

        private System.Windows.Forms.TreeView treeView1;
	    private System.Windows.Forms.ImageList imageListIcons;
        /// <summary>
        /// The model the tree mirrors; assigned in Initialize and read on every rebuild and
        /// refresh.
        /// </summary>
        private WeltaRia.AWindowGroup m_oWG = null;
        /// <summary>
        /// Keyed by window or sub-unit ID and holding Window and SubUnit nodes; used by
        /// SetSelectedWindow and compared against the model in RefreshData.
        /// </summary>
        private Dictionary<Guid, System.Windows.Forms.TreeNode> m_WindowMap;
        /// <summary>
        /// Holds both group-level and window-set mull nodes, keyed by MullID, so one ID lookup
        /// serves SetSelectedMull for either kind.
        /// </summary>
        private Dictionary<Guid, System.Windows.Forms.TreeNode> m_MullMap;
        /// <summary>
        /// Window set nodes keyed by set ID; RefreshWindowsetOrder reuses these same node objects
        /// when it reorders the top level.
        /// </summary>
        private Dictionary<Guid, System.Windows.Forms.TreeNode> m_WSMap;
        /// <summary>
        /// Wrapping nodes keyed by mull window group ID; cleared and refilled only inside
        /// CreateWrapChildren, not by BuildTree itself.
        /// </summary>
        private Dictionary<Guid, System.Windows.Forms.TreeNode> m_WrapMap;
        /// <summary>
        /// True while the tree is built or while a selection is set in code; AfterSelect and the
        /// public SetSelected methods return early while it is set, so a handler that calls back
        /// into a SetSelected method during an event has no effect.
        /// </summary>
        private bool m_IgnoreSelect;
        /// <summary>
        /// Starts true in the constructor and is cleared by Initialize; it guards everything that
        /// reads m_oWG or m_oAppConfig before they are assigned.
        /// </summary>
        private bool m_NotInitialized;
        private ParadigmPlusAppConfig m_oAppConfig;
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Kinds of node in the tree; the "Common" kinds are group headers whose tag ID is
        /// Guid.Empty.
        /// </summary>
        private enum WGTreeNodeType {
            None,
            WGMullCommon,
            WGMull,
            WSMullCommon,
            WSMull,
            WrappingCommon,
            Wrapping,
            WindowSet,
            Window,
            WindowCommon,
            SubUnit,
            WGDimension
        }

        /// <summary>
        /// Tag payload of every node: its kind, the model ID (Guid.Empty for headers and the
        /// dimensions node) and, for nodes beneath a window set, that set.
        /// </summary>
        private class WGTreeNode {
            public WGTreeNodeType Type;
            public Guid ID;
            public AWindowset WS;
            public WGTreeNode(WGTreeNodeType Type, Guid ID, AWindowset WS) {
                this.Type = Type;
                this.ID = ID;
                this.WS = WS;
            }
        }

        /// <summary>
        /// Handler receives the owning window set and a window ID, or Guid.Empty when a set or its
        /// "Units" header is chosen.
        /// </summary>
        public delegate void SelectUnitHandler(AWindowset WS, Guid WindowID);
        public delegate void SelectMullHandler(Guid MullID);
        public delegate void SelectWrappingHandler(Guid MullWindowGroupID);
        public delegate void SelectWindowSetMullHandler(AWindowset WS, Guid MullID);
        public delegate void SelectWGDimension();

        #region UserControl Overrides
        /// <summary>
        /// The maps are created before InitializeComponent, and m_IgnoreSelect starts true so no
        /// Select event can fire before BuildTree runs and clears it.
        /// </summary>
        public WindowGroupTree() {
            m_NotInitialized = true;
            m_WSMap = new Dictionary<Guid, TreeNode>();
            m_WindowMap = new Dictionary<Guid, TreeNode>();
            m_MullMap = new Dictionary<Guid, TreeNode>();
            m_WrapMap = new Dictionary<Guid, TreeNode>();
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

            m_IgnoreSelect = true;
            treeView1.AfterSelect += new TreeViewEventHandler(treeView1_AfterSelect);
        }
        /// <summary>
        /// The tree is built before the model's wrapping event is subscribed, so the handler only
        /// ever sees a tree that already has its Wrapping node.
        /// </summary>
        public void Initialize(AWindowGroup oWG, ParadigmPlusAppConfig oAppConfig) {
            m_NotInitialized = false;

            m_oWG = oWG;
            m_oAppConfig = oAppConfig;
            this.BuildTree();
            m_oWG.MullWindowGroupsGenerated +=new AWindowGroup.OnMullWindowGroupsGenerated(m_oWG_MullWindowGroupsGenerated);
        }

        /// <summary>
        /// Runs when the model regenerates its mull window groups. If the count and every ID still
        /// match m_WrapMap, only the icons are updated. Otherwise just the children of the Wrapping
        /// node are rebuilt, and the rest of the tree is left as it is.
        /// </summary>
        void m_oWG_MullWindowGroupsGenerated() {
            if (m_NotInitialized) {
                return;
            }
            m_IgnoreSelect = true;
            // A count difference alone forces a rebuild; equal counts still need the per-ID check
            // below, because one group could have been swapped for another.
            bool Rebuild = (m_oWG.mullWindowGroups.Count != m_WrapMap.Count);
            if (!Rebuild) {
                foreach (AMullWindowGroup oMWG in m_oWG.mullWindowGroups) {
                    if (!m_WrapMap.ContainsKey(oMWG.ID)) {
                        Rebuild = true;
                        break;
                    }
                    // Safe to index here because ContainsKey has just confirmed the key.
                    TreeNode node = m_WrapMap[oMWG.ID];
                    int iOriginalIndex = node.ImageIndex;
                    this.AssignImage(node, oMWG.WrappingDLL.GetStopType());
                    // Reveals a group whose icon changes from none (index 0, or -1 if never set)
                    // to a warning or stop. For example, 0 becoming 2 calls EnsureVisible, which
                    // expands the collapsed Wrapping header. An icon that was already 1 and
                    // becomes 2 is not revealed again.
                    if (iOriginalIndex <= 0 && node.ImageIndex > 0) {
                        node.EnsureVisible();
                    }
                }
            }
            if (Rebuild) {
                treeView1.BeginUpdate();
                // BuildTree always adds the WrappingCommon header at the top level, and
                // FindNodeByType searches only that level.
                TreeNode nWrapping = this.FindNodeByType(treeView1.Nodes, WGTreeNodeType.WrappingCommon);
                CreateWrapChildren(nWrapping.Nodes);
                treeView1.EndUpdate();
            }
            m_IgnoreSelect = false;
        }
        /// <summary>
        /// Clears and rebuilds the whole tree from m_oWG. Top-level order is: dimensions (only when
        /// the config asks), each window set expanded, the Wrapping header, then mull headers for
        /// one orientation and then the other. m_WrapMap is not cleared here because
        /// CreateWrapChildren does that itself.
        /// </summary>
        public void BuildTree() {
            if (m_NotInitialized) {
                return;
            }
            m_IgnoreSelect = true;
            m_MullMap.Clear();
            m_WindowMap.Clear();
            m_WSMap.Clear();
            treeView1.BeginUpdate();
            treeView1.Nodes.Clear();
            TreeNode node, nodeCommon;
            if (m_oAppConfig.ShowWindowGroupDimensions) {
                treeView1.Nodes.Add(this.CreateNode(WGTreeNodeType.WGDimension, Guid.Empty, null, 0));
            }
            if (m_oWG.WindowSets != null) {
                foreach (AWindowset oWS in m_oWG.WindowSets) {
                    node = this.CreateNode(WGTreeNodeType.WindowSet, oWS.ID, oWS, 0);
                    this.AssignImage(node, oWS.GetStopType(false));
                    this.CreateWSChildren(oWS, node.Nodes);
                    node.Expand();
                    treeView1.Nodes.Add(node);
                    m_WSMap.Add(oWS.ID, node);
                }
            }

            nodeCommon = this.CreateNode(WGTreeNodeType.WrappingCommon, Guid.Empty, null, 0);
            CreateWrapChildren(nodeCommon.Nodes);
            // The Wrapping header is expanded when it has more than one group, or exactly one
            // whose icon shows a warning or stop; otherwise it starts collapsed.
            if (nodeCommon.Nodes.Count > 1) {
                nodeCommon.Expand();
            }
            else if (nodeCommon.Nodes.Count == 1 && nodeCommon.Nodes[0].ImageIndex > 0) {
                nodeCommon.Expand();
            }
            else {
                nodeCommon.Collapse();
            }
            treeView1.Nodes.Add(nodeCommon);

            // Any mull whose orientation is not Horizontal is placed in the first list, so each
            // group-level mull appears under exactly one of the two headers.
            if (m_oWG.mulls != null && m_oWG.mulls.Count > 0) {
                List<Mull> lVertical = new List<Mull>();
                List<Mull> lHorizontal = new List<Mull>();
                foreach (Mull oMull in m_oWG.mulls) {
                    if (oMull.MullOrientation == MullOrientations.Horizontal) {
                        lHorizontal.Add(oMull);
                    }
                    else {
                        lVertical.Add(oMull);
                    }
                }

                if (lVertical.Count > 0) {
                    // For WGMullCommon, the Counter argument does not number the node; CreateNode
                    // uses it only to pick the header's label text.
                    nodeCommon = this.CreateNode(WGTreeNodeType.WGMullCommon, Guid.Empty, null, 0);
                    int iCount = 1;
                    foreach (Mull oMull in lVertical) {
                        node = this.CreateNode(WGTreeNodeType.WGMull, oMull.MullID, null, iCount);
                        this.AssignImage(node, oMull.GetStopType());
                        nodeCommon.Nodes.Add(node);
                        // Window-set mulls are mapped first, because window sets are built above,
                        // so this guard skips any ID already present instead of letting
                        // Dictionary.Add throw; the first node mapped for an ID is the one that
                        // gets selected.
                        if (!m_MullMap.ContainsKey(oMull.MullID)) {
                            m_MullMap.Add(oMull.MullID, node);
                        }
                        iCount++;
                    }
                    nodeCommon.Collapse();
                    treeView1.Nodes.Add(nodeCommon);
                }
                if (lHorizontal.Count > 0) {
                    // Same construction as the block above, with Counter 1 passed so CreateNode
                    // chooses the other header label.
                    nodeCommon = this.CreateNode(WGTreeNodeType.WGMullCommon, Guid.Empty, null, 1);
                    int iCount = 1;
                    foreach (Mull oMull in lHorizontal) {
                        node = this.CreateNode(WGTreeNodeType.WGMull, oMull.MullID, null, iCount);
                        this.AssignImage(node, oMull.GetStopType());
                        nodeCommon.Nodes.Add(node);
                        if (!m_MullMap.ContainsKey(oMull.MullID)) {
                            m_MullMap.Add(oMull.MullID, node);
                        }
                        iCount++;
                    }
                    nodeCommon.Collapse();
                    treeView1.Nodes.Add(nodeCommon);
                }
            }
            treeView1.EndUpdate();
            m_IgnoreSelect = false;
        }
        /// <summary>
        /// Rebuilds the wrapping children as "Mull Group 1", "Mull Group 2" and so on, in model
        /// order, and refills m_WrapMap to match. An empty or null list leaves both the collection
        /// and the map empty.
        /// </summary>
        private void CreateWrapChildren(TreeNodeCollection children) {
            children.Clear();
            m_WrapMap.Clear();
            if (m_oWG.mullWindowGroups != null && m_oWG.mullWindowGroups.Count > 0) {
                int Counter = 1;
                foreach (AMullWindowGroup oMWG in m_oWG.mullWindowGroups) {
                    TreeNode node = this.CreateNode(WGTreeNodeType.Wrapping, oMWG.ID, null, Counter++);
                    this.AssignImage(node, oMWG.WrappingDLL.GetStopType());
                    children.Add(node);
                    m_WrapMap.Add(oMWG.ID, node);
                }
            }
        }
        /// <summary>
        /// Fills one window set's node. Sub-units marked as shown separately get their own nodes.
        /// Other sub-units get no node, and their own separate descendants are hoisted to this
        /// level instead. Then comes a "Units" header with "Unit N" children, and a mull header
        /// only when window-set mulls are not shown in the group. m_WindowMap.Add throws if a
        /// window ID appears twice.
        /// </summary>
        private void CreateWSChildren(AWindowset oWS, TreeNodeCollection children) {
            children.Clear();
            if (oWS.SubUnits != null && oWS.SubUnits.Count > 0) {
                int Counter = 1;
                foreach (AWindow sUnit in oWS.SubUnits) {
                    if (sUnit.SubUnitShownSeparate) {
                        TreeNode node = this.CreateNode(WGTreeNodeType.SubUnit, sUnit.ID, oWS, Counter, sUnit.SubUnitType, sUnit);
                        this.AssignImage(node, sUnit.GetStopType(false));
                        CreateSubUnitChildren(sUnit, node.Nodes);
                        if (node.Nodes.Count > 0) {
                            node.Expand();
                        }
                        children.Add(node);
                        m_WindowMap.Add(sUnit.ID, node);
                        Counter++;
                    }
                    else {
                        // A hidden sub-unit contributes its separately shown descendants directly
                        // into this same collection, so they appear as siblings of the nodes
                        // around it.
                        CreateSubUnitChildren(sUnit, children);
                    }
                }
            }
            if (oWS.Windows != null && oWS.Windows.Count > 0) {
                TreeNode common = this.CreateNode(WGTreeNodeType.WindowCommon, Guid.Empty, oWS, 0);
                int iCount = 1;
                foreach (AWindow win in oWS.Windows) {
                    TreeNode node = this.CreateNode(WGTreeNodeType.Window, win.ID, oWS, iCount);
                    this.AssignImage(node, win.GetStopType(false));
                    this.CreateSubUnitChildren(win, node.Nodes);
                    if (node.Nodes.Count > 0) {
                        node.Expand();
                    }
                    common.Nodes.Add(node);
                    m_WindowMap.Add(win.ID, node);
                    iCount++;
                }
                common.Expand();
                children.Add(common);
            }
            if (oWS.mulls != null && oWS.mulls.Count > 0) {
                // When the window group owns the window-set mulls, no per-set mull header is built
                // here, and RefreshData also leaves these mulls out of its count.
                if (m_oWG.WSMullsInWindowGroup == false) {
                    TreeNode common = this.CreateNode(WGTreeNodeType.WSMullCommon, Guid.Empty, oWS, 0);
                    int iCount = 1;
                    foreach (Mull mull in oWS.mulls) {
                        TreeNode node = this.CreateNode(WGTreeNodeType.WSMull, mull.MullID, oWS, iCount);
                        this.AssignImage(node, mull.GetStopType());
                        common.Nodes.Add(node);
                        m_MullMap.Add(mull.MullID, node);
                        iCount++;
                    }
                    common.Collapse();
                    children.Add(common);
                }
            }
        }
        /// <summary>
        /// Recursive: a separately shown sub-unit becomes a child node and its own sub-units are
        /// built beneath it, while a hidden one passes its descendants up to the caller's
        /// collection. Nodes take their window set from aw.ParentWindowset, so selections from them
        /// report the owning set.
        /// </summary>
        private void CreateSubUnitChildren(AWindow aw, TreeNodeCollection children) {
            int counter = 1;
            foreach (AWindow sUnit in aw.SubUnits) {
                if (sUnit.SubUnitShownSeparate) {
                    TreeNode node = this.CreateNode(WGTreeNodeType.SubUnit, sUnit.ID, aw.ParentWindowset, counter, sUnit.SubUnitType, sUnit);
                    this.AssignImage(node, sUnit.GetStopType(false));
                    CreateSubUnitChildren(sUnit, node.Nodes);
                    if (node.Nodes.Count > 0) {
                        node.Expand();
                    }
                    children.Add(node);
                    m_WindowMap.Add(sUnit.ID, node);
                    counter++;
                }
                else {
                    CreateSubUnitChildren(sUnit, children);
                }
            }
        }
        /// <summary>
        /// Convenience overload for nodes that are not sub-units; passes no sub-unit type and no
        /// window.
        /// </summary>
        private TreeNode CreateNode(WGTreeNodeType Type, Guid ID, AWindowset WS, int Counter) {
            return this.CreateNode(Type, ID, WS, Counter, SubUnitTypes.NotSpecified, null);
        }
        /// <summary>
        /// Chooses the label from the node kind and wraps it with a WGTreeNode tag. Numbered kinds
        /// use Counter (for example Counter 3 gives "Unit 3"). WindowSet needs a non-null WS for
        /// its name, and SubUnit needs a non-null window for its display name.
        /// </summary>
        private TreeNode CreateNode(WGTreeNodeType Type, Guid ID, AWindowset WS, int Counter, SubUnitTypes SUType, AWindow window) {
            string Label;
            switch (Type) {
                case WGTreeNodeType.WrappingCommon:
                    Label = "Wrapping";
                    break;
                case WGTreeNodeType.Wrapping:
                    Label = "Mull Group " + Counter.ToString();
                    break;
                case WGTreeNodeType.WSMull:
                    Label = "Mull " + Counter.ToString();
                    break;
                case WGTreeNodeType.WSMullCommon:
                    Label = "Vertical Mulls";
                    break;
                case WGTreeNodeType.WindowSet:
                    Label = WS.Name;
                    break;
                case WGTreeNodeType.WindowCommon:
                    Label = "Units";
                    break;
                case WGTreeNodeType.Window:
                    Label = "Unit " + Counter.ToString();
                    break;
                case WGTreeNodeType.WGMullCommon:
                    if (Counter == 1) {
                        Label = "Vertical Mulls";
                    }
                    else {
                        Label = "Horizontal Mulls";
                    }
                    break;
                case WGTreeNodeType.WGMull:
                    Label = "Mull " + Counter.ToString();
                    break;
                case WGTreeNodeType.SubUnit:
                    Label = window.SubUnitDisplayName;
                    break;
                case WGTreeNodeType.WGDimension:
                    Label = "WindowGroup Dimensions";
                    break;
                default:
                    Label = "FIX ME!";
                    break;
            }
            TreeNode node = new TreeNode(Label);
            node.Tag = new WGTreeNode(Type, ID, WS);
            return node;
        }
    
        /// <summary>
        /// Returns the first node of the given kind among the direct children of list only, or null
        /// when none matches; it does not descend into subtrees.
        /// </summary>
        private TreeNode FindNodeByType(TreeNodeCollection list, WGTreeNodeType type) {
            foreach (TreeNode node in list) {
                if (((WGTreeNode)node.Tag).Type == type) {
                    return node;
                }
            }
            return null;
        }
        /// <summary>
        /// Setting SelectedNode in code raises AfterSelect, so the flag is set around the
        /// assignment to stop that from raising a Select event. A null node clears the selection,
        /// and the current node is skipped to avoid the extra event entirely.
        /// </summary>
        private void SetSelectedNode(TreeNode nodeToSelect) {
            if (nodeToSelect != treeView1.SelectedNode) {
                m_IgnoreSelect = true;
                treeView1.SelectedNode = nodeToSelect;
                m_IgnoreSelect = false;
            }
        }
        /// <summary>
        /// Translates a user selection into one event. The flag is held while handlers run, so any
        /// SetSelected call they make back into this control is ignored. Header kinds send
        /// Guid.Empty because their tag ID is empty, except the group mull header, which sends its
        /// first child's mull ID.
        /// </summary>
        private void treeView1_AfterSelect(object sender, TreeViewEventArgs e) {
            if (e.Node == null || m_IgnoreSelect) {
                return;
            }

            m_IgnoreSelect = true;
            WGTreeNode Node = (WGTreeNode)e.Node.Tag;

            switch (Node.Type) {
                case WGTreeNodeType.WGMullCommon:
                    Guid MullID = Node.ID;
                    // An empty group mull header keeps Guid.Empty, so SelectMull then receives no
                    // specific mull.
                    if (e.Node.Nodes.Count > 0) {
                        MullID = ((WGTreeNode)e.Node.Nodes[0].Tag).ID;
                    }
                    if (SelectMull != null) {
                        SelectMull(MullID);
                    }
                    break;
                case WGTreeNodeType.WGMull:
                    if (SelectMull != null) {
                        SelectMull(Node.ID);
                    }
                    break;
                case WGTreeNodeType.WindowSet:
                    if (SelectUnit != null) {
                        SelectUnit(Node.WS, Guid.Empty);
                    }
                    break;
                case WGTreeNodeType.Window:
                case WGTreeNodeType.WindowCommon:
                    if (SelectUnit != null) {
                        SelectUnit(Node.WS, Node.ID);
                    }
                    break;
                case WGTreeNodeType.WSMullCommon:
                case WGTreeNodeType.WSMull:
                    if (SelectWSMull != null) {
                        SelectWSMull(Node.WS, Node.ID);
                    }
                    break;
                case WGTreeNodeType.WrappingCommon:
                case WGTreeNodeType.Wrapping:
                    if (SelectWrapping != null) {
                        SelectWrapping(Node.ID);
                    }
                    break;
                case WGTreeNodeType.SubUnit:
                    if (SelectUnit != null) {
                        SelectUnit(Node.WS, Node.ID);
                    }
                    break;
                case WGTreeNodeType.WGDimension:
                    if (this.SelectWGDim != null) {
                        this.SelectWGDim();
                    }
                    break;
            }
            m_IgnoreSelect = false;
        }
        /// <summary>
        /// With Guid.Empty, selects the set's "Units" header, or the set node itself when it has no
        /// units. With an ID, selects the mapped window or sub-unit node. An unknown set or ID
        /// leaves theNode null, which clears the current selection.
        /// </summary>
        public void SetSelectedWindow(AWindowset oWS, Guid ID) {
            if (m_IgnoreSelect || m_NotInitialized) {
                return;
            }
            TreeNode theNode = null;

            if (ID == Guid.Empty) {
                if (oWS != null) {
                    TreeNode parentD = null;
                    if (m_WSMap.TryGetValue(oWS.ID, out parentD)) {
                        theNode = this.FindNodeByType(parentD.Nodes, WGTreeNodeType.WindowCommon);
                        if (theNode == null) {
                            theNode = parentD;
                        }
                    }
                }
            }
            else {
                m_WindowMap.TryGetValue(ID, out theNode);
            }

            this.SetSelectedNode(theNode);
        }
        /// <summary>
        /// With Guid.Empty, prefers the set's own mull header, then falls back to the first
        /// top-level mull header. With an ID, m_MullMap holds both window-set and group mull nodes.
        /// A miss clears the selection.
        /// </summary>
        public void SetSelectedMull(AWindowset oWS, Guid ID) {
            if (m_IgnoreSelect || m_NotInitialized) {
                return;
            }
            TreeNode theNode = null;

            if (ID == Guid.Empty) {
                if (oWS != null) {
                    TreeNode wsNode = null;
                    if (m_WSMap.TryGetValue(oWS.ID, out wsNode)) {
                        theNode = this.FindNodeByType(wsNode.Nodes, WGTreeNodeType.WSMullCommon);
                    }
                }
                if (theNode == null) {
                    theNode = this.FindNodeByType(treeView1.Nodes, WGTreeNodeType.WGMullCommon);
                }
            }
            else {
                m_MullMap.TryGetValue(ID, out theNode);
            }

            this.SetSelectedNode(theNode);
        }
        /// <summary>
        /// Guid.Empty selects the Wrapping header; any other ID is looked up in m_WrapMap, and a
        /// miss clears the selection.
        /// </summary>
        public void SetSelectedWrapping(Guid MullWindowGroupID) {
            if (m_IgnoreSelect || m_NotInitialized) {
                return;
            }

            TreeNode theNode = null;
            if (MullWindowGroupID == Guid.Empty) {
                theNode = this.FindNodeByType(treeView1.Nodes, WGTreeNodeType.WrappingCommon);
            }
            else {
                m_WrapMap.TryGetValue(MullWindowGroupID, out theNode);
            }

            this.SetSelectedNode(theNode);
        }
        /// <summary>
        /// Gathers the model's current mulls and windows and compares them with the maps. Mulls
        /// come from the group, plus each set when the sets own their mulls. Windows are each set's
        /// windows and sub-units plus separately shown descendants. A count difference or any
        /// unknown ID triggers a full rebuild that keeps the selection. Otherwise only the window
        /// set order and the icons are refreshed.
        /// </summary>
        public void RefreshData() {
            if (m_NotInitialized) {
                return;
            }

            List<Mull> lMull = new List<Mull>(m_MullMap.Count);
            List<AWindow> lWindow = new List<AWindow>(m_WindowMap.Count);
            bool rebuild;

            foreach (Mull oMull in m_oWG.mulls) {
                lMull.Add(oMull);
            }

            foreach (AWindowset oWS in m_oWG.WindowSets) {
                if (!m_oWG.WSMullsInWindowGroup) {
                    foreach (Mull oMull in oWS.mulls) {
                        lMull.Add(oMull);
                    }
                }
                foreach (AWindow oW in oWS.Windows) {
                    lWindow.Add(oW);
                    BuildSubUnitList(oW, lWindow);
                }
                foreach (AWindow oW in oWS.SubUnits) {
                    lWindow.Add(oW);
                    BuildSubUnitList(oW, lWindow);
                }
            }

            // Counts are compared first as a cheap test; equal counts still need the ID checks
            // below to catch one item replaced by another.
            rebuild = (lMull.Count != m_MullMap.Count || lWindow.Count != m_WindowMap.Count);
            if (!rebuild) {
                foreach (Mull oMull in lMull) {
                    if (!m_MullMap.ContainsKey(oMull.MullID)) {
                        rebuild = true;
                        break;
                    }
                }
            }
            if (!rebuild) {
                treeView1.BeginUpdate();
                foreach (AWindow oWindow in lWindow) {
                    if (!m_WindowMap.ContainsKey(oWindow.ID)) {
                        rebuild = true;
                        break;
                    }
                }
                treeView1.EndUpdate();
            }
            // BuildTree replaces every TreeNode, so the selected node's tag (kind, ID and set) is
            // kept and then matched to the equivalent new node through the maps. BuildTree clears
            // m_IgnoreSelect on exit, so the SetSelected calls are not skipped, and the
            // reselection raises no event.
            if (rebuild) {
                WGTreeNode Node = null;
                if (treeView1.SelectedNode != null) {
                    Node = (WGTreeNode)treeView1.SelectedNode.Tag;
                }
                this.BuildTree();
                if (Node != null) {
                    this.SetSelectedNode(Node);
                }
            }
            else {
                // Window set nodes are reordered only under these two mulling workflows; the icons
                // are refreshed in every case.
                if (m_oWG.MullingWorkflow == MullingWorkflows.NewStyle || m_oWG.MullingWorkflow == MullingWorkflows.NoMullsByRoom) {
                    this.RefreshWindowsetOrder();
                }
                this.RefreshImages();
            }
        }

        /// <summary>
        /// Walks the top-level window set nodes in display order and compares each with
        /// m_oWG.WindowSets at the same index. It stops at the end of the model list or at a set
        /// missing from m_WSMap. On the first differing ID it rebuilds the top level, filling the
        /// window set slots in model order and leaving other nodes in place. For example, a display
        /// of A, B against a model of B, A puts B in the first slot and A in the second.
        /// </summary>
        private void RefreshWindowsetOrder() {
            bool match = false;
            int counter = 0;
            foreach (TreeNode node in treeView1.Nodes) {
                WGTreeNode wgTreeNode = (WGTreeNode)node.Tag;
                if (wgTreeNode.Type == WGTreeNodeType.WindowSet) {
                    if (m_oWG.WindowSets.Count < counter + 1) {
                        break;
                    }
                    Guid wsID = m_oWG.WindowSets[counter].ID;
                    if (!this.m_WSMap.ContainsKey(wsID)) {
                        break;
                    }
                    if (wgTreeNode.ID != wsID) {
                        match = true;
                        break;
                    }
                    counter++;
                }
            }
            if (match) {
                counter = 0;
                List<TreeNode> lNode = new List<TreeNode>(treeView1.Nodes.Count);
                foreach (TreeNode node in treeView1.Nodes) {
                    lNode.Add(node);
                }
                this.treeView1.BeginUpdate();
                this.treeView1.Nodes.Clear();
                foreach (TreeNode node in lNode) {
                    WGTreeNode wgTreeNode = (WGTreeNode)node.Tag;
                    if (wgTreeNode.Type == WGTreeNodeType.WindowSet) {
                        Guid wsID = m_oWG.WindowSets[counter].ID;
                        // The node objects from m_WSMap are re-added, not recreated, so their
                        // children and every map entry that points into them stay valid.
                        this.treeView1.Nodes.Add(this.m_WSMap[wsID]);
                        counter++;
                    }
                    else {
                        this.treeView1.Nodes.Add(node);
                    }
                }
                this.treeView1.EndUpdate();
            }
        }

        /// <summary>
        /// Walks every node recursively and re-reads each model item's stop type. Headers and the
        /// dimensions node keep their icons, and a node whose item can no longer be found keeps its
        /// old icon.
        /// </summary>
        private void RefreshImages() {
            foreach (TreeNode node in treeView1.Nodes) {
                this.RefreshImages(node);
            }
        }
        private void RefreshImages(TreeNode node) {
            if (node.Tag != null) {
                WGTreeNode wgTreenode = (WGTreeNode)node.Tag;
                AWindowset ows = null;
                AWindow window = null;
                switch (wgTreenode.Type) {
                    case WGTreeNodeType.Window:
                    case WGTreeNodeType.SubUnit:
                        ows = null;
                        window = m_oWG.FindWindowByID(wgTreenode.ID, out ows);
                        if (window != null) {
                            this.AssignImage(node, window.GetStopType(false));
                        }
                        break;
                    case WGTreeNodeType.Wrapping:
                        if (m_oWG.mullWindowGroups == null || m_oWG.mullWindowGroups.Count == 0) {
                            break;
                        }
                        foreach (AMullWindowGroup oMWG in m_oWG.mullWindowGroups) {
                            if (oMWG.ID == wgTreenode.ID) {
                                this.AssignImage(node, oMWG.WrappingDLL.GetStopType());
                                break;
                            }
                        }
                        break;
                    case WGTreeNodeType.WGMull:
                    case WGTreeNodeType.WSMull:
                        Mull mull = m_oWG.FindMullByID(wgTreenode.ID, out ows);
                        if (mull != null) {
                            this.AssignImage(node, mull.GetStopType());
                        }
                        break;
                    case WGTreeNodeType.WindowSet:
                        // The window set is looked up by the node's ID; a null result leaves the
                        // icon unchanged.
                        ows = m_oWG.WindowSets[wgTreenode.ID];
                        if (ows != null) {
                            this.AssignImage(node, ows.GetStopType(false));
                        }
                        break;
                }
            }
            foreach (TreeNode cN in node.Nodes) {
                RefreshImages(cN);
            }
        }
        /// <summary>
        /// Restores a saved selection after a rebuild by passing the saved tag to the matching
        /// public SetSelected method, so the lookup goes through the freshly filled maps. The
        /// dimensions node has no map and is found by kind at the top level instead.
        /// </summary>
        private void SetSelectedNode(WGTreeNode node) {
            switch (node.Type) {
                case WGTreeNodeType.WindowSet:
                case WGTreeNodeType.WindowCommon:
                    this.SetSelectedWindow(node.WS, Guid.Empty);
                    break;
                case WGTreeNodeType.Window:
                case WGTreeNodeType.SubUnit:
                    this.SetSelectedWindow(node.WS, node.ID);
                    break;
                case WGTreeNodeType.WGMullCommon:
                case WGTreeNodeType.WGMull:
                case WGTreeNodeType.WSMullCommon:
                case WGTreeNodeType.WSMull:
                    this.SetSelectedMull(node.WS, node.ID);
                    break;
                case WGTreeNodeType.WrappingCommon:
                case WGTreeNodeType.Wrapping:
                    this.SetSelectedWrapping(node.ID);
                    break;
                case WGTreeNodeType.WGDimension:
                    TreeNode n = this.FindNodeByType(treeView1.Nodes, WGTreeNodeType.WGDimension);
                    if (n != null) {
                        this.SetSelectedNode(n);
                    }
                    break;
            }
        }
        /// <summary>
        /// Adds every separately shown sub-unit at any depth, recursing through hidden ones as
        /// well. This matches how CreateSubUnitChildren hoists their descendants, so the list lines
        /// up with the windows put into m_WindowMap.
        /// </summary>
        private void BuildSubUnitList(AWindow unit, List<AWindow> list) {
            foreach (AWindow sUnit in unit.SubUnits) {
                if (sUnit.SubUnitShownSeparate) {
                    list.Add(sUnit);
                }
                BuildSubUnitList(sUnit, list);
            }
        }
        /// <summary>
        /// Maps a stop type to an icon index in imageListIcons: None is 0, SoftStop is 1 and Stop
        /// is 2, and any other value falls back to 1. Both image indexes are written so the icon
        /// does not change when the node is selected, and they are written only when the index
        /// actually changes.
        /// </summary>
        private void AssignImage(TreeNode node, StopTypeEnum type) {
            int Index;
            switch (type) {
                case StopTypeEnum.None:
                    Index = 0;
                    break;
                case StopTypeEnum.SoftStop:
                    Index = 1;
                    break;
                case StopTypeEnum.Stop:
                    Index = 2;
                    break;
                default:
                    Index = 1;
                    break;
            }
            if (node.ImageIndex != Index) {
                node.ImageIndex = Index;
                node.SelectedImageIndex = Index;
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing) {
            // The model's event is detached here, whether or not disposing is true, so the model
            // no longer calls into a disposed control. Removing a new delegate instance works
            // because delegates compare equal by target and method.
            if (disposing) {
                if (components != null) {
                    components.Dispose();
                }
            }
            if (m_oWG != null) {
                m_oWG.MullWindowGroupsGenerated -= new AWindowGroup.OnMullWindowGroupsGenerated(m_oWG_MullWindowGroupsGenerated);
            }

            base.Dispose(disposing);
        }

		#region Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WindowGroupTree));
            this.treeView1 = new System.Windows.Forms.TreeView();
            this.imageListIcons = new System.Windows.Forms.ImageList(this.components);
            this.SuspendLayout();
            // 
            // treeView1
            // 
            this.treeView1.BorderStyle = System.Windows.Forms.BorderStyle.None;
            resources.ApplyResources(this.treeView1, "treeView1");
            this.treeView1.HideSelection = false;
            this.treeView1.ImageList = this.imageListIcons;
            this.treeView1.Name = "treeView1";
            // 
            // imageListIcons
            // 
            this.imageListIcons.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageListIcons.ImageStream")));
            this.imageListIcons.TransparentColor = System.Drawing.Color.Transparent;
            this.imageListIcons.Images.SetKeyName(0, "Empty.JPG");
            this.imageListIcons.Images.SetKeyName(1, "XPWarning.jpg");
            this.imageListIcons.Images.SetKeyName(2, "XPStop.jpg");
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.treeView1);
            this.Name = "WindowGroupTree";
            this.ResumeLayout(false);

        }
		#endregion
		#endregion
    }
}
