/*
 * Shows one room as a tree with a room node, a "Walls" grouping node under it, and one child node
 * for each wall group in the room's Walls list. Selecting a node raises SelectRoom or SelectWall.
 * Wall labels can be renamed in place or through the context menu, and each new name is written
 * into the room's WallNames under the wall's index. Initialize must run before
 * RefreshWallTreeIcons, SetSelectedWall or any menu or label-edit handler, because they all read
 * the room and the walls node it sets up. The m_IgnoreSelect flag stops selection events while the
 * tree is rebuilt and while a selection is being dispatched.
 */
using System.Windows.Forms;
using System;
using WeltaRia.BusinessLogic;
using WeltaRia.DECGraphic;
using System.Collections;
using ZALDETIA.CommonLibrary;


namespace WeltaRia.RoomConfigurator
{
    public class RoomTreeControl : UserControl
    {
        #region "Helper Classes"

        /// <summary>
        /// Tree node that carries what the handlers need: its kind, the wall group for wall nodes,
        /// and the wall's position in Walls, which is the key into the room's WallNames.
        /// </summary>
        private class RoomTreeNode : TreeNode
        {
            public RoomTreeNodeType Type;
            public Guid ID;
            public AWindowGroup WG;
            public int WGIndex;

            public RoomTreeNode(RoomTreeNodeType Type, Guid ID, AWindowGroup WG, int WGIndex)
            {
                this.Type = Type;
                this.ID = ID;
                this.WG = WG;
                this.WGIndex = WGIndex;
            }
        }

        private enum RoomTreeNodeType
        {
            None = 0,
            Room = 1,
            Wall = 2
        }

        #endregion

        #region "Delegates"

        public delegate void SelectRoomHandler(ARoom Room);
        public delegate void SelectWallHandler(AWindowGroup WG);

        #endregion

        #region "Instance Variables"

        private ARoom m_oARoom;
        /// <summary>
        /// True while Initialize rebuilds the tree or while treeView1_AfterSelect is dispatching,
        /// so selection changes made in those windows raise no SelectRoom or SelectWall events.
        /// </summary>
        private bool m_IgnoreSelect;
        private System.Windows.Forms.ImageList m_oLimitationImages;
        /// <summary>
        /// Parent of every wall node; RefreshWallTreeIcons and SetSelectedWall iterate only its
        /// children and expect each one to be a RoomTreeNode.
        /// </summary>
        private RoomTreeNode m_oWallsTreeNode;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.TreeView treeView1;
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
        private System.Windows.Forms.ToolStripMenuItem renameToolStripMenuItem;

        #endregion

        #region "Events"

        public event SelectWallHandler SelectWall;
        public event SelectRoomHandler SelectRoom;

        #endregion

        #region "Public Methods and Properties"

        public RoomTreeControl()
        {
            InitializeComponent();

            // The control creates this image list itself, so Dispose releases it together with the
            // designer components.
            m_oLimitationImages = new GraphicDECStaticImages(true).Images;
            treeView1.ImageList = m_oLimitationImages;
            treeView1.AfterSelect += new TreeViewEventHandler(treeView1_AfterSelect);

            m_IgnoreSelect = false;
        }

        public void Initialize(ARoom oARoom)
        {
            m_oARoom = oARoom;
            // Clearing and adding nodes can fire AfterSelect, and this flag keeps those transient
            // selections from reaching subscribers.
            m_IgnoreSelect = true;
            treeView1.BeginUpdate();
            treeView1.Nodes.Clear();
            RoomTreeNode oRoomNode = new RoomTreeNode(RoomTreeNodeType.Room, Guid.Empty, null, -1);
            oRoomNode.Text = m_oARoom.RoomStyle + " Sun Room";
            treeView1.Nodes.Add(oRoomNode);

            // The grouping node has type None and no wall, so selecting it takes the default
            // branch in treeView1_AfterSelect.
            m_oWallsTreeNode = new RoomTreeNode(RoomTreeNodeType.None, Guid.Empty, null, -1);
            m_oWallsTreeNode.Text = "Walls";
            oRoomNode.Nodes.Add(m_oWallsTreeNode);

            for (int i = 0; i < m_oARoom.Walls.Count; i++)
            {
                // Storing the loop index lets a later rename store its name under the wall's
                // position, for example key 2 for the third wall.
                RoomTreeNode oChildNode = new RoomTreeNode(RoomTreeNodeType.Wall, Guid.Empty, (AWindowGroup)m_oARoom.Walls[i], i);
                // A wall without an entry in WallNames keeps the node's default text.
                if (m_oARoom.WallNames.ContainsKey(i))
                {
                    oChildNode.Text = m_oARoom.WallNames[i];
                }
                m_oWallsTreeNode.Nodes.Add(oChildNode);
            }

            treeView1.EndUpdate();
            m_IgnoreSelect = false;
            treeView1.ExpandAll();
        }

        public void RefreshWallTreeIcons(ArrayList oHardStopWalls)
        {
            foreach (RoomTreeNode n in m_oWallsTreeNode.Nodes)
            {
                // A wall in the hard-stop list always gets the HardStop image, whatever stop type
                // it reports itself; every other wall shows its own stop type.
                if (oHardStopWalls.Contains(n.WG))
                {
                    HelperFunctions.AssignTreeImageFromStopType(n, StopTypeEnum.HardStop);
                }
                else
                {
                    HelperFunctions.AssignTreeImageFromStopType(n, n.WG.GetStopType());
                }
            }
        }

