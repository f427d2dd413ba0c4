/*
 * Edits a part hierarchy of brands, catalogs, products, style/shapes and free-form node strings,
 * held in memory as BrandEditNode objects and shown in a TreeView whose node Tags point back to
 * them. The constructor opens one SqlConnection that is kept for the form's lifetime, loads every
 * level into per-level lists and ID maps, links children to parents, and builds the tree.
 * Selecting a node copies the form fields into the node that is being left (BeforeSelect) and then
 * shows the new node (AfterSelect), so edits live only in memory until Accept. Accept writes every
 * new or dirty node level by level, rewrites its product-group rows, and then rebuilds free-form
 * security and tokens. Product-group checks flow down the tree: each node's allowed groups come
 * from its parent, and inheriting children copy the parent's checked groups.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Windows.Forms;
using System.Drawing;

namespace WeltaRiaEditor.Parts
{
    public partial class PartBrandEditForm : Form
    {
        /// <summary>
        /// Shared by every load and save in the form; opened in the constructor and closed in
        /// FormClosing. Each SqlDataReader on it must be closed before the next command runs.
        /// </summary>
        private SqlConnection m_PartConn;
        /// <summary>
        /// One list per level holds every node, whether loaded or created, including nodes whose
        /// parent was not found. SaveRecords walks these lists rather than the tree.
        /// </summary>
        private List<BrandEditNode> m_Brands;
        private List<BrandEditNode> m_Catalogs;
        private List<BrandEditNode> m_Products;
        private List<BrandEditNode> m_StyleShapes;
        private List<BrandEditNode> m_StringNodes;
        /// <summary>
        /// ID-to-node maps for each level, filled while loading so that rows of the next level can
        /// find their parent by ID.
        /// </summary>
        private Dictionary<int, BrandEditNode> m_BrandIDMap;
        private Dictionary<int, BrandEditNode> m_CatalogIDMap;
        private Dictionary<int, BrandEditNode> m_ProductIDMap;
        private Dictionary<int, BrandEditNode> m_StyleShapeIDMap;
        /// <summary>
        /// String nodes keyed by NodeStringNodeID; a string node can only find a string-node parent
        /// that was read before it.
        /// </summary>
        private Dictionary<int, BrandEditNode> m_NodeStringIDMap;
        /// <summary>
        /// Every group that is not deleted, read from the PPE database, keyed by group ID; the list
        /// view items and the brands' allowed checkboxes are built from it.
        /// </summary>
        private Dictionary<int, string> m_AvailableProductGroups;
        private string m_PPEConnectionString;
        /// <summary>
        /// Set by the ItemCheck handler when the user changes a group check; GetSelectedChanges
        /// reads it, rebuilds the node's groups, and clears it.
        /// </summary>
        private bool m_ProductFilteringCheckBoxChange;
        /// <summary>
        /// Written as BrandID on every ProductGroupsToPartTree row this form reads, deletes or
        /// inserts.
        /// </summary>
        private int m_DatabaseBrandID;
        /// <summary>
        /// True while DisplaySelectedNode sets check states in code, so the ItemCheck handler lets
        /// those changes through instead of reverting them.
        /// </summary>
        private bool m_CheckBoxChangeOnDisplay;

        /// <summary>
        /// The part tree connection stays open until the form closes; PPEConnection is only used to
        /// read the product group list.
        /// </summary>
        public PartBrandEditForm(string PartConnectionStr, string PPEConnection, int DatabaseBrandID,
            bool UseProductGroupDates)
        {
            // Only events that InitializeComponent does not hook up are wired below.
            InitializeComponent();

            treeView1.AfterSelect += new TreeViewEventHandler(treeView1_AfterSelect);
            treeView1.BeforeSelect += new TreeViewCancelEventHandler(treeView1_BeforeSelect);
            btnCreateChild.Click += new EventHandler(btnCreateChild_Click);
            btnNewBrand.Click += new EventHandler(btnNewBrand_Click);
            btnAccept.Click += new EventHandler(btnAccept_Click);

            // The PPE string has to be stored before GetAvailableProductGroups, which opens its
            // own connection from it.
            m_PPEConnectionString = PPEConnection;
            m_ProductFilteringCheckBoxChange = false;
            m_DatabaseBrandID = DatabaseBrandID;
            m_CheckBoxChangeOnDisplay = false;
            m_PartConn = new SqlConnection(PartConnectionStr);
            m_PartConn.Open();

            // Groups are loaded before LoadRecords because brands receive m_AvailableProductGroups
            // as their allowed checkboxes while loading, and the list items have to exist before
            // any node is shown.
            m_AvailableProductGroups = GetAvailableProductGroups();
            SetProductGroupsCheckBox(m_AvailableProductGroups);

            // Without product group dates the filtering panel is hidden and the button panels are
            // docked to the top, with the Accept/Cancel panel brought to the front so it takes the
            // place of the hidden panel.
            if (!UseProductGroupDates)
            {
                plProductFiltering.Visible = false;
                pnlBottomButtons.Dock = DockStyle.Top;
                pnlCreateButtons.Dock = DockStyle.Top;
                pnlBottomButtons.BringToFront();
            }

            // Tokens are loaded before the tree because DisplaySelectedNode selects the combo item
            // whose ID matches the node's TokenID.
            LoadTokens();
            LoadRecords();
            BuildTree();

            // Selecting the first root raises AfterSelect, which fills the right-hand panel for
            // it.
            if (treeView1.Nodes.Count > 0)
            {
                treeView1.SelectedNode = treeView1.Nodes[0];
            }
        }

        #region Methods

        /// <summary>
        /// Saves parent lists before child lists so that a new parent gets its database ID and
        /// passes it to its children's ParentID before those children are inserted. The
        /// non-short-circuit |= makes sure every node is saved; the result is true if any node
        /// reported Dirty.
        /// </summary>
        private bool SaveRecords()
        {
            bool update = false;

            foreach (BrandEditNode node in m_Brands)
            {
                update |= SaveRecord(node);
            }

            foreach (BrandEditNode node in m_Catalogs)
            {
                update |= SaveRecord(node);
            }

            foreach (BrandEditNode node in m_Products)
            {
                update |= SaveRecord(node);
            }

            foreach (BrandEditNode node in m_StyleShapes)
            {
                update |= SaveRecord(node);
            }

            // String nodes come last because their parents can be on any level; a string node
            // created under another string node is appended after it, so the parent is saved
            // first.
            foreach (BrandEditNode node in m_StringNodes)
            {
                update |= SaveRecord(node);
            }

            return update;
        }

        /// <summary>
        /// Saves a node to the PartTree database
        /// </summary>
        /// <returns>true if changes were saved</returns>
        /// <param name="node">edit node</param>
        private bool SaveRecord(BrandEditNode node)
        {
            // String nodes live in their own table with a separate column per parent level, so
            // they take a different path.
            if ((int)node.Level == (int)NodeLevel.NodeString)
            {
                return SaveNodeStringRecord(node);
            }

            // Text values are passed through the SQLHelper before being bound as parameters; empty
            // optional text becomes the literal "NULL", which GetStringSQLParamValue later turns
            // into DBNull.
            string name = ZALDETIA.CommonLibrary.SQLHelper.MakeSQLStatementSafeQuotesAllowed(node.Name);
            string qstName = (!string.IsNullOrEmpty(node.QuestionName)) ? ZALDETIA.CommonLibrary.SQLHelper.MakeSQLStatementSafeQuotesAllowed(node.QuestionName) : "NULL";
            string picName = (!string.IsNullOrEmpty(node.Image)) ? ZALDETIA.CommonLibrary.SQLHelper.MakeSQLStatementSafeQuotesAllowed(node.Image) : "NULL";
            string tooltipName = (!string.IsNullOrEmpty(node.ImageTooltip)) ? ZALDETIA.CommonLibrary.SQLHelper.MakeSQLStatementSafeQuotesAllowed(node.ImageTooltip) : "NULL";
            // A new node is inserted even if it was never edited; an existing node is updated only
            // when Dirty.
            if (node.IsNew)
            {
                int id = -1;
                string statement = string.Empty;
                string baseStatment = string.Empty;
                // {0} is the table, {1} the ID columns, {2} the name column, and {3} a literal
                // parent ID placed before @ID in the values list. Example: a catalog with ParentID
                // 7 gives "INSERT INTO Catalogs (BrandID, ID, CatalogName, ...) VALUES (7, @ID,
                // @Name, ...)".
                baseStatment = "INSERT INTO {0} ({1}, {2}, Status, AvailableForPartsOnlyDealer, TokenID, QuestionName, ImageLocation, ImageToolTip, InheritParentGroups )";
                baseStatment += " VALUES ({3}@ID, @Name, @Status, @AvailableForPartsOnlyDealer, @TokenID, @QuestionName, @ImageLocation, @ImageToolTip, @InheritParentGroups)";
                switch (node.Level)
                {
                    case NodeLevel.Brand:
                        // The new ID is one more than the value Part.GetMaxID returns for the
                        // table; a brand has no parent column, so {3} is empty.
                        id = Part.GetMaxID(m_PartConn, null, "Brands") + 1;
                        statement = string.Format(baseStatment, "Brands", "ID", "BrandName", "");
                        break;

                    case NodeLevel.Catalog:
                        id = Part.GetMaxID(m_PartConn, null, "Catalogs") + 1;
                        statement = string.Format(baseStatment, "Catalogs", "BrandID, ID", "CatalogName", node.ParentID.ToString() + ", ");
                        break;

                    case NodeLevel.Product:
                        id = Part.GetMaxID(m_PartConn, null, "Products") + 1;
                        statement = string.Format(baseStatment, "Products", "CatalogID, ID", "ProductName", node.ParentID.ToString() + ", ");
                        break;

                    case NodeLevel.StyleShape:
                        id = Part.GetMaxID(m_PartConn, null, "StylesShapes") + 1;
                        statement = string.Format(baseStatment, "StylesShapes", "ProductID, ID", "StyleShapeName", node.ParentID.ToString() + ", ");
                        break;

                    default:
                        break;
                }

                using (SqlCommand cmd = new SqlCommand(statement, m_PartConn))
                {
                    cmd.Parameters.AddWithValue("@ID", id);
                    cmd.Parameters.AddWithValue("@Name", name);
                    // New rows always start with Status 1 and AvailableForPartsOnlyDealer 0,
                    // whatever the node holds.
                    cmd.Parameters.AddWithValue("@Status", 1);
                    cmd.Parameters.AddWithValue("@AvailableForPartsOnlyDealer", 0);
                    // TokenSQLVal gives "NULL" for TokenID -1, which becomes DBNull; any other
                    // token is bound as its digit string.
                    cmd.Parameters.AddWithValue("@TokenID", GetStringSQLParamValue(node.TokenSQLVal));
                    cmd.Parameters.AddWithValue("@QuestionName", GetStringSQLParamValue(qstName));
                    cmd.Parameters.AddWithValue("@ImageLocation", GetStringSQLParamValue(picName));
                    cmd.Parameters.AddWithValue("@ImageToolTip", GetStringSQLParamValue(tooltipName));
                    cmd.Parameters.AddWithValue("@InheritParentGroups", node.InheritParentProductFilteringGroup);
                    cmd.ExecuteNonQuery();
                }

                // The ID has to be set before SaveProductGroupsToPartTree, which keys its rows on
                // node.ID.
                node.ID = id;
                SaveProductGroupsToPartTree(node);

                // Children created under an unsaved parent still carry its placeholder ID; they
                // are given the real one here before their own lists are saved.
                foreach (BrandEditNode child in node.Children)
                {
                    child.ParentID = id;
                }
            }
            else if (node.Dirty)
            {
                // {0} and {1} are the table and name column filled in by the switch below; the ID
                // is an int, so adding it before string.Format puts no braces into the format
                // string.
                string statement = "UPDATE {0} SET {1} = @Name, TokenID = @TokenID, QuestionName = @QuestionName, ImageLocation = @ImageLocation, ImageToolTip = @ImageToolTip, InheritParentGroups = @InheritParentGroups";
                statement += " WHERE ID = " + node.ID.ToString();
                switch (node.Level)
                {
                    case NodeLevel.Brand:
                        statement = string.Format(statement, "Brands", "BrandName");
                        break;

                    case NodeLevel.Catalog:
                        statement = string.Format(statement, "Catalogs", "CatalogName");
                        break;

                    case NodeLevel.Product:
                        statement = string.Format(statement, "Products", "ProductName");
                        break;

                    case NodeLevel.StyleShape:
                        statement = string.Format(statement, "StylesShapes", "StyleShapeName");
                        break;
                }

                using (SqlCommand cmd = new SqlCommand(statement, m_PartConn))
                {
                    cmd.Parameters.AddWithValue("@Name", name);
                    cmd.Parameters.AddWithValue("@TokenID", GetStringSQLParamValue(node.TokenSQLVal));
                    cmd.Parameters.AddWithValue("@QuestionName", GetStringSQLParamValue(qstName));
                    cmd.Parameters.AddWithValue("@ImageLocation", GetStringSQLParamValue(picName));
                    cmd.Parameters.AddWithValue("@ImageToolTip", GetStringSQLParamValue(tooltipName));
                    cmd.Parameters.AddWithValue("@InheritParentGroups", node.InheritParentProductFilteringGroup);
                    cmd.ExecuteNonQuery();
                }

                // Product group rows are rewritten after the row itself.
                SaveProductGroupsToPartTree(node);

                // update the tree record name change
                PartTreeBuilder treeBuilder = new PartTreeBuilder(m_PartConn, null, false);
                // Refreshes the tree record for the node's level; any level not listed falls
                // through to the style/shape sync.
                switch (node.Level)
                {
                    case NodeLevel.Brand:
                        treeBuilder.SyncBrandTreeRecord(node.ID);
                        break;

                    case NodeLevel.Catalog:
                        treeBuilder.SyncCatalogTreeRecord(node.ID);
                        break;

                    case NodeLevel.Product:
                        treeBuilder.SyncProductTreeRecord(node.ID);
                        break;

                    default:
                    case NodeLevel.StyleShape:
                        treeBuilder.SyncStyleShapeTreeRecord(node.ID);
                        break;
                }
            }

            // Reports the node's Dirty flag, not whether a statement ran, and the flag is not
            // cleared here.
            return node.Dirty;
        }

        /// <summary>
        /// Saves a node string to the database
        /// </summary>
        /// <returns>true if changes were saved</returns>
        /// <param name="node">edit node</param>
        private bool SaveNodeStringRecord(BrandEditNode node)
        {
            // A string node that is neither new nor dirty leaves the statement empty and skips the
            // write, though its product groups are still rewritten below.
            string statement = string.Empty;
            if (node.IsNew)
            {
                statement = "INSERT INTO NodeStringNode (NodeStringBrandID, NodeStringCatalogID, NodeStringProductID, ";
                statement += "NodeStringStyleShapeID, NodeStringParentID, NodeStringName, ImageLocation, ImageToolTip, QuestionName, InheritParentGroups) ";
                statement += "VALUES (@NodeStringBrandID, @NodeStringCatalogID, @NodeStringProductID, @NodeStringStyleShapeID, ";
                statement += "@NodeStringParentID, @NodeStringName, @ImageLocation, @ImageToolTip, @QuestionName, @InheritParentGroups)";
            }
            else if (node.Dirty)
            {
                statement = "UPDATE NodeStringNode SET NodeStringBrandID = @NodeStringBrandID, NodeStringCatalogID = @NodeStringCatalogID, ";
                statement += "NodeStringProductID = @NodeStringProductID, NodeStringStyleShapeID = @NodeStringStyleShapeID, ";
                statement += "NodeStringParentID = @NodeStringParentID, NodeStringName = @NodeStringName, ImageLocation = @ImageLocation, ";
                statement += "ImageToolTip = @ImageToolTip, QuestionName = @QuestionName, InheritParentGroups = @InheritParentGroups  ";
                statement += "WHERE NodeStringNodeID = " + node.ID.ToString();
            }

            if (!string.IsNullOrEmpty(statement))
            {
                // Unlike SaveRecord, empty optional text is bound straight as DBNull here rather
                // than going through the "NULL" literal.
                string name = ZALDETIA.CommonLibrary.SQLHelper.MakeSQLStatementSafeQuotesAllowed(node.Name);
                object questionName = (string.IsNullOrEmpty(node.QuestionName)) ? (object)DBNull.Value : ZALDETIA.CommonLibrary.SQLHelper.MakeSQLStatementSafeQuotesAllowed(node.QuestionName);
                object picName = (string.IsNullOrEmpty(node.Image)) ? (object)DBNull.Value : ZALDETIA.CommonLibrary.SQLHelper.MakeSQLStatementSafeQuotesAllowed(node.Image);
                object tooltipName = (string.IsNullOrEmpty(node.ImageTooltip)) ? (object)DBNull.Value : ZALDETIA.CommonLibrary.SQLHelper.MakeSQLStatementSafeQuotesAllowed(node.ImageTooltip);
                // Only the column that matches ParentLevel gets the parent ID; the other four are
                // DBNull. Example: ParentLevel Product with ParentID 12 sets NodeStringProductID
                // 12, and the brand, catalog, style/shape and string-node parent columns become
                // NULL. A root string node with ParentLevel NotSet has all five NULL.
                object val = node.ParentID;
                using (SqlCommand cmd = new SqlCommand(statement, m_PartConn))
                {
                    cmd.Parameters.AddWithValue("@NodeStringBrandID", (node.ParentLevel == NodeLevel.Brand) ? val : (object)DBNull.Value);
                    cmd.Parameters.AddWithValue("@NodeStringCatalogID", (node.ParentLevel == NodeLevel.Catalog) ? val : (object)DBNull.Value);
                    cmd.Parameters.AddWithValue("@NodeStringProductID", (node.ParentLevel == NodeLevel.Product) ? val : (object)DBNull.Value);
                    cmd.Parameters.AddWithValue("@NodeStringStyleShapeID", (node.ParentLevel == NodeLevel.StyleShape) ? val : (object)DBNull.Value);
                    cmd.Parameters.AddWithValue("@NodeStringParentID", (node.ParentLevel == NodeLevel.NodeString) ? val : (object)DBNull.Value);
                    cmd.Parameters.AddWithValue("@NodeStringName", name);
                    cmd.Parameters.AddWithValue("@ImageLocation", picName);
                    cmd.Parameters.AddWithValue("@ImageToolTip", tooltipName);
                    cmd.Parameters.AddWithValue("@QuestionName", questionName);
                    cmd.Parameters.AddWithValue("@InheritParentGroups", node.InheritParentProductFilteringGroup);
                    cmd.ExecuteNonQuery();
                }
            }

            // if new string node then udpate the children with the new ID
            if (node.IsNew)
            {
                // The INSERT does not return the identity, so the new node takes the highest
                // NodeStringNodeID in the table as its ID.
                int newID = GetMaxNodeStringNodeID();
                node.ID = newID;
                foreach (BrandEditNode child in node.Children)
                {
                    child.ParentID = newID;
                }
            }

            // Runs for every string node, so its group rows are deleted and rewritten even when
            // nothing changed.
            SaveProductGroupsToPartTree(node);

            return node.Dirty;
        }

        /// <summary>
        /// Returns 0 when the table is empty, since MAX over no rows is NULL.
        /// </summary>
        private int GetMaxNodeStringNodeID()
        {
            int maxID = 0;
            using (SqlCommand cmd = new SqlCommand("SELECT MAX(NodeStringNodeID) FROM NodeStringNode", m_PartConn))
            {
                object o = cmd.ExecuteScalar();
                if (o != null && o != DBNull.Value)
                {
                    maxID = Convert.ToInt32(o);
                }
            }

            return maxID;
        }

        /// <summary>
        /// Handle changes from the textboxes and comboxes being changed
        /// </summary>
        private void GetSelectedChanges()
        {
            // Copies the panel's values into the selected node and sets Dirty for each field that
            // differs. It must run before the selection moves (BeforeSelect) and before saving
            // (Accept), because edits are not written to the node as they are typed.
            TreeNode treeNode = treeView1.SelectedNode;
            if (treeNode != null)
            {
                BrandEditNode node = (BrandEditNode)treeNode.Tag;

                string sName = txtName.Text.Trim();
                // A blank name is ignored, and a name that clashes with a sibling is left
                // unapplied without a message, so the node keeps its old name.
                if (sName.Length > 0)
                {
                    if (sName != node.Name)
                    {
                        if (!DuplicateNameCheck(sName, treeNode))
                        {
                            node.Name = sName;
                            // String nodes show a " (Free Form)" suffix in the tree, and
                            // DuplicateNameCheck compares against that tree text.
                            treeNode.Text = (node.Level == NodeLevel.NodeString) ? sName + " (Free Form)" : sName;
                            node.Dirty = true;
                        }
                    }
                }

                // No selection or the blank first item both give -1, which means no token.
                TokenNode token = (TokenNode)cboToken.SelectedItem;
                int tokenID = -1;
                if (token != null)
                {
                    tokenID = token.ID;
                }

                if (tokenID != node.TokenID)
                {
                    node.TokenID = tokenID;
                    node.Dirty = true;
                }

                string sQstName = txtQuestionName.Text.Trim();
                string sPicName = txtImage.Text.Trim();
                string sTooltipName = txtImageTooltip.Text.Trim();
                if (node.QuestionName != sQstName)
                {
                    node.QuestionName = sQstName;
                    node.Dirty = true;
                }

                if (node.Image != sPicName)
                {
                    node.Image = sPicName;
                    node.Dirty = true;
                }

                if (node.ImageTooltip != sTooltipName)
                {
                    node.ImageTooltip = sTooltipName;
                    node.Dirty = true;
                }

                // ItemCheck fires before a check takes effect, but this runs later, so
                // CheckedItems already holds the final checks; the groups are rebuilt from them
                // and copied down to inheriting children.
                if (m_ProductFilteringCheckBoxChange)
                {
                    m_ProductFilteringCheckBoxChange = false;
                    node.ProductFilteringGroups = new Dictionary<int, string>();

                    foreach (ListViewItem item in lvProductGroupFiltering.CheckedItems)
                    {
                        node.ProductFilteringGroups.Add((int)item.Tag, item.Text);
                    }
                    node.Dirty = true;
                    RecursiveUpdateChildProductFilteringGroup(treeNode);
                }

                if (node.InheritParentProductFilteringGroup != cbxInheritParent.Checked)
                {
                    node.InheritParentProductFilteringGroup = cbxInheritParent.Checked;
                    node.Dirty = true;
                }

                // Recomputes which groups each node in the branch may check and drops checked
                // groups that the parent no longer allows.
                RecursiveUpdateCheckBoxList(treeNode);
            }
        }

        /// <summary>
        /// Checks the new name against other names that are already in the list box.
        /// </summary>
        /// <returns>true if the name is a duplicate</returns>
        private bool DuplicateNameCheck(string sNewName, TreeNode editedNode)
        {
            // Siblings are the root nodes for a root and the parent's children otherwise; the
            // comparison is case-insensitive on tree text. Example: with a sibling "Seats", the
            // new name "seats" counts as a duplicate.
            TreeNodeCollection siblingNodes = treeView1.Nodes;
            if (editedNode.Parent != null)
            {
                siblingNodes = editedNode.Parent.Nodes;
            }

            foreach (TreeNode node in siblingNodes)
            {
                if ((object)node != (object)editedNode)
                {
                    if (node.Text.Equals(sNewName, StringComparison.OrdinalIgnoreCase))
                    {
                        return true;
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// Display the selected node's values on the form.
        /// </summary>
        private void DisplaySelectedNode()
        {
            // Clears the panel first so nothing from the previous node is left over when the
            // selection is null.
            lblLevelValue.Text = string.Empty;
            lblParentValue.Text = string.Empty;
            chkActive.Checked = false;
            chkAvail.Checked = false;
            cboToken.SelectedItem = null;
            txtName.Text = string.Empty;
            btnCreateChild.Enabled = false;

            TreeNode treeNode = treeView1.SelectedNode;
            if (treeNode != null)
            {
                BrandEditNode node = (BrandEditNode)treeNode.Tag;

                // Style/shapes and string nodes cannot get a typed child, and the token combo is
                // disabled for string nodes.
                btnCreateChild.Enabled = ((int)node.Level != (int)NodeLevel.StyleShape) && ((int)node.Level != (int)NodeLevel.NodeString);
                cboToken.Enabled = ((int)node.Level != (int)NodeLevel.NodeString);
                if (node.Level == NodeLevel.StyleShape)
                {
                    lblLevelValue.Text = "Style/Shape";
                }
                else
                {
                    lblLevelValue.Text = node.Level.ToString();
                }

                if (treeNode.Parent != null)
                {
                    lblParentValue.Text = treeNode.Parent.Text;
                }

                txtName.Text = node.Name;
                // The check box shows the inverse of Status.
                chkActive.Checked = !node.Status;   // status true is available.
                chkAvail.Checked = node.AvailPOD;

                foreach (TokenNode token in cboToken.Items)
                {
                    if (token.ID == node.TokenID)
                    {
                        cboToken.SelectedItem = token;
                        break;
                    }
                }

                txtImage.Text = node.Image;
                txtImageTooltip.Text = node.ImageTooltip;
                txtQuestionName.Text = node.QuestionName;
                SetCreateChildButtonDisplayName(node);

                // m_CheckBoxChangeOnDisplay is set while checks are set in code so ItemCheck keeps
                // them; m_ProductFilteringCheckBoxChange is then cleared so showing a node does
                // not count as an edit. Groups the parent does not allow (missing from
                // ProductFilteringCheckBoxes) are drawn in gray.
                if (node.ProductFilteringGroups != null && node.ProductFilteringGroups.Count > 0)
                {
                    for (int i = 0; i < lvProductGroupFiltering.Items.Count; i++)
                    {
                        m_CheckBoxChangeOnDisplay = true;
                        ListViewItem item = lvProductGroupFiltering.Items[i];
                        if (node.ProductFilteringGroups.ContainsKey((int)item.Tag))
                        {
                            lvProductGroupFiltering.Items[i].Checked = true;
                        }
                        else
                        {
                            lvProductGroupFiltering.Items[i].Checked = false;
                        }
                        if (node.ProductFilteringCheckBoxes.ContainsKey((int)item.Tag))
                        {
                            lvProductGroupFiltering.Items[i].ForeColor = Color.FromKnownColor(KnownColor.WindowText);
                        }
                        else
                        {
                            lvProductGroupFiltering.Items[i].ForeColor = Color.Gray;
                        }
                    }

                    m_ProductFilteringCheckBoxChange = false;
                    m_CheckBoxChangeOnDisplay = false;
                }
                else
                {
                    // With no checked groups, every item is unchecked, but the allowed/gray
                    // coloring is still applied.
                    m_CheckBoxChangeOnDisplay = true;
                    for (int i = 0; i < lvProductGroupFiltering.Items.Count; i++)
                    {
                        lvProductGroupFiltering.Items[i].Checked = false;
                        if (node.ProductFilteringCheckBoxes.ContainsKey((int)lvProductGroupFiltering.Items[i].Tag))
                        {
                            lvProductGroupFiltering.Items[i].ForeColor = Color.FromKnownColor(KnownColor.WindowText);
                        }
                        else
                        {
                            lvProductGroupFiltering.Items[i].ForeColor = Color.Gray;
                        }
                    }

                    m_ProductFilteringCheckBoxChange = false;
                    m_CheckBoxChangeOnDisplay = false;
                }

                // Setting Checked to a different value raises cbxInheritParent_CheckedChanged for
                // the node being shown.
                cbxInheritParent.Checked = node.InheritParentProductFilteringGroup;

                // A brand has no parent to inherit from, so the box is disabled at that level.
                if (node.Level == NodeLevel.Brand)
                {
                    cbxInheritParent.Enabled = false;
                }
                else
                {
                    cbxInheritParent.Enabled = true;
                }
            }
        }

        /// <summary>
        /// Rebuilds the tree from the appropriate collections
        /// </summary>
        private void BuildTree()
        {
            // Brands are the roots; a string node whose parent was not resolved has ParentID 0 and
            // also becomes a root. Nodes on other levels without a parent are not shown.
            treeView1.BeginUpdate();
            treeView1.Nodes.Clear();

            foreach (BrandEditNode brand in m_Brands)
            {
                treeView1.Nodes.Add(BuildTree(brand));
            }

            foreach (BrandEditNode node in m_StringNodes)
            {
                if (node.ParentID == 0)
                {
                    treeView1.Nodes.Add(BuildTree(node));
                }
            }

            treeView1.EndUpdate();
        }

        /// <summary>
        /// Build the part of the tree for the edit node specified
        /// </summary>
        /// <param name="beNode">edit node for the root of the branch</param>
        /// <returns>tree node for the root of the branch</returns>
        private TreeNode BuildTree(BrandEditNode beNode)
        {
            // Builds the branch depth-first from the Children lists; the Tag is what every handler
            // casts back to BrandEditNode.
            TreeNode treeNode = new TreeNode((beNode.Level == NodeLevel.NodeString) ? beNode.Name + " (Free Form)" : beNode.Name);
            treeNode.Tag = beNode;
            foreach (BrandEditNode child in beNode.Children)
            {
                treeNode.Nodes.Add(BuildTree(child));
            }

            return treeNode;
        }

        /// <summary>
        /// Loads the tokens combo box with data from the database.
        /// </summary>
        private void LoadTokens()
        {
            cboToken.BeginUpdate();
            cboToken.Items.Clear();
            // Item with ID -1 and empty text stands for no token, matching the default TokenID of
            // BrandEditNode.
            cboToken.Items.Add(new TokenNode(-1, ""));
            string query = "SELECT ID, Name FROM TokenNodes";
            SqlCommand cmd = new SqlCommand(query, m_PartConn);
            SqlDataReader reader = cmd.ExecuteReader();
            while (reader.Read())
            {
                TokenNode token = new TokenNode((int)reader["ID"], (string)reader["Name"]);
                cboToken.Items.Add(token);
            }
            // The reader has to be closed before the connection can run another command.
            reader.Close();
            cboToken.EndUpdate();
        }

        /// <summary>
        /// Loads and sorts the records by name
        /// </summary>
        private void LoadRecords()
        {
            // Each level's query aliases its name column to Name and its foreign key to ParentID,
            // so ReadNode reads the same columns on every level.
            string query = "SELECT BrandName as Name, * FROM Brands ORDER BY Name";
            SqlCommand cmd = new SqlCommand(query, m_PartConn);
            SqlDataReader reader = cmd.ExecuteReader();

            m_Brands = new List<BrandEditNode>();
            m_BrandIDMap = new Dictionary<int, BrandEditNode>();
            while (reader.Read())
            {
                BrandEditNode node = ReadNode(reader, NodeLevel.Brand);
                m_Brands.Add(node);
                m_BrandIDMap.Add(node.ID, node);
            }

            // Product groups are read in a second pass because GetProductGroupsToPartTree runs its
            // own reader on the same connection, which can only start once this reader is closed.
            reader.Close();

            //after all nodes are in
            foreach (BrandEditNode node in m_Brands)
            {
                GetProductGroupsToPartTree(node);
                // Brands are given the shared available-groups dictionary itself;
                // RecursiveUpdateCheckBoxList later replaces it with a copy. Other levels keep
                // empty allowed lists until that method runs.
                node.ProductFilteringCheckBoxes = m_AvailableProductGroups;
            }

            // Sorting by ParentID and then Name puts each parent's children in name order as they
            // are appended.
            query = "SELECT CatalogName as Name, BrandID as ParentID, * FROM Catalogs ORDER BY ParentID, Name";
            cmd.CommandText = query;
            reader = cmd.ExecuteReader();

            m_Catalogs = new List<BrandEditNode>();
            m_CatalogIDMap = new Dictionary<int, BrandEditNode>();
            while (reader.Read())
            {
                BrandEditNode node = ReadNode(reader, NodeLevel.Catalog);
                m_Catalogs.Add(node);
                m_CatalogIDMap.Add(node.ID, node);
                BrandEditNode parent;
                // A catalog whose brand is missing stays in m_Catalogs, and so is still saved, but
                // is attached to no parent.
                m_BrandIDMap.TryGetValue(node.ParentID, out parent);
                if (parent != null)
                {
                    parent.Children.Add(node);
                }
            }

            reader.Close();

            //after all nodes are in
            foreach (BrandEditNode node in m_Catalogs)
            {
                GetProductGroupsToPartTree(node);
            }

            query = "SELECT ProductName as Name, CatalogID as ParentID, * FROM Products ORDER BY ParentID, Name";
            cmd.CommandText = query;
            reader = cmd.ExecuteReader();

            m_Products = new List<BrandEditNode>();
            m_ProductIDMap = new Dictionary<int, BrandEditNode>();
            while (reader.Read())
            {
                BrandEditNode node = ReadNode(reader, NodeLevel.Product);
                m_Products.Add(node);
                m_ProductIDMap.Add(node.ID, node);
                BrandEditNode parent;
                m_CatalogIDMap.TryGetValue(node.ParentID, out parent);
                if (parent != null)
                {
                    parent.Children.Add(node);
                }
            }

            reader.Close();

            //after all nodes are in
            foreach (BrandEditNode node in m_Products)
            {
                GetProductGroupsToPartTree(node);
            }

            query = "SELECT StyleShapeName as Name, ProductID as ParentID, * FROM StylesShapes ORDER BY ParentID, Name";
            cmd.CommandText = query;
            reader = cmd.ExecuteReader();

            m_StyleShapes = new List<BrandEditNode>();
            m_StyleShapeIDMap = new Dictionary<int, BrandEditNode>();
            while (reader.Read())
            {
                BrandEditNode node = ReadNode(reader, NodeLevel.StyleShape);
                m_StyleShapes.Add(node);
                m_StyleShapeIDMap.Add(node.ID, node);
                BrandEditNode parent;
                m_ProductIDMap.TryGetValue(node.ParentID, out parent);
                if (parent != null)
                {
                    parent.Children.Add(node);
                }
            }

            reader.Close();

            //after all nodes are in
            foreach (BrandEditNode node in m_StyleShapes)
            {
                GetProductGroupsToPartTree(node);
            }

            // Must run after all four typed levels, because string nodes look up parents in their
            // ID maps.
            LoadNodeStringRecords();
            foreach (BrandEditNode node in m_StringNodes)
            {
                GetProductGroupsToPartTree(node);
            }
        }

        /// <summary>
        /// Loads any records in the NodeStringNode table into the class collections
        /// </summary>
        private void LoadNodeStringRecords()
        {
            // The LEFT JOIN brings in Status and AvailableForPartsOnlyDealer from Tree; when there
            // is no matching Tree row they are NULL and the node keeps its defaults.
            string query = "SELECT NodeStringNode.*, Tree.Status, Tree.AvailableForPartsOnlyDealer FROM NodeStringNode LEFT JOIN Tree ON NodeStringNode.TreeID = Tree.ID ORDER BY NodeStringNodeID";
            m_StringNodes = new List<BrandEditNode>();
            m_NodeStringIDMap = new Dictionary<int, BrandEditNode>();
            BrandEditNode bNode = null;
            BrandEditNode parent = null;
            object o = null;
            using (SqlCommand cmd = new SqlCommand(query, m_PartConn))
            {
                using (SqlDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        parent = null;
                        // Status, AvailPOD and InheritParentGroups are only set when not NULL; the
                        // constructor defaults fill in the rest.
                        bNode = new BrandEditNode(NodeLevel.NodeString);
                        bNode.ID = Convert.ToInt32(reader["NodeStringNodeID"]);
                        bNode.Name = Convert.ToString(reader["NodeStringName"]);
                        o = reader["ImageLocation"];
                        if (o != DBNull.Value)
                        {
                            bNode.Image = Convert.ToString(o);
                        }
                        o = reader["ImageToolTip"];
                        if (o != DBNull.Value)
                        {
                            bNode.ImageTooltip = Convert.ToString(o);
                        }
                        o = reader["QuestionName"];
                        if (o != DBNull.Value)
                        {
                            bNode.QuestionName = Convert.ToString(o);
                        }
                        o = reader["Status"];
                        if (o != DBNull.Value)
                        {
                            bNode.Status = (bool)o;
                        }
                        o = reader["AvailableForPartsOnlyDealer"];
                        if (o != DBNull.Value)
                        {
                            bNode.AvailPOD = (bool)o;
                        }

                        if (reader["InheritParentGroups"] != DBNull.Value)
                        {
                            bNode.InheritParentProductFilteringGroup = (bool)reader["InheritParentGroups"];
                        }

                        if (reader["TreeID"] != DBNull.Value)
                        {
                            bNode.TreeID = (int)reader["TreeID"];
                        }

                        // track the node
                        m_StringNodes.Add(bNode);
                        // The node is mapped before its parent is looked up; rows come in
                        // NodeStringNodeID order, so a string-node parent is only found if its ID
                        // is lower.
                        m_NodeStringIDMap.Add(bNode.ID, bNode);

                        // go see if we can find a parent
                        o = reader["NodeStringBrandID"];
                        // Parent columns are tried in a fixed order: brand, catalog, product,
                        // style/shape, then string node. The first non-null column whose ID is in
                        // the matching map wins; if none matches, ParentID stays 0 and the node
                        // becomes a root.
                        if (o != DBNull.Value && m_BrandIDMap.TryGetValue(Convert.ToInt32(o), out parent))
                        {
                            parent.Children.Add(bNode);
                            bNode.ParentID = parent.ID;
                            bNode.ParentLevel = NodeLevel.Brand;
                        }
                        else
                        {
                            o = reader["NodeStringCatalogID"];
                            if (o != DBNull.Value && m_CatalogIDMap.TryGetValue(Convert.ToInt32(o), out parent))
                            {
                                parent.Children.Add(bNode);
                                bNode.ParentID = parent.ID;
                                bNode.ParentLevel = NodeLevel.Catalog;
                            }
                            else
                            {
                                o = reader["NodeStringProductID"];
                                if (o != DBNull.Value && m_ProductIDMap.TryGetValue(Convert.ToInt32(o), out parent))
                                {
                                    parent.Children.Add(bNode);
                                    bNode.ParentID = parent.ID;
                                    bNode.ParentLevel = NodeLevel.Product;
                                }
                                else
                                {
                                    o = reader["NodeStringStyleShapeID"];
                                    if (o != DBNull.Value && m_StyleShapeIDMap.TryGetValue(Convert.ToInt32(o), out parent))
                                    {
                                        parent.Children.Add(bNode);
                                        bNode.ParentID = parent.ID;
                                        bNode.ParentLevel = NodeLevel.StyleShape;
                                    }
                                    else
                                    {
                                        o = reader["NodeStringParentID"];
                                        if (o != DBNull.Value && m_NodeStringIDMap.TryGetValue(Convert.ToInt32(o), out parent))
                                        {
                                            parent.Children.Add(bNode);
                                            bNode.ParentID = parent.ID;
                                            bNode.ParentLevel = NodeLevel.NodeString;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Reads the next part tree record into a single edit node
        /// </summary>
        /// <param name="reader">data reader to read from</param>
        /// <param name="level">level of this node in the tree</param>
        /// <returns>node with the data</returns>
        private BrandEditNode ReadNode(SqlDataReader reader, NodeLevel level)
        {
            // Status, AvailableForPartsOnlyDealer, ID and Name are cast directly, so those columns
            // must not be NULL; the optional columns are checked for DBNull first.
            BrandEditNode node = new BrandEditNode(level);
            node.ID = (int)reader["ID"];
            node.Name = (string)reader["Name"];
            // Relies on the enum order: only levels after Brand have a ParentID column in their
            // query.
            if ((int)level > (int)NodeLevel.Brand)
            {
                node.ParentID = (int)reader["ParentID"];
            }

            node.Status = (bool)reader["Status"];
            node.AvailPOD = (bool)reader["AvailableForPartsOnlyDealer"];

            if (reader["TokenID"] != DBNull.Value)
            {
                node.TokenID = (int)reader["TokenID"];
            }

            if (reader["QuestionName"] != DBNull.Value)
            {
                node.QuestionName = reader["QuestionName"].ToString();
            }

            if (reader["ImageLocation"] != DBNull.Value)
            {
                node.Image = reader["ImageLocation"].ToString();
            }

            if (reader["ImageToolTip"] != DBNull.Value)
            {
                node.ImageTooltip = reader["ImageToolTip"].ToString();
            }

            if (reader["InheritParentGroups"] != DBNull.Value)
            {
                node.InheritParentProductFilteringGroup = (bool)reader["InheritParentGroups"];
            }

            if (reader["TreeID"] != DBNull.Value)
            {
                node.TreeID = (int)reader["TreeID"];
            }

            return node;
        }

        /// <summary>
        /// Sets the create child/create node button on the form to have a label reflective of the current node
        /// </summary>
        /// <param name="node">the currently selected node</param>
        private void SetCreateChildButtonDisplayName(BrandEditNode node)
        {
            // Levels with no typed child, style/shape and string node, keep "Child", but the
            // button is disabled for them anyway.
            string name = "Child";
            switch (node.Level)
            {
                case NodeLevel.Brand:
                    name = "Catalog";
                    break;

                case NodeLevel.Catalog:
                    name = "Product";
                    break;

                case NodeLevel.Product:
                    name = "Style/Shape";
                    break;

                default:
                    break;
            }

            // The & makes R the mnemonic; btnCreateChild_Click removes it when the text is used in
            // a message.
            btnCreateChild.Text = string.Format("C&reate {0}", name);
            btnCreateChild.Refresh();
        }

        /// <summary>
        /// Gets the string SQL paramater value depending on if the data is null
        /// </summary>
        /// <param name="value">orginal value</param>
        /// <returns>object to use for the sql param</returns>
        private object GetStringSQLParamValue(string value)
        {
            // Any value that reads "null" once trimmed, in any case, becomes DBNull. Example: "
            // Null " gives DBNull, while "Nullable" is kept.
            if (value.ToUpperInvariant().Trim() == "NULL")
            {
                return DBNull.Value;
            }

            return value;
        }

        /// <summary>
        /// Dialog box close event
        /// </summary>
        private void PartBrandEditForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            // close the conn
            if (m_PartConn != null)
            {
                // Frees the connection that the constructor opened and that every other method
                // uses.
                m_PartConn.Close();
                m_PartConn.Dispose();
                m_PartConn = null;
            }
        }

        /// <summary>
        /// handles the checked event of the inherit parent groups check box and handles setting all data up with the currently
        /// selected node.
        /// </summary>
        private void cbxInheritParent_CheckedChanged(object sender, EventArgs e)
        {
            // Runs on every change of Checked, including when DisplaySelectedNode shows a node
            // whose setting differs from the last one; in both cases the node is marked dirty.
            TreeNode treeNode = treeView1.SelectedNode;
            BrandEditNode node = (BrandEditNode)treeNode.Tag;
            // When turned on for a node that has a parent, the node gets a copy of the parent's
            // checked groups, and that copy is passed on to descendants that also inherit. Turning
            // it off keeps the current groups.
            if (cbxInheritParent.Checked)
            {
                //setup the selected node with it's parents values and recursively go through all child nodes.
                if (treeNode.Parent != null)
                {
                    BrandEditNode parentNode = (BrandEditNode)treeNode.Parent.Tag;
                    UpdateChildProductFilteringGroup(parentNode, node);
                    RecursiveUpdateChildProductFilteringGroup(treeNode);
                }
            }

            // grey out the product group list when a node is selected to inherit the parents groups
            if (cbxInheritParent.Checked)
            {
                // The Control back color is only a visual cue; ItemCheck is what stops check
                // changes while the node inherits.
                lvProductGroupFiltering.BackColor = Color.FromKnownColor(KnownColor.Control);
            }
            else
            {
                lvProductGroupFiltering.BackColor = Color.FromKnownColor(KnownColor.Window);
            }

            node.InheritParentProductFilteringGroup = cbxInheritParent.Checked;
            node.Dirty = true;
            // Redraws the checks from the node's groups, which may have just been replaced with
            // the parent's.
            DisplaySelectedNode();
        }

        /// <summary>
        /// updates the product groups checkbox list recursively for each child node. For child nodes 
        /// those product groups that are not in the parents list are removed from the child's groups.
        /// </summary>
        /// <param name="CurrentNodes">the current node that needs to have it's product groups checkbox list updated</param>
        private void RecursiveUpdateCheckBoxList(TreeNode CurrentNodes)
        {
            // Walks the branch depth-first and works out each child's allowed groups from its
            // parent. If the parent has checked groups, the child may only use those; otherwise it
            // gets the parent's allowed set.
            if (CurrentNodes != null)
            {
                BrandEditNode Node = (BrandEditNode)CurrentNodes.Tag;
                // A brand is a root, so its allowed set is always reset to a fresh copy of every
                // available group.
                if (Node.Level == NodeLevel.Brand)
                {
                    Node.ProductFilteringCheckBoxes = new Dictionary<int, string>();
                    foreach (KeyValuePair<int, string> checkbox in m_AvailableProductGroups)
                    {
                        Node.ProductFilteringCheckBoxes.Add(checkbox.Key, checkbox.Value);
                    }
                }

                foreach (TreeNode siblingNode in CurrentNodes.Nodes)
                {
                    BrandEditNode sibling = (BrandEditNode)siblingNode.Tag;
                    sibling.ProductFilteringCheckBoxes = new Dictionary<int, string>();

                    // Child groups outside the parent's checked set are removed. Example: parent
                    // groups {1, 2} and child groups {2, 3} give the child allowed {1, 2} and
                    // checked {2}.
                    if (Node.ProductFilteringGroups.Count > 0)
                    {
                        foreach (KeyValuePair<int, string> productgroup in Node.ProductFilteringGroups)
                        {
                            sibling.ProductFilteringCheckBoxes.Add(productgroup.Key, productgroup.Value);
                        }

                        // Keys are gathered first and removed afterwards, because a Dictionary
                        // cannot be changed while it is being enumerated.
                        List<int> isRemoved = new List<int>();

                        foreach (KeyValuePair<int, string> productgroup in sibling.ProductFilteringGroups)
                        {
                            if (!Node.ProductFilteringGroups.ContainsKey(productgroup.Key))
                            {
                                isRemoved.Add(productgroup.Key);
                            }
                        }

                        if (isRemoved.Count > 0)
                        {
                            for (int i = 0; i < isRemoved.Count; i++)
                            {
                                sibling.ProductFilteringGroups.Remove(isRemoved[i]);
                            }
                        }
                    }
                    else
                    {
                        foreach (KeyValuePair<int, string> productgroup in Node.ProductFilteringCheckBoxes)
                        {
                            sibling.ProductFilteringCheckBoxes.Add(productgroup.Key, productgroup.Value);
                        }
                    }

                    RecursiveUpdateCheckBoxList(siblingNode);
                }
            }
        }

        /// <summary>
        /// Updates the children nodes of the current node with their parent data when the inherit parent 
        /// product group is checked. This occurs recursively down the tree.
        /// </summary>
        /// <param name="ParentNode">Parent Node in the tree for the current node</param>
        private void RecursiveUpdateChildProductFilteringGroup(TreeNode ParentNode)
        {
            // Descends only through children that inherit; a child that does not inherit stops the
            // copy for its own subtree as well.
            if (ParentNode.Nodes != null)
            {
                foreach (TreeNode childnode in ParentNode.Nodes)
                {
                    if (((BrandEditNode)childnode.Tag).InheritParentProductFilteringGroup)
                    {
                        UpdateChildProductFilteringGroup((BrandEditNode)ParentNode.Tag, (BrandEditNode)childnode.Tag);
                        RecursiveUpdateChildProductFilteringGroup(childnode);
                    }
                }
            }
        }

        /// <summary>
        /// Update the child node values with the parent node values
        /// </summary>
        /// <param name="ParentNode">the edit node for the parent</param>
        /// <param name="ChildNode">the edit node of the child</param>
        private void UpdateChildProductFilteringGroup(BrandEditNode ParentNode, BrandEditNode ChildNode)
        {
            // The child gets its own copy of the parent's groups, so later edits to one do not
            // change the other.
            ChildNode.ProductFilteringGroups = new Dictionary<int, string>();

            foreach (KeyValuePair<int, string> productgroup in ParentNode.ProductFilteringGroups)
            {
                ChildNode.ProductFilteringGroups.Add(productgroup.Key, productgroup.Value);
            }

            ChildNode.Dirty = true;
        }

        /// <summary>
        /// Reads the available product groups from the database
        /// </summary>
        /// <returns>a dictionary containing the current available product groups from the database.</returns>
        private Dictionary<int, string> GetAvailableProductGroups()
        {
            // Reads from the PPE database over a separate connection that is opened and disposed
            // here, not over the part tree connection. Rows with deleted 0 or NULL are kept, and a
            // NULL name becomes an empty string.
            Dictionary<int, string> dt = new Dictionary<int, string>();
            using (SqlConnection conn = new SqlConnection(m_PPEConnectionString))
            {
                conn.Open();
                string query = "select ID, Name from ProductGroups where (deleted = 0 or deleted is null)";
                using (SqlCommand cmd = new SqlCommand(query, conn))
                {
                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            int id = (int)reader["ID"];
                            string name = string.Empty;
                            if (reader["Name"] != DBNull.Value)
                            {
                                name = reader["Name"].ToString();
                            }

                            // Add throws if the query returns the same ID twice.
                            dt.Add(id, name);
                        }
                    }
                }
            }

            return dt;
        }

        /// <summary>
        /// Saves the product filtering data for the selected node to the database.
        /// </summary>
        /// <param name="node">the node that has been checked and needs to be saved to the database</param>
        private void SaveProductGroupsToPartTree(BrandEditNode node)
        {
            // Replaces the node's rows in ProductGroupsToPartTree: delete every row for this
            // database brand and the node's ID in the column that matches its level, then insert
            // one row per checked group. Example: a product with ID 42 and groups {5: "A"} deletes
            // rows with PartProductID 42 and inserts one row with ProductGroupsID 5. node.ID has
            // to be the saved ID before this is called.
            if (node.Level != NodeLevel.NotSet)
            {
                string delQuery = "Delete from ProductGroupsToPartTree where BrandID = @brandID AND {0} = @partTreeID";
                string insertQuery = "Insert Into ProductGroupsToPartTree (BrandID, Name, ProductGroupsID, {0}, TreeID) VALUES ( @brandID, @name, @productGroupsID, @partTreeID, @TreeID)";
                switch (node.Level)
                {
                    case NodeLevel.Brand:
                        delQuery = string.Format(delQuery, "PartBrandID");
                        insertQuery = string.Format(insertQuery, "PartBrandID");
                        break;

                    case NodeLevel.Catalog:
                        delQuery = string.Format(delQuery, "PartCatalogID");
                        insertQuery = string.Format(insertQuery, "PartCatalogID");
                        break;

                    case NodeLevel.Product:
                        delQuery = string.Format(delQuery, "PartProductID");
                        insertQuery = string.Format(insertQuery, "PartProductID");
                        break;

                    case NodeLevel.StyleShape:
                        delQuery = string.Format(delQuery, "PartStyleShapeID");
                        insertQuery = string.Format(insertQuery, "PartStyleShapeID");
                        break;

                    case NodeLevel.NodeString:
                        delQuery = string.Format(delQuery, "PartNodeStringID");
                        insertQuery = string.Format(insertQuery, "PartNodeStringID");
                        break;
                }

                using (SqlCommand cmd = new SqlCommand(delQuery, m_PartConn))
                {
                    cmd.Parameters.AddWithValue("@brandID", m_DatabaseBrandID);
                    cmd.Parameters.AddWithValue("@partTreeID", node.ID);
                    cmd.ExecuteNonQuery();
                }

                foreach (KeyValuePair<int, string> group in node.ProductFilteringGroups)
                {
                    using (SqlCommand cmd = new SqlCommand(insertQuery, m_PartConn))
                    {
                        cmd.Parameters.AddWithValue("@brandID", m_DatabaseBrandID);
                        cmd.Parameters.AddWithValue("@name", group.Value.ToString());
                        cmd.Parameters.AddWithValue("@productGroupsID", group.Key);
                        cmd.Parameters.AddWithValue("@partTreeID", node.ID);
                        // TreeID is -1 unless the loaded row had one, and it is not updated by the
                        // saves in this form.
                        cmd.Parameters.AddWithValue("@TreeID", node.TreeID);
                        cmd.ExecuteNonQuery();
                    }
                }
            }
        }


        /// <summary>
        /// gets the product groups for the selected node from the database.
        /// </summary>
        /// <param name="Node">the node that needs the product group lists</param>
        private void GetProductGroupsToPartTree(BrandEditNode Node)
        {
            // Mirrors SaveProductGroupsToPartTree: same level-to-column mapping and the same
            // BrandID filter. The node's groups are replaced, not merged.
            if (Node.Level != NodeLevel.NotSet)
            {

                string query = "Select Name, ProductGroupsID from ProductGroupsToPartTree where BrandID = @brandID AND {0} = @partTreeID";
                switch (Node.Level)
                {
                    case NodeLevel.Brand:
                        query = string.Format(query, "PartBrandID");
                        break;

                    case NodeLevel.Catalog:
                        query = string.Format(query, "PartCatalogID");
                        break;

                    case NodeLevel.Product:
                        query = string.Format(query, "PartProductID");
                        break;

                    case NodeLevel.StyleShape:
                        query = string.Format(query, "PartStyleShapeID");
                        break;

                    case NodeLevel.NodeString:
                        query = string.Format(query, "PartNodeStringID");
                        break;
                }

                Node.ProductFilteringGroups = new Dictionary<int, string>();
                using (SqlCommand cmd = new SqlCommand(query, m_PartConn))
                {
                    cmd.Parameters.AddWithValue("@brandID", m_DatabaseBrandID);
                    cmd.Parameters.AddWithValue("@partTreeID", Node.ID);
                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            Node.ProductFilteringGroups.Add((int)reader["ProductGroupsID"], reader["Name"].ToString());
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Establishes the initial product groups dictionary in order to let the user select the product groups through a checkbox control
        /// </summary>
        /// <param name="Dict">the dictionary containing the product groups</param>
        private void SetProductGroupsCheckBox(Dictionary<int, string> Dict)
        {
            // With no groups the list view is left as it is; otherwise it gets one header-less
            // column just narrower than the control.
            if (Dict != null && Dict.Count > 0)
            {
                this.lvProductGroupFiltering.Items.Clear();

                lvProductGroupFiltering.Columns.Clear();
                lvProductGroupFiltering.Items.Clear();
                this.lvProductGroupFiltering.View = System.Windows.Forms.View.Details;

                lvProductGroupFiltering.Columns.Add("Name");
                lvProductGroupFiltering.Columns[0].Width = (this.lvProductGroupFiltering.Width - 5);
                lvProductGroupFiltering.HeaderStyle = ColumnHeaderStyle.None;

                foreach (KeyValuePair<int, string> Prod in Dict)
                {
                    ListViewItem item = new ListViewItem(Prod.Value);
                    // The group ID in Tag is the key that every check-state lookup in the form
                    // uses.
                    item.Tag = Prod.Key;
                    lvProductGroupFiltering.Items.Add(item);
                }
            }
        }



        /// <summary>
        /// Expanding a node selects it, which raises the select events so the right-hand panel
        /// follows the node.
        /// </summary>
        private void treeView1_BeforeExpand(object sender, TreeViewCancelEventArgs e)
        {
            //handles the situation where a node is expanded before it is selected and the the right side of the form is not updated.
            treeView1.SelectedNode = e.Node;
        }

        /// <summary>
        /// when analyzing which item checked event is fired, will not do anything if the item has already checked, this way the
        /// the dictionary in the selected node is only updated when a new item is checked.
        /// </summary>
        /// <param name="sender">event  sender</param>
        /// <param name="e">event item being changed</param>
        private void lvProductGroupFiltering_ItemCheck(object sender, ItemCheckEventArgs e)
        {
            // ItemCheck fires before the check changes, and it also fires for checks set in code.
            ListViewItem changedItem = lvProductGroupFiltering.Items[e.Index];

            //get selected node

            BrandEditNode node = (BrandEditNode)treeView1.SelectedNode.Tag;


            // If the node inherits or the group is not allowed for it, a user click is cancelled
            // by putting back the current value; during DisplaySelectedNode the change goes
            // through. Any change that goes through sets the change flag, and DisplaySelectedNode
            // clears it once it is done.
            if (cbxInheritParent.Checked || !node.ProductFilteringCheckBoxes.ContainsKey((int)changedItem.Tag))
            {
                if (!m_CheckBoxChangeOnDisplay)
                {
                    e.NewValue = e.CurrentValue;
                    //nou need to do anything, either the node is supposed to be extended or another process has made sure the value 
                    // stays the way it needs to be
                }
                else
                {
                    //display updating an will not trigger the update.
                    m_ProductFilteringCheckBoxChange = true;
                }
            }
            else
            {
                m_ProductFilteringCheckBoxChange = true;
            }
        }
        #endregion Methods

        /// <summary>
        /// An internal structure to help make edits easier
        /// </summary>
        private class BrandEditNode
        {
            /// <summary>
            /// ID is -1 until the row is inserted; ParentID is 0 for a root, and for a child of an
            /// unsaved parent it holds that parent's placeholder until SaveRecord replaces it.
            /// </summary>
            public int ID;
            public string Name;
            public NodeLevel Level;
            public List<BrandEditNode> Children;
            public bool Dirty;
            /// <summary>
            /// Status true is shown as an unchecked Active box; neither Status nor AvailPOD is
            /// edited back from the form.
            /// </summary>
            public bool Status;
            public bool AvailPOD;
            /// <summary>
            /// -1 means no token, and TokenSQLVal turns it into "NULL".
            /// </summary>
            public int TokenID;
            public int ParentID;
            public BrandEditNode Parent;
            public bool IsNew;
            public string QuestionName;
            public string Image;
            public string ImageTooltip;
            /// <summary>
            /// Only set for string nodes and new children; SaveNodeStringRecord uses it to choose
            /// which parent column gets ParentID.
            /// </summary>
            public NodeLevel ParentLevel;
            /// <summary>
            /// ProductFilteringGroups are the checked groups that are saved;
            /// ProductFilteringCheckBoxes are the groups the node may check, which are drawn in the
            /// normal color.
            /// </summary>
            public Dictionary<int, string> ProductFilteringGroups;
            public bool InheritParentProductFilteringGroup;
            public Dictionary<int, string> ProductFilteringCheckBoxes;
            public int TreeID;

            public BrandEditNode(NodeLevel Level)
            {
                this.Level = Level;
                this.Children = new List<BrandEditNode>();
                this.Dirty = false;
                this.ParentID = 0;
                this.TokenID = -1;
                this.ID = -1;
                this.Name = string.Empty;
                this.Parent = null;
                this.IsNew = false;
                this.Status = true;
                this.AvailPOD = false;
                this.QuestionName = string.Empty;
                this.Image = string.Empty;
                this.ImageTooltip = string.Empty;
                this.ParentLevel = NodeLevel.NotSet;
                this.ProductFilteringGroups = new Dictionary<int, string>();
                this.InheritParentProductFilteringGroup = false;
                this.ProductFilteringCheckBoxes = new Dictionary<int, string>();
                this.TreeID = -1;
            }

            // get the value for sql based on if you need to set it to NULL or not
            public string TokenSQLVal
            {
                get 
                {
                    // The "NULL" text is turned into DBNull by GetStringSQLParamValue when the
                    // parameter is bound.
                    if (TokenID == -1)
                    {
                        return "NULL";
                    }

                    return TokenID.ToString();
                }
            }
        }

        /// <summary>
        /// The level that a particular node is on the tree.
        /// </summary>
        private enum NodeLevel : int
        {
            /// <summary>
            /// Values are compared as integers, so the order Brand, Catalog, Product, StyleShape
            /// matters; NotSet is the default parent level and the value the product-group load and
            /// save skip.
            /// </summary>
            Brand = 0,
            Catalog,
            Product,
            StyleShape,
            NodeString,
            NotSet,
        };

        /// <summary>
        /// Helper class for a combo box to contain token data
        /// </summary>
        private class TokenNode
        {
            public int ID;
            public string Name;
            public TokenNode(int ID, string Name)
            {
                this.ID = ID;
                this.Name = Name;
            }

            /// <summary>
            /// The combo box shows this text; the blank item gives an empty line.
            /// </summary>
            public override string ToString()
            {
                return Name;
            }
        }

        #region Event handlers

        /// <summary>
        /// The selected node's edits are only copied on BeforeSelect, so they are collected first.
        /// btnAccept carries DialogResult.OK from InitializeComponent.
        /// </summary>
        private void btnAccept_Click(object sender, EventArgs e)
        {
            // make sure all changes are saved
            GetSelectedChanges();

            // The token and security rebuild only runs when some node reported Dirty, with a
            // progress window updated through ProgressTick.
            if (SaveRecords())
            {
                Cursor.Current = Cursors.WaitCursor;
                //update the token for all the tree nodes.
                PartTreeBuilder partTree = new PartTreeBuilder(m_PartConn, null, false);
                FormProgressBar progress = new FormProgressBar("Updating tree tokens...");
                progress.Icon = this.Icon;
                partTree.ProgressTick += new PartTreeBuilder.ProgressTickHandler(progress.UpdateProgressBar);
                progress.Show(this);
                partTree.RebuildFreeFormSecurityAndToken(true, false);
                progress.Close();
                Cursor.Current = Cursors.Default;
            }
        }

        /// <summary>
        /// The new brand has placeholder ID -1 and ParentID 0 until saved. Selecting it raises
        /// BeforeSelect, which commits the previous node's edits first.
        /// </summary>
        private void btnNewBrand_Click(object sender, EventArgs e)
        {
            BrandEditNode node = new BrandEditNode(NodeLevel.Brand);
            node.IsNew = true;
            node.Name = "New Brand";
            m_Brands.Add(node);
            TreeNode treeNode = BuildTree(node);
            treeView1.Nodes.Add(treeNode);
            treeView1.SelectedNode = treeNode;
        }

        /// <summary>
        /// The child's level follows the parent's; style/shape and string-node parents return
        /// without creating anything.
        /// </summary>
        private void btnCreateChild_Click(object sender, EventArgs e)
        {
            TreeNode treeNode = treeView1.SelectedNode;
            if (treeNode == null)
            {
                MessageBox.Show(string.Format("Select the parent node before clicking {0}.", btnCreateChild.Text.Replace("&", "")), this.Text);
                return;
            }

            BrandEditNode node = (BrandEditNode)treeNode.Tag;
            BrandEditNode newNode = null;
            switch (node.Level)
            {
                case NodeLevel.Brand:
                    newNode = new BrandEditNode(NodeLevel.Catalog);
                    newNode.Name = "New Catalog";
                    m_Catalogs.Add(newNode);
                    break;

                case NodeLevel.Catalog:
                    newNode = new BrandEditNode(NodeLevel.Product);
                    newNode.Name = "New Product";
                    m_Products.Add(newNode);
                    break;

                case NodeLevel.Product:
                    newNode = new BrandEditNode(NodeLevel.StyleShape);
                    newNode.Name = "New Style/Shape";
                    m_StyleShapes.Add(newNode);
                    break;

                default:
                    return;
            }

            newNode.IsNew = true;
            // The parent may be unsaved with ID -1; SaveRecord rewrites this ParentID once the
            // parent is inserted.
            newNode.ParentID = node.ID;
            newNode.ParentLevel = node.Level;
            node.Children.Add(newNode);
            TreeNode newTreeNode = BuildTree(newNode);
            treeNode.Nodes.Add(newTreeNode);
            treeView1.SelectedNode = newTreeNode;
        }

        /// <summary>
        /// A string node can be added under any selected node, including another string node, and
        /// goes into m_StringNodes so it is saved after its parent's list.
        /// </summary>
        private void btnCreateNode_Click(object sender, EventArgs e)
        {
            if (treeView1.SelectedNode == null)
            {
                MessageBox.Show("Select the parent node before clicking Create Node.", this.Text);
                return;
            }

            BrandEditNode parentNode = (BrandEditNode)treeView1.SelectedNode.Tag;
            BrandEditNode newNode = new BrandEditNode(NodeLevel.NodeString);
            newNode.IsNew = true;
            newNode.Name = "New Node String";
            newNode.ParentID = parentNode.ID;
            newNode.ParentLevel = parentNode.Level;
            m_StringNodes.Add(newNode);
            parentNode.Children.Add(newNode);
            TreeNode newTreeNode = BuildTree(newNode);
            treeView1.SelectedNode.Nodes.Add(newTreeNode);
            treeView1.SelectedNode = newTreeNode;
        }

        /// <summary>
        /// Reads the panel into the node that is losing the selection, before AfterSelect
        /// overwrites the panel with the new node.
        /// </summary>
        private void treeView1_BeforeSelect(object sender, TreeViewCancelEventArgs e)
        {
            // when a node is unselected and anything had a chance to get changed record the changes
            GetSelectedChanges();
        }

        private void treeView1_AfterSelect(object sender, TreeViewEventArgs e)
        {
            DisplaySelectedNode();
        }

        #endregion

    }
}
