/*
 * Lets the user link a node of a window tree, read through the PPlus connection, to a node of a
 * part tree, read through the parts connection. Each link is stored as a row in
 * WindowTreeToPartTree or WindowSetsToPartTree. The constructor builds both trees once and then
 * wires the handlers: selecting a window node looks up its current link, Link replaces it, Unlink
 * removes it, and Jump selects the linked part node. Window sets under a window node load only
 * when that node first expands. Any link change sets m_Updated, and closing the form then runs a
 * PartTreeBuilder rebuild behind a progress form.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Data;
using System.Data.Sql;
using System.Data.SqlClient;
using WeltaRiaEditor;

namespace WeltaRiaEditor.Parts
{
    public class FormPartTreeMapping : Form
    {
        /// <summary>
        /// Holds every part row loaded by LoadPartTree, keyed by its ID, including rows whose
        /// parent was not loaded. It is used to find the node a stored link points at.
        /// </summary>
        private Dictionary<int, TreeNode> m_PartTreeID2TreeNode;
        /// <summary>
        /// The part node linked to the selected window node. It is null when there is no link or
        /// when the linked ID was not loaded.
        /// </summary>
        private TreeNode m_LinkedPartNode;
        /// <summary>
        /// Set by any insert or delete of a link, and tells FormPartTreeMapping_FormClosing to run
        /// the rebuild.
        /// </summary>
        private bool m_Updated;
        /// <summary>
        /// _pplusConnString reads the window Tree and WindowSets tables; _partsConnectionString
        /// serves the part Tree, both link tables and the rebuild.
        /// </summary>
        string _pplusConnString;
        string _partsConnectionString;

        public FormPartTreeMapping(string PPlusConnectionString, string PartsConnectionString)
        {
            InitializeComponent();

            this.m_Updated = false;
            this.m_PartTreeID2TreeNode = new Dictionary<int, TreeNode>();
            this.m_LinkedPartNode = null;
            _pplusConnString = PPlusConnectionString;
            _partsConnectionString = PartsConnectionString;

            // Both trees load before the handlers are attached, so none of these handlers run
            // while the trees are filled.
            LoadWindowTree();
            LoadPartTree();

            this.treeViewWindows.BeforeExpand += new TreeViewCancelEventHandler(treeViewWindows_BeforeExpand);
            this.treeViewWindows.AfterSelect += new TreeViewEventHandler(treeViewWindows_AfterSelect);
            this.treeViewParts.AfterSelect += new TreeViewEventHandler(treeViewParts_AfterSelect);

            this.btnClose.Click += new EventHandler(btnClose_Click);
            this.btnLink.Click += new EventHandler(btnLink_Click);
            this.btnUnlink.Click+=new EventHandler(btnUnlink_Click);
            this.btnJump.Click += new EventHandler(btnJump_Click);
            this.FormClosing += new FormClosingEventHandler(FormPartTreeMapping_FormClosing);
        }

        /// <summary>
        /// Runs whenever the form closes, but does work only after a link changed. The rebuild runs
        /// synchronously on the UI thread. The progress form is shown modeless and owned by this
        /// form, and the two-argument UpdateProgressBar overload receives each tick.
        /// </summary>
        void FormPartTreeMapping_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (this.m_Updated)
            {
                Cursor.Current = Cursors.WaitCursor;

                using (SqlConnection conn = new SqlConnection(this._partsConnectionString))
                {
                    conn.Open();
                    PartTreeBuilder builder = new PartTreeBuilder(conn, null, false);
                    FormProgressBar ProgressBar = new FormProgressBar("Updating tree security...");
                    ProgressBar.Icon = Icon;
                    builder.ProgressTick +=new PartTreeBuilder.ProgressTickHandler(ProgressBar.UpdateProgressBar);
                    ProgressBar.Show(this);
                    builder.RebuildFreeFormSecurityAndToken(false, true);
                    ProgressBar.Close();
                }
                Cursor.Current = Cursors.Default;
            }
        }

        /// <summary>
        /// Does nothing until a window node whose stored link resolved to a loaded part node is
        /// selected, or until a link was just made.
        /// </summary>
        void btnJump_Click(object sender, EventArgs e)
        {
            if (this.m_LinkedPartNode == null)
            {
                return;
            }
            this.treeViewParts.SelectedNode = this.m_LinkedPartNode;
            // EnsureVisible expands the ancestors and scrolls, so a deeply nested linked node
            // comes into view.
            this.m_LinkedPartNode.EnsureVisible();
        }

        void btnUnlink_Click(object sender, EventArgs e)
        {
            TreeNode node = this.treeViewWindows.SelectedNode;
            WindowTreeNode windowNode = null;
            if (node != null)
            {
                windowNode = (WindowTreeNode)node.Tag;
            }
            // An ID below 1 marks the placeholder child that only provides an expand glyph; it has
            // no link to remove.
            if (windowNode == null || windowNode.ID < 1)
            {
                MessageBox.Show("Select a node in the window tree.", this.Text);
                return;
            }

            this.DeleteLink(windowNode);
        }

        /// <summary>
        /// Removes every row for the node's ID, whatever its Type value, from the table that
        /// matches the node's kind, then resets the link display. The table choice keeps a Tree ID
        /// and a WindowSetID with the same number apart.
        /// </summary>
        private void DeleteLink(WindowTreeNode wNode)
        {
            string sql;
            if (wNode.IsWindowSet)
            {
                sql = "DELETE FROM WindowSetsToPartTree WHERE WSID = @ID";
            }
            else
            {
                sql = "DELETE FROM WindowTreeToPartTree WHERE WindowTreeID = @ID";
            }
            using (SqlConnection conn = new SqlConnection(this._partsConnectionString))
            {
                conn.Open();
                using (SqlCommand cmd = new SqlCommand(sql, conn))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@ID", wNode.ID);
                    cmd.ExecuteNonQuery();
                }
            }

            this.lblOldPartNodeValue.Text = "None";
            this.m_LinkedPartNode = null;

            this.m_Updated = true;
        }

        /// <summary>
        /// Needs a real node selected in both trees. The old link is deleted first, so the window
        /// node ends with only the new row. The delete commits on its own connection before the
        /// insert runs, so if the insert throws, the node is left with no link.
        /// </summary>
        void btnLink_Click(object sender, EventArgs e)
        {
            PartTreeNode partNode = null;
            WindowTreeNode windowNode = null;

            TreeNode node = this.treeViewParts.SelectedNode;
            if (node != null)
            {
                partNode = (PartTreeNode)node.Tag;
            }
            node = this.treeViewWindows.SelectedNode;
            if (node != null)
            {
                windowNode = (WindowTreeNode)node.Tag;
            }
            if (windowNode == null || windowNode.ID<1 || partNode == null || partNode.ID<1)
            {
                MessageBox.Show("Select a node in the window tree and a node in the part tree.", this.Text);
                return;
            }

            this.DeleteLink(windowNode);

            string sql;
            if (windowNode.IsWindowSet)
            {
                sql = "INSERT INTO WindowSetsToPartTree (WSID, PartTreeID) VALUES (@WindowID,@PartTreeID)";
            }
            else
            {
                sql="INSERT INTO WindowTreeToPartTree (WindowTreeID, PartTreeID)" +
                    " VALUES (@WindowID,@PartTreeID)";
            }
            using (SqlConnection conn = new SqlConnection(this._partsConnectionString))
            {
                conn.Open();
                using (SqlCommand cmd = new SqlCommand(sql, conn))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@WindowID", windowNode.ID);
                    cmd.Parameters.AddWithValue("@PartTreeID", partNode.ID);
                    cmd.ExecuteNonQuery();
                }
            }

            // lblNewPartNodeValue already holds the selected part node's path, set by
            // treeViewParts_AfterSelect, so it is copied rather than rebuilt.
            this.lblOldPartNodeValue.Text = this.lblNewPartNodeValue.Text;
            this.m_LinkedPartNode = this.treeViewParts.SelectedNode;
            this.m_Updated = true;
        }



        /// <summary>
        /// Setting DialogResult closes the form when it was shown modally, which also raises
        /// FormClosing and so the rebuild.
        /// </summary>
        void btnClose_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.OK;
        }

        void treeViewParts_AfterSelect(object sender, TreeViewEventArgs e)
        {
            this.lblNewPartNodeValue.Text = this.BuildTreePath(e.Node);
        }

        /// <summary>
        /// Recurses to the root first and appends each level on the way back. For example, root
        /// "A", child "B" and grandchild "C" give "A -&gt; B -&gt; C". The root's null parent
        /// returns an empty string, so no leading arrow is added.
        /// </summary>
        string BuildTreePath(TreeNode node)
        {
            if (node == null)
            {
                return String.Empty;
            }

            string s = this.BuildTreePath(node.Parent);
            if (s.Length > 0)
            {
                s += " -> ";
            }
            return s + node.Text;
        }

        /// <summary>
        /// Each selection resets the link display and then reads the stored link; the placeholder
        /// child (ID below 1) stops after the reset. Only rows whose Type is null or 0 are read,
        /// and ExecuteScalar takes the PartTreeID of the first returned row.
        /// </summary>
        void treeViewWindows_AfterSelect(object sender, TreeViewEventArgs e)
        {
            this.lblWindowNodeValue.Text = this.BuildTreePath(e.Node);

            this.lblOldPartNodeValue.Text = "None";
            this.m_LinkedPartNode = null;

            WindowTreeNode wNode = (WindowTreeNode)e.Node.Tag;
            if (wNode.ID < 1)
            {
                return;
            }

            string sql;
            if (wNode.IsWindowSet)
            {
                sql = "SELECT PartTreeID FROM WindowSetsToPartTree WHERE (Type is null OR Type = 0) AND WSID = @ID";
            }
            else
            {
                sql = "SELECT PartTreeID FROM WindowTreeToPartTree WHERE (Type is null OR Type = 0) AND WindowTreeID = @ID";
            }
            using (SqlConnection conn = new SqlConnection(this._partsConnectionString))
            {
                conn.Open();
                using (SqlCommand cmd = new SqlCommand(sql, conn))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@ID", wNode.ID);
                    Object obj = cmd.ExecuteScalar();
                    // No row gives null, and a NULL PartTreeID gives DBNull; both leave the
                    // display at None.
                    if (obj != null && obj != System.DBNull.Value)
                    {
                        TreeNode node;
                        if (this.m_PartTreeID2TreeNode.TryGetValue((int)obj, out node))
                        {
                            this.lblOldPartNodeValue.Text = this.BuildTreePath(node);
                            this.m_LinkedPartNode = node;
                        }
                        else
                        {
                            // The stored ID is not among the part rows that LoadPartTree selected.
                            this.lblOldPartNodeValue.Text = "A tree node that no longer exists";
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Loads the window sets under a window-tree node the first time it expands; window-set
        /// nodes and nodes already loaded are skipped. A lone placeholder child is removed first,
        /// and the sets are appended after any Tree children, ordered by fldOrder.
        /// </summary>
        void treeViewWindows_BeforeExpand(object sender, TreeViewCancelEventArgs e)
        {
            TreeNode node = e.Node;
            WindowTreeNode windowNode = (WindowTreeNode)e.Node.Tag;
            if (!windowNode.LoadedChildWindowSets && !windowNode.IsWindowSet)
            {
                this.treeViewWindows.BeginUpdate();
                if (node.Nodes.Count == 1 && ((WindowTreeNode)node.Nodes[0].Tag).ID < 1)
                {
                    node.Nodes.Clear();
                }
                // The node is marked before the query, so later expands never query again, even
                // when it has no window sets.
                windowNode.LoadedChildWindowSets = true;
                string sql = "SELECT WindowSetID, Name"
                + "\tFROM WindowSets WHERE treeID = @TreeID"
                + " ORDER BY fldOrder";
                using (SqlConnection conn = new SqlConnection(this._pplusConnString))
                {
                    conn.Open();
                    using (SqlCommand cmd = new SqlCommand(sql, conn))
                    {
                        cmd.CommandType = CommandType.Text;
                        cmd.Parameters.AddWithValue("@TreeID", windowNode.ID);
                        using (SqlDataReader dr = cmd.ExecuteReader())
                        {
                            while (dr.Read())
                            {
                                TreeNode n = new TreeNode(dr["Name"].ToString());
                                // Each child is a window set, so this handler skips it and it gets
                                // no expand glyph.
                                windowNode = new WindowTreeNode((int)dr["WindowSetID"], true);
                                n.Tag = windowNode;
                                node.Nodes.Add(n);
                            }
                            dr.Close();
                        }
                    }
                }

                this.treeViewWindows.EndUpdate();
            }
        }


        /// <summary>
        /// Builds the window tree breadth-first from all Tree rows. The read loop only indexes
        /// rows; the second loop attaches nodes level by level, starting at rows whose Parent is 0.
        /// Siblings keep TreeOrder because each child list is filled in read order. A row whose
        /// chain of parents never reaches 0 is never attached.
        /// </summary>
        void LoadWindowTree()
        {
            this.treeViewWindows.BeginUpdate();
            this.treeViewWindows.Nodes.Clear();

            Dictionary<int, List<int>> Parent2Chidren = new Dictionary<int, List<int>>();
            Dictionary<int, int> ID2Parent = new Dictionary<int, int>();
            Dictionary<int, TreeNode> ID2Node = new Dictionary<int, TreeNode>();
            string sql = "SELECT ID, Name, Parent"
                + " FROM Tree ORDER BY TreeOrder";
            List<int> uncheckedChildren = new List<int>();
            using (SqlConnection conn = new SqlConnection(this._pplusConnString))
            {
                conn.Open();
                using (SqlCommand cmd = new SqlCommand(sql, conn))
                {
                    cmd.CommandType = CommandType.Text;
                    
                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            int id = (int)dr["ID"];
                            WindowTreeNode wNode = new WindowTreeNode(id,false);
                            TreeNode node = new TreeNode(dr["Name"].ToString());
                            node.Tag = wNode;
                            // Indexing by ID means a later row with the same ID replaces the
                            // earlier one in ID2Node and ID2Parent.
                            ID2Node[id] = node;
                            int parentID = (int)dr["Parent"];
                            ID2Parent[id] = parentID;
                            if (parentID == 0)
                            {
                                uncheckedChildren.Add(id);
                            }
                            else
                            {
                                List<int> children = null;
                                if (!Parent2Chidren.TryGetValue(parentID, out children))
                                {
                                    children = new List<int>();
                                    Parent2Chidren.Add(parentID, children);
                                }
                                children.Add(id);
                            }
                        }
                        dr.Close();
                    }
                }
            }
            List<int> DoneChildId = new List<int>();

            while (uncheckedChildren.Count > 0)
            {
                List<int> newUnchecked = new List<int>();
                foreach (int treeID in uncheckedChildren)
                {
                    // for each tree that has a node, build the node.

                    TreeNode node = ID2Node[treeID];
                    int parent = ID2Parent[treeID];

                    // Add node to parent.
                    if (parent == 0)
                    {
                        this.treeViewWindows.Nodes.Add(node);
                    }
                    else
                    {
                        // The parent was placed on an earlier level, so the child joins the tree
                        // under it.
                        ID2Node[parent].Nodes.Add(node);
                    }

                    // Iterate through children.
                    List<int> children;
                    bool hasChild = false;
                    if (Parent2Chidren.TryGetValue(treeID, out children))
                    {
                        foreach (int child in children)
                        {
                            // DoneChildId skips IDs already placed and newUnchecked skips IDs
                            // already queued, so an ID listed twice is placed once.
                            if ( !DoneChildId.Contains(child) && !newUnchecked.Contains(child))
                            {
                                newUnchecked.Add(child);
                                hasChild = true;
                            }
                        }
                    }

                    // Without child nodes, add a dummy node so the node can be expanded.
                    if (!hasChild)
                    {
                        TreeNode dummyNode = new TreeNode("");
                        // ID -1 is the value that treeViewWindows_BeforeExpand and both link
                        // buttons treat as the placeholder.
                        dummyNode.Tag = new WindowTreeNode(-1,true);
                        node.Nodes.Add(dummyNode);
                    }

                }
                // The level just placed counts as done before the queued children become the next
                // level.
                DoneChildId.AddRange(uncheckedChildren);
                uncheckedChildren = newUnchecked;
            }

            this.treeViewWindows.EndUpdate();


        } // end of LoadWindowTree


        /// <summary>
        /// Loads the part tree in a read pass and an attach pass. The query keeps rows of Type 3,
        /// 4, 5 or 6, rows referenced by NodeStringNode, and the parents of those referenced rows.
        /// A kept row whose parent was not kept is indexed but never shown. ORDER BY ParentID,
        /// Label leaves each child list sorted by Label.
        /// </summary>
        void LoadPartTree()
        {
            this.treeViewParts.BeginUpdate();
            this.treeViewParts.Nodes.Clear();

            Dictionary<int, List<TreeNode>> ParentID2Children = new Dictionary<int, List<TreeNode>>();

            string sql = "SELECT ID, Label, ParentID"
                + " FROM Tree"
            + " WHERE Type in (" 
            + 3.ToString() + ","
            + 4.ToString() + ","
            + 5.ToString() + ","
            + 6.ToString() 
            + ") OR ID in (Select TreeID From NodeStringNode) OR ID in (select t2.ParentID from Tree t2 where t2.ID in (select TreeID From NodeStringNode)) "
            + "ORDER BY ParentID, Label  ";

            using (SqlConnection conn = new SqlConnection(this._partsConnectionString))
            {
                conn.Open();
                using (SqlCommand cmd = new SqlCommand(sql, conn))
                {
                    cmd.CommandType = CommandType.Text;
                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            PartTreeNode pNode = new PartTreeNode((int)dr["ID"]);
                            TreeNode node = new TreeNode(dr["Label"].ToString());
                            node.Tag = pNode;

                            // Add throws ArgumentException if the query returns an ID twice; the
                            // map is not cleared at the top of this method.
                            this.m_PartTreeID2TreeNode.Add(pNode.ID,node);

                            int parentID = (int)dr["ParentID"];
                            if (parentID == 0)
                            {
                                this.treeViewParts.Nodes.Add(node);
                            }
                            else
                            {
                                List<TreeNode> children = null;
                                if (!ParentID2Children.TryGetValue(parentID, out children))
                                {
                                    children = new List<TreeNode>();
                                    ParentID2Children.Add(parentID, children);
                                }
                                children.Add(node);
                            }
                        }
                        dr.Close();
                    }
                }
            }

            // Children are attached only after all rows are read, since under ORDER BY ParentID a
            // parent can arrive after its children. The map's enumeration order does not matter,
            // because each child list already holds its order.
            foreach (TreeNode node in this.m_PartTreeID2TreeNode.Values)
            {
                PartTreeNode pNode = (PartTreeNode)node.Tag;
                List<TreeNode> children = null;

                if (ParentID2Children.TryGetValue(pNode.ID, out children))
                {
                    foreach (TreeNode h in children)
                    {
                        node.Nodes.Add(h);
                    }
                }
            }

            this.treeViewParts.EndUpdate();

            
        } //end LoadPartTree

        /// <summary>
        /// The Tag of every window tree node. ID is a Tree ID or a WindowSetID depending on
        /// IsWindowSet, and a value below 1 marks the placeholder. LoadedChildWindowSets makes
        /// treeViewWindows_BeforeExpand load sets only once.
        /// </summary>
        class WindowTreeNode
        {
            public bool IsWindowSet;
            public int ID;
            public bool LoadedChildWindowSets;
            public WindowTreeNode(int ID, bool IsWindowSet)
            {
                this.ID = ID;
                this.IsWindowSet = IsWindowSet;
                this.LoadedChildWindowSets = false;
            }
        }

        /// <summary>
        /// The Tag of every part tree node, holding its part Tree ID.
        /// </summary>
        class PartTreeNode
        {
            public int ID;
            public PartTreeNode(int ID)
            {
                this.ID = ID;
            }
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The top of splitContainerTopBottom holds splitContainerLeftRight, with the window tree
        /// on the left and the part tree on the right; the bottom holds the labels and buttons.
        /// Both trees set HideSelection to false, so their selections stay highlighted while a
        /// button has focus.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormPartTreeMapping));
            this.splitContainerLeftRight = new System.Windows.Forms.SplitContainer();
            this.groupBoxWindows = new System.Windows.Forms.GroupBox();
            this.treeViewWindows = new System.Windows.Forms.TreeView();
            this.groupBoxParts = new System.Windows.Forms.GroupBox();
            this.treeViewParts = new System.Windows.Forms.TreeView();
            this.splitContainerTopBottom = new System.Windows.Forms.SplitContainer();
            this.lblNewPartNodeValue = new System.Windows.Forms.Label();
            this.lblOldPartNodeValue = new System.Windows.Forms.Label();
            this.lblWindowNodeValue = new System.Windows.Forms.Label();
            this.btnJump = new System.Windows.Forms.Button();
            this.btnUnlink = new System.Windows.Forms.Button();
            this.btnClose = new System.Windows.Forms.Button();
            this.btnLink = new System.Windows.Forms.Button();
            this.lblNewPartNode = new System.Windows.Forms.Label();
            this.lblExplain2 = new System.Windows.Forms.Label();
            this.lblOldPartNode = new System.Windows.Forms.Label();
            this.lblWindowNode = new System.Windows.Forms.Label();
            this.lblExplain1 = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerLeftRight)).BeginInit();
            this.splitContainerLeftRight.Panel1.SuspendLayout();
            this.splitContainerLeftRight.Panel2.SuspendLayout();
            this.splitContainerLeftRight.SuspendLayout();
            this.groupBoxWindows.SuspendLayout();
            this.groupBoxParts.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerTopBottom)).BeginInit();
            this.splitContainerTopBottom.Panel1.SuspendLayout();
            this.splitContainerTopBottom.Panel2.SuspendLayout();
            this.splitContainerTopBottom.SuspendLayout();
            this.SuspendLayout();
            //
            // splitContainerLeftRight
            //
            resources.ApplyResources(this.splitContainerLeftRight, "splitContainerLeftRight");
            this.splitContainerLeftRight.Name = "splitContainerLeftRight";
            //
            // splitContainerLeftRight.Panel1
            //
            this.splitContainerLeftRight.Panel1.Controls.Add(this.groupBoxWindows);
            //
            // splitContainerLeftRight.Panel2
            //
            this.splitContainerLeftRight.Panel2.Controls.Add(this.groupBoxParts);
            this.splitContainerLeftRight.TabStop = false;
            //
            // groupBoxWindows
            //
            this.groupBoxWindows.Controls.Add(this.treeViewWindows);
            resources.ApplyResources(this.groupBoxWindows, "groupBoxWindows");
            this.groupBoxWindows.Name = "groupBoxWindows";
            this.groupBoxWindows.TabStop = false;
            //
            // treeViewWindows
            //
            resources.ApplyResources(this.treeViewWindows, "treeViewWindows");
            this.treeViewWindows.HideSelection = false;
            this.treeViewWindows.Name = "treeViewWindows";
            //
            // groupBoxParts
            //
            this.groupBoxParts.Controls.Add(this.treeViewParts);
            resources.ApplyResources(this.groupBoxParts, "groupBoxParts");
            this.groupBoxParts.Name = "groupBoxParts";
            this.groupBoxParts.TabStop = false;
            //
            // treeViewParts
            //
            resources.ApplyResources(this.treeViewParts, "treeViewParts");
            this.treeViewParts.HideSelection = false;
            this.treeViewParts.Name = "treeViewParts";
            //
            // splitContainerTopBottom
            //
            resources.ApplyResources(this.splitContainerTopBottom, "splitContainerTopBottom");
            this.splitContainerTopBottom.Name = "splitContainerTopBottom";
            //
            // splitContainerTopBottom.Panel1
            //
            this.splitContainerTopBottom.Panel1.Controls.Add(this.splitContainerLeftRight);
            //
            // splitContainerTopBottom.Panel2
            //
            this.splitContainerTopBottom.Panel2.Controls.Add(this.lblNewPartNodeValue);
            this.splitContainerTopBottom.Panel2.Controls.Add(this.lblOldPartNodeValue);
            this.splitContainerTopBottom.Panel2.Controls.Add(this.lblWindowNodeValue);
            this.splitContainerTopBottom.Panel2.Controls.Add(this.btnJump);
            this.splitContainerTopBottom.Panel2.Controls.Add(this.btnUnlink);
            this.splitContainerTopBottom.Panel2.Controls.Add(this.btnClose);
            this.splitContainerTopBottom.Panel2.Controls.Add(this.btnLink);
            this.splitContainerTopBottom.Panel2.Controls.Add(this.lblNewPartNode);
            this.splitContainerTopBottom.Panel2.Controls.Add(this.lblExplain2);
            this.splitContainerTopBottom.Panel2.Controls.Add(this.lblOldPartNode);
            this.splitContainerTopBottom.Panel2.Controls.Add(this.lblWindowNode);
            this.splitContainerTopBottom.Panel2.Controls.Add(this.lblExplain1);
            this.splitContainerTopBottom.TabStop = false;
            //
            // lblNewPartNodeValue
            //
            resources.ApplyResources(this.lblNewPartNodeValue, "lblNewPartNodeValue");
            this.lblNewPartNodeValue.Name = "lblNewPartNodeValue";
            //
            // lblOldPartNodeValue
            //
            resources.ApplyResources(this.lblOldPartNodeValue, "lblOldPartNodeValue");
            this.lblOldPartNodeValue.Name = "lblOldPartNodeValue";
            //
            // lblWindowNodeValue
            //
            resources.ApplyResources(this.lblWindowNodeValue, "lblWindowNodeValue");
            this.lblWindowNodeValue.Name = "lblWindowNodeValue";
            //
            // btnJump
            //
            resources.ApplyResources(this.btnJump, "btnJump");
            this.btnJump.Name = "btnJump";
            this.btnJump.UseVisualStyleBackColor = true;
            //
            // btnUnlink
            //
            resources.ApplyResources(this.btnUnlink, "btnUnlink");
            this.btnUnlink.Name = "btnUnlink";
            this.btnUnlink.UseVisualStyleBackColor = true;
            //
            // btnClose
            //
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.Name = "btnClose";
            this.btnClose.UseVisualStyleBackColor = true;
            //
            // btnLink
            //
            resources.ApplyResources(this.btnLink, "btnLink");
            this.btnLink.Name = "btnLink";
            this.btnLink.UseVisualStyleBackColor = true;
            //
            // lblNewPartNode
            //
            resources.ApplyResources(this.lblNewPartNode, "lblNewPartNode");
            this.lblNewPartNode.Name = "lblNewPartNode";
            //
            // lblExplain2
            //
            resources.ApplyResources(this.lblExplain2, "lblExplain2");
            this.lblExplain2.Name = "lblExplain2";
            //
            // lblOldPartNode
            //
            resources.ApplyResources(this.lblOldPartNode, "lblOldPartNode");
            this.lblOldPartNode.Name = "lblOldPartNode";
            //
            // lblWindowNode
            //
            resources.ApplyResources(this.lblWindowNode, "lblWindowNode");
            this.lblWindowNode.Name = "lblWindowNode";
            //
            // lblExplain1
            //
            resources.ApplyResources(this.lblExplain1, "lblExplain1");
            this.lblExplain1.Name = "lblExplain1";
            //
            // FormPartTreeMapping
            //
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitContainerTopBottom);
            this.Name = "FormPartTreeMapping";
            this.splitContainerLeftRight.Panel1.ResumeLayout(false);
            this.splitContainerLeftRight.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerLeftRight)).EndInit();
            this.splitContainerLeftRight.ResumeLayout(false);
            this.groupBoxWindows.ResumeLayout(false);
            this.groupBoxParts.ResumeLayout(false);
            this.splitContainerTopBottom.Panel1.ResumeLayout(false);
            this.splitContainerTopBottom.Panel2.ResumeLayout(false);
            this.splitContainerTopBottom.Panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerTopBottom)).EndInit();
            this.splitContainerTopBottom.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion
        private SplitContainer splitContainerLeftRight;
        private SplitContainer splitContainerTopBottom;
        private Label lblExplain1;
        private Button btnClose;
        private Button btnLink;
        private Label lblNewPartNode;
        private Label lblExplain2;
        private Label lblOldPartNode;
        private GroupBox groupBoxWindows;
        private TreeView treeViewWindows;
        private GroupBox groupBoxParts;
        private TreeView treeViewParts;
        private Label lblWindowNode;
        private Label lblWindowNodeValue;
        private Button btnJump;
        private Button btnUnlink;
        private Label lblNewPartNodeValue;
        private Label lblOldPartNodeValue;

    } // end of FormPartTreeMapping
} // end of WeltaRiaEditor