        public void SetSelectedWall(AWindowGroup wall)
        {
            foreach (RoomTreeNode n in m_oWallsTreeNode.Nodes)
            {
                // The loop does not stop at the first match, so the last matching node wins; with
                // no match the selection stays as it was. A selection change here raises
                // SelectWall through treeView1_AfterSelect.
                if (n.WG == wall)
                {
                    treeView1.SelectedNode = n;
                }
            }
        }

        #endregion

        #region "Event Handlers"

        private void treeView1_AfterSelect(object sender, TreeViewEventArgs e)
        {
            if (e.Node == null || m_IgnoreSelect)
            {
                return;
            }

            // Set during dispatch so that a subscriber which changes the selection, for example by
            // calling SetSelectedWall, does not re-enter this handler.
            m_IgnoreSelect = true;
            RoomTreeNode oTreeNode = (RoomTreeNode)e.Node;
            switch (oTreeNode.Type)
            {
                case RoomTreeNodeType.Room:
                    if (SelectRoom != null)
                    {
                        SelectRoom(m_oARoom);
                    }
                    break;
                case RoomTreeNodeType.Wall:
                    if (SelectWall != null)
                    {
                        SelectWall(oTreeNode.WG);
                    }
                    break;
                // Reached for the "Walls" grouping node, which clears the room selection by
                // passing null.
                default:
                    if (SelectRoom != null)
                    {
                        SelectRoom(null);
                    }
                    break;
            }
            m_IgnoreSelect = false;
        }

        private void treeView1_BeforeLabelEdit(object sender, System.Windows.Forms.NodeLabelEditEventArgs e)
        {
            if (e.Node == null)
            {
                return;
            }

            // Only wall nodes can be renamed, and only when the room allows wall names to be
            // changed.
            if (m_oARoom.WallNamesReadOnly || ((RoomTreeNode)e.Node).Type != RoomTreeNodeType.Wall)
            {
                e.CancelEdit = true;
            }
        }

        private void treeView1_AfterLabelEdit(object sender, System.Windows.Forms.NodeLabelEditEventArgs e)
        {
            // A cancelled edit gives a null label, and blank or whitespace-only labels are also
            // skipped, so WallNames never receives an empty name.
            if (e.Node == null || e.Label == null || e.Label.Trim().Length == 0)
            {
                return;
            }

            RoomTreeNode oTreeNode = (RoomTreeNode)e.Node;
            // Existing names are overwritten and new ones added, keyed by the wall's index
            // captured in Initialize.
            if (m_oARoom.WallNames.ContainsKey(oTreeNode.WGIndex))
            {
                m_oARoom.WallNames[oTreeNode.WGIndex] = e.Label;
            }
            else
            {
                m_oARoom.WallNames.Add(oTreeNode.WGIndex, e.Label);
            }
        }

        private void contextMenuStrip1_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (m_oARoom.WallNamesReadOnly)
            {
                e.Cancel = true;
                return;
            }

            // The menu belongs to the whole tree, so the node under the mouse is found and
            // selected here so that Rename acts on it. Menus opened over empty space or non-wall
            // nodes are cancelled.
            RoomTreeNode node = treeView1.GetNodeAt(treeView1.PointToClient(System.Windows.Forms.Cursor.Position)) as RoomTreeNode;

            if (node != null && node.Type == RoomTreeNodeType.Wall)
            {
                treeView1.SelectedNode = node;
            }
            else
            {
                e.Cancel = true;
            }
        }

        private void renameToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (this.treeView1.SelectedNode != null)
            {
                // BeginEdit still passes through treeView1_BeforeLabelEdit, so the same read-only
                // and wall-only checks apply.
                treeView1.SelectedNode.BeginEdit();
            }
        }
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
                if (m_oLimitationImages != null)
                {
                    m_oLimitationImages.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #endregion

        #region "Component Designer generated code"

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RoomTreeControl));
            this.treeView1 = new System.Windows.Forms.TreeView();
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.renameToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.contextMenuStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // treeView1
            // 
            this.treeView1.ContextMenuStrip = this.contextMenuStrip1;
            resources.ApplyResources(this.treeView1, "treeView1");
            this.treeView1.HideSelection = false;
            this.treeView1.LabelEdit = true;
            this.treeView1.Name = "treeView1";
            this.treeView1.BeforeLabelEdit += new System.Windows.Forms.NodeLabelEditEventHandler(this.treeView1_BeforeLabelEdit);
            this.treeView1.AfterLabelEdit += new System.Windows.Forms.NodeLabelEditEventHandler(this.treeView1_AfterLabelEdit);
            // 
            // contextMenuStrip1
            // 
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.renameToolStripMenuItem});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            this.contextMenuStrip1.ShowImageMargin = false;
            this.contextMenuStrip1.ShowItemToolTips = false;
            resources.ApplyResources(this.contextMenuStrip1, "contextMenuStrip1");
            this.contextMenuStrip1.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuStrip1_Opening);
            // 
            // renameToolStripMenuItem
            // 
            this.renameToolStripMenuItem.Name = "renameToolStripMenuItem";
            resources.ApplyResources(this.renameToolStripMenuItem, "renameToolStripMenuItem");
            this.renameToolStripMenuItem.Click += new System.EventHandler(this.renameToolStripMenuItem_Click);
            // 
            // RoomTreeControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.treeView1);
            this.Name = "RoomTreeControl";
            this.contextMenuStrip1.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

    }
}
