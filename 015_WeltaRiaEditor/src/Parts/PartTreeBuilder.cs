/*
 * Rebuilds the hierarchical Tree table from the Brands, Catalogs, Products, StylesShapes and
 * NodeStringNode tables and from each part's pipe-separated NodeString. Every command runs on the
 * caller's connection and transaction. RebuildTree runs the full sequence. It clears free-form
 * rows and part links, then upserts one Tree row per brand, catalog, product and style/shape. Next
 * it builds an in-memory BaseTreeNode subtree under each of those rows and writes it out. Finally
 * it pushes tokens and window links down to free-form nodes and recomputes Status and
 * AvailableForPartsOnlyDealer bottom-up. New IDs come from m_iNextTreeID, which is seeded from
 * max(Tree.ID) after the delete, so the order of steps in RebuildTree matters. Progress goes out
 * through ProgressTick using counters that several passes reset.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary;

namespace WeltaRiaEditor.Parts
{
    /// <summary>
    /// Holds no Tree data between calls apart from the ID counter and tick counters. Every command
    /// goes through m_Conn and m_Trans, so a rebuild commits or rolls back as one unit with the
    /// caller's transaction. Executing commands needs the connection already open.
    /// </summary>
    public class PartTreeBuilder
    {
        /// <summary>
        /// Labels for the spacer rows that BuildBrandChildren and BuildCatalogChildren insert under
        /// a brand or catalog, and BuildProductChildren under a product. They hold parts and
        /// free-form nodes that have no deeper level. Styles/shapes get no spacer, so no label is
        /// used for them.
        /// </summary>
        private const string ALL_CATALOGS_NODE_LABEL = "All Catalogs";
        private const string ALL_PRODUCTS_NODE_LABEL = "All Products";
        private const string ALL_STYLES_NODE_LABEL = "All Styles/Shapes";

        private bool m_Importing;
        /// <summary>
        /// Next Tree.ID to hand out. Each allocation post-increments it. It is only meaningful
        /// after RebuildTree has seeded it from LoadLastTreeID, so it must not be relied on before
        /// that.
        /// </summary>
        private int m_iNextTreeID;
        /// <summary>
        /// Every SqlCommand below is bound to this connection and transaction. Queries and writes
        /// therefore see each other's uncommitted changes within one rebuild.
        /// </summary>
        private SqlConnection m_Conn;
        private SqlTransaction m_Trans;

        /// <summary>
        /// Completed counts up from 0 toward Total. Total is recalculated at the start of each pass
        /// that resets the counters, so a listener may see several runs from 0.
        /// </summary>
        public delegate void ProgressTickHandler(int Completed, int Total);
        public event ProgressTickHandler ProgressTick;
        /// <summary>
        /// Shared by every pass. RebuildTree sets the total from row counts, but
        /// RebuildFreeFormSecurityAndToken and RebuildFlags overwrite both counters when a handler
        /// is attached. During RebuildTree a listener therefore sees three separate runs: the build
        /// phase, the security/token phase and the flag phase.
        /// </summary>
        private int m_iTotalTicks, m_iCurrentTick;

        /// <summary>
        /// In-memory node used while building a subtree before it is written to Tree. Children are
        /// keyed by Name, so two siblings with the same name collapse into one node. PartChildren
        /// holds Parts.ID values that SaveChildren writes to Tree2Parts under this node's TreeID.
        /// </summary>
        private class BaseTreeNode
        {
            public string Name;
            public PartTreeType Type;

            /// <summary>
            /// TreeID is the node's own Tree.ID. ParentTreeID is the Tree.ID of the node it sits
            /// under.
            /// </summary>
            public int TreeID;
            public int ParentTreeID;

            /// <summary>
            /// Set to true only by MergeChild, on the surviving node when an incoming child had the
            /// same name.
            /// </summary>
            public bool Merged;

            /// <summary>
            /// Copied from the incoming node by MergeChild. AddNode reads it to decide whether a
            /// same-name node counts as already present.
            /// </summary>
            public bool Added;

            public bool PartChildrenSaved;

            public string ImagePath;
            public string ImageTooltip;
            public string QuestionName;
            public List<int> PartChildren;
            public Dictionary<string, BaseTreeNode> Children;

            /// <summary>
            /// Builds a spacer-typed node with a null name. Callers set TreeID, ParentTreeID and
            /// Type afterwards.
            /// </summary>
            public BaseTreeNode() : this(null, PartTreeType.Spacer)
            {
            }

            /// <summary>
            /// Both collections start empty, so callers can add parts and children without null
            /// checks. All three flags start false.
            /// </summary>
            public BaseTreeNode(string Name, PartTreeType Type)
            {
                this.Name = Name;
                this.Type = Type;
                PartChildren = new List<int>();
                Children = new Dictionary<string, BaseTreeNode>();
                Merged = false;
                Added = false;
                PartChildrenSaved = false;
            }

            /// <summary>
            /// Depth-first search of this node and its descendants. It returns the first node whose
            /// TreeID equals value, following dictionary enumeration order, or null when none
            /// matches. Cost grows with the size of the subtree.
            /// </summary>
            public BaseTreeNode GetByTreeID(int value)
            {
                if (TreeID == value)
                {
                    return this;
                }

                BaseTreeNode r = null;
                foreach (KeyValuePair<string, BaseTreeNode> kv in Children)
                {
                    r = kv.Value.GetByTreeID(value);
                    if (r != null)
                    {
                        return r;
                    }
                }
                return null;
            }

            /// <summary>
            /// Compares only Name and Type. TreeID, parent and children are ignored, so two nodes
            /// at different positions can match.
            /// </summary>
            public bool MatchesNameAndTypeValues(BaseTreeNode node)
            {
                return node.Name == this.Name && node.Type == this.Type;
            }

            /// <summary>
            /// Returns true when every key in this node's Children also appears in the given
            /// dictionary. Extra keys in the argument do not matter, and a node with no children
            /// always returns true.
            /// </summary>
            public bool ContainsChildren(Dictionary<string, BaseTreeNode> children)
            {
                foreach (KeyValuePair<string, BaseTreeNode> kv in Children)
                {
                    if (!children.ContainsKey(kv.Key))
                    {
                        return false; //we missed one
                    }
                }
                return true;
            }

            /// <summary>
            /// If a child with the same name exists, that existing object is kept along with its
            /// TreeID. It takes the incoming Added and Type, is marked Merged, gains any part IDs
            /// it lacks, and has the incoming grandchildren merged into it recursively. Otherwise
            /// the incoming object itself is inserted. Example: existing parts [1,2] merged with
            /// incoming [2,3] give [1,2,3].
            /// </summary>
            public void MergeChild(BaseTreeNode child)
            {
                if (this.Children.ContainsKey(child.Name))
                {
                    BaseTreeNode temp = this.Children[child.Name];
                    temp.Added = child.Added;
                    temp.Merged = true;
                    temp.Type = child.Type;
                    foreach (int val in child.PartChildren)
                    {
                        if (!temp.PartChildren.Contains(val))
                        {
                            temp.PartChildren.Add(val);
                        }
                    }
                    foreach (BaseTreeNode baseNode in child.Children.Values)
                    {
                        temp.MergeChild(baseNode);
                    }
                }
                else
                {
                    this.Children.Add(child.Name, child);
                }
            }
        }

        /// <summary>
        /// List of root nodes plus a lookup cache, so repeated searches for the same TreeID skip
        /// the tree walk.
        /// </summary>
        private class BaseTreeNodeList : List<BaseTreeNode>
        {
            /// <summary>
            /// Filled only on successful lookups and never cleared. Once an ID is cached, later
            /// lookups return that node without searching again.
            /// </summary>
            private Dictionary<int, BaseTreeNode> m_dicTreeIDToTreeNode = new Dictionary<int, BaseTreeNode>();

            /// <summary>
            /// ParentTreeID 0 marks a root, which is appended and always reported as added.
            /// Otherwise the node goes under its parent only if no same-name child exists there.
            /// When one does exist, the new node is not inserted, and the result is true only if
            /// the existing child's Added flag is false. An unknown parent gives false.
            /// </summary>
            public bool AddNode(BaseTreeNode node, int ParentTreeID)
            {
                if (ParentTreeID == 0)
                {
                    base.Add(node);
                    return true;
                }
                BaseTreeNode Parent = GetByTreeID(ParentTreeID);
                if (Parent != null)
                {
                    if (Parent.Children.ContainsKey(node.Name))
                    {
                        return !Parent.Children[node.Name].Added;
                    }
                    else
                    {
                        Parent.Children.Add(node.Name, node);
                        return true;
                    }
                }
                return false;
            }

            /// <summary>
            /// Checks the cache first, then searches each root depth-first and caches the hit. A
            /// miss is not cached, so a later search for the same ID walks the tree again.
            /// </summary>
            public BaseTreeNode GetByTreeID(int value)
            {
                if (m_dicTreeIDToTreeNode.ContainsKey(value))
                {
                    return m_dicTreeIDToTreeNode[value];
                }
                BaseTreeNode r = null;
                foreach (BaseTreeNode baseNode in this)
                {
                    r = baseNode.GetByTreeID(value);
                    if (r != null)
                    {
                        this.m_dicTreeIDToTreeNode.Add(value, r);
                        return r;
                    }
                }
                return null;
            }
        }

        /// <summary>
        /// Only stores its arguments and runs no SQL. The transaction must belong to the
        /// connection, because every command pairs the two.
        /// </summary>
        public PartTreeBuilder(SqlConnection Conn, SqlTransaction Trans, bool Importing)
        {
            m_Importing = Importing;
            m_Conn = Conn;
            m_Trans = Trans;
        }

        /// <summary>
        /// Full rebuild. Each step depends on the one before: IDs are seeded after old rows are
        /// removed, the fixed levels get TreeIDs before their children are built, and flags are
        /// computed only after the Tree2Parts links exist.
        /// </summary>
        public void RebuildTree()
        {
            // Stays 0 when no handler is attached, so the extra increments below then change
            // nothing.
            int iTickIncrement = 0;
            if (ProgressTick != null)
            {
                // The total is one tick per brand, catalog, product and style/shape, matching the
                // per-row ticks in the four Build...Children methods.
                SqlCommand Cmd = new SqlCommand("SELECT count(ID) FROM Brands", m_Conn, m_Trans);
                m_iTotalTicks = (int) Cmd.ExecuteScalar();
                Cmd.CommandText = "SELECT count(ID) FROM Catalogs";
                m_iTotalTicks += (int) Cmd.ExecuteScalar();
                Cmd.CommandText = "SELECT count(ID) FROM Products";
                m_iTotalTicks += (int) Cmd.ExecuteScalar();
                Cmd.CommandText = "SELECT count(ID) FROM StylesShapes";
                m_iTotalTicks += (int) Cmd.ExecuteScalar();
                // Example: 20 brands, 30 catalogs, 40 products and 10 styles give 100 ticks. The
                // increment is 100/10 = 10, so the total becomes 120, with two 10-tick steps
                // around the sync phase. With fewer than 10 rows the increment is 0.
                iTickIncrement = m_iTotalTicks / 10;
                m_iTotalTicks += iTickIncrement * 2; //adding some extra ticks to make synctogreetoTree and flag calculation steps.
                m_iCurrentTick = 0;
                ProgressTick(m_iCurrentTick, m_iTotalTicks);
            }
            // Must run before LoadLastTreeID. New IDs then start above the highest surviving row;
            // an empty Tree gives max 0, so the first new ID is 1.
            DeleteOldTree();
            m_iNextTreeID = LoadLastTreeID() + 1;
            m_iCurrentTick += iTickIncrement;
            if (ProgressTick != null)
            {
                ProgressTick(m_iCurrentTick, m_iTotalTicks);
            }
            // Order matters. Catalogs take their parent from Brands.TreeID, products from
            // Catalogs.TreeID and styles from Products.TreeID. Each sync can only use the TreeIDs
            // that the previous sync wrote back.
            SyncBrandsToTree();
            SyncCatalogsToTree();
            SyncProductsToTree();
            SyncStylesShapesToTree();
            // Only refreshes NodeStringNode rows that already have a TreeID. Rows without one get
            // an ID later, during the Build...Children calls.
            SyncNodeStringNodeToTree();
            m_iCurrentTick += iTickIncrement;
            if (ProgressTick != null)
            {
                ProgressTick(m_iCurrentTick, m_iTotalTicks);
            }
            // These read TreeID from each source table with Convert.ToInt32, so they rely on the
            // syncs above having given every joined row a TreeID.
            BuildBrandChildren();
            BuildCatalogChildren();
            BuildProductChildren();
            BuildStyleChildren();
            // Resets the tick counters for its own pass, and its progress runs from 0 again.
            RebuildFreeFormSecurityAndToken(true, true);
            // Runs last because it reads the Tree2Parts links that the Build...Children calls just
            // wrote.
            RebuildFlags();
        }

        /// <summary>
        /// Reads the whole result into memory instead of keeping a reader open. That lets callers
        /// run further commands on the same connection while iterating the rows, which the
        /// recursive passes rely on. It returns the first table of the filled DataSet.
        /// </summary>
        private DataTable QueryTable(string Query)
        {
            SqlCommand QueryCmd = new SqlCommand(Query, m_Conn, m_Trans);
            SqlDataAdapter SQA = new SqlDataAdapter(QueryCmd);
            DataSet ds = new DataSet();
            SQA.Fill(ds);
            return ds.Tables[0];
        }

        /// <summary>
        /// Walks the tree from every non-FreeForm root. Each node passes its token and accumulated
        /// window links down to its direct FreeForm children. DoToken and DoSecurity select which
        /// half runs.
        /// </summary>
        public void RebuildFreeFormSecurityAndToken(bool DoToken, bool DoSecurity)
        {
            DataTable dt;

            if (ProgressTick != null)
            {
                // Counts Tree rows whose Type is in the listed set to size this pass's progress
                // range.
                SqlCommand CountCmd = new SqlCommand("SELECT count(ID) FROM Tree WHERE Type in (0,3,4,5,6)", m_Conn, m_Trans);
                m_iTotalTicks = (int) CountCmd.ExecuteScalar();
                m_iCurrentTick = 0;
                ProgressTick(m_iCurrentTick, m_iTotalTicks);
            }

            if (DoSecurity)
            {
                // Removes every previously written free-form link first, so the inserts below do
                // not add to stale rows.
                ClearFreeFormSecurity();
            }
            // The PartTreeType value is formatted into the SQL as its numeric byte value.
            dt = QueryTable("SELECT ID, TokenID FROM Tree WHERE ParentID = 0 AND Type != "+((byte) PartTreeType.FreeForm).ToString());
            foreach (DataRow dr in dt.Rows)
            {
                // The token is kept as SQL text: the literal NULL when the column is null,
                // otherwise the number as a string. It is later pasted directly into an UPDATE.
                string sToken = "NULL";
                if (dr["TokenID"] != DBNull.Value)
                {
                    sToken = dr["TokenID"].ToString();
                }
                // Roots start with empty inherited lists. Each recursion level copies the lists
                // before adding to them.
                RebuildSecurityAndToken(DoToken,DoSecurity, (int) dr["ID"], sToken, new List<int>(), new List<int>());
            }
        }

        /// <summary>
        /// Handles one non-FreeForm node and then recurses into its non-FreeForm children. Token is
        /// this node's effective token as SQL text.
        /// </summary>
        private void RebuildSecurityAndToken(bool DoToken, bool DoSecurity, int TreeID, string Token, List<int> ParentWindowTreeIDs, List<int> ParentWSIDs)
        {
            string sTreeID = TreeID.ToString();
            string sFreeForm = ((byte) PartTreeType.FreeForm).ToString();
            SqlCommand Cmd = new SqlCommand();
            Cmd.Connection = m_Conn;
            Cmd.Transaction = m_Trans;
            // Copies are made so that IDs added for this node reach its descendants but never its
            // siblings, which receive the parent's original lists.
            List<int> WindowTreeIDs = new List<int>(ParentWindowTreeIDs);
            List<int> WSIDs = new List<int>(ParentWSIDs);

            // Sets TokenID on this node's direct FreeForm children only. Deeper FreeForm
            // descendants are not reached, because the recursion below skips FreeForm children.
            if (DoToken)
            {
                Cmd.CommandText = "UPDATE Tree SET TokenID = " + Token + " WHERE ParentID = " + sTreeID + " AND Type = " + sFreeForm;
                Cmd.ExecuteNonQuery();
            }

            // Appends this node's own window-tree and window-set links to the inherited ones. Then
            // it writes one link row per accumulated ID for each direct FreeForm child. Example: a
            // brand linked to window tree 5 and a catalog under it linked to 7 give a FreeForm
            // child of the catalog links to both 5 and 7.
            if (DoSecurity)
            {
                Cmd.CommandText = "SELECT WindowTreeID From WindowTreeToPartTree WHERE PartTreeID = " + sTreeID;
                SqlDataReader Reader = Cmd.ExecuteReader();
                while (Reader.Read())
                {
                    WindowTreeIDs.Add((int) Reader[0]);
                }
                // The reader must be closed before the same command and connection run the next
                // query.
                Reader.Close();

                Cmd.CommandText = "SELECT WSID From WindowSetsToPartTree WHERE PartTreeID = " + sTreeID;
                Reader = Cmd.ExecuteReader();
                while (Reader.Read())
                {
                    WSIDs.Add((int) Reader[0]);
                }
                Reader.Close();

                // Uses QueryTable rather than a reader because INSERT commands run while these
                // rows are being iterated.
                DataTable dt = QueryTable("SELECT ID FROM Tree WHERE ParentID = " + sTreeID + " AND Type = " + sFreeForm);
                string sChildID;
                foreach (DataRow dr in dt.Rows)
                {
                    sChildID = dr[0].ToString();
                    foreach (int WindowTreeID in WindowTreeIDs)
                    {
                        Cmd.CommandText = "INSERT INTO WindowTreeToPartTree (WindowTreeID,PartTreeID,Type) VALUES (" + WindowTreeID.ToString() + "," + sChildID + "," + sFreeForm + ")";
                        Cmd.ExecuteNonQuery();
                    }
                    foreach (int WSID in WSIDs)
                    {
                        Cmd.CommandText = "INSERT INTO WindowSetsToPartTree (WSID,PartTreeID,Type) VALUES (" + WSID.ToString() + "," + sChildID + "," + sFreeForm + ")";
                        Cmd.ExecuteNonQuery();
                    }
                }
            }

            // One tick per non-FreeForm node visited.
            if (ProgressTick != null)
            {
                ProgressTick(++m_iCurrentTick, m_iTotalTicks);
            }

            // The child's own TokenID, when present, overrides the token inherited from this node;
            // otherwise the inherited token carries down.
            DataTable dtTemp = QueryTable("SELECT ID, TokenID FROM Tree WHERE Type <> " + ((byte) PartTreeType.FreeForm).ToString() + " AND ParentID = " + sTreeID);
            foreach (DataRow dr in dtTemp.Rows)
            {
                string sToken = Token;
                if (dr["TokenID"] != DBNull.Value)
                {
                    sToken = dr["TokenID"].ToString();
                }
                RebuildSecurityAndToken(DoToken, DoSecurity, (int) dr["ID"], sToken, WindowTreeIDs, WSIDs);
            }
        }

        /// <summary>
        /// Deletes only link rows whose Type column equals FreeForm, which are the rows
        /// RebuildSecurityAndToken writes. Links stored with other Type values are left alone.
        /// </summary>
        private void ClearFreeFormSecurity()
        {
            string sFreeForm = ((byte) PartTreeType.FreeForm).ToString();
            SqlCommand Cmd = new SqlCommand();
            Cmd.Connection = m_Conn;
            Cmd.Transaction = m_Trans;

            Cmd.CommandText = "DELETE FROM WindowTreeToPartTree WHERE Type = " + sFreeForm;
            Cmd.ExecuteNonQuery();
            Cmd.CommandText = "DELETE FROM WindowSetsToPartTree WHERE Type = " + sFreeForm;
            Cmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Recomputes flags for every subtree that hangs from a root row (ParentID 0). When a
        /// handler is attached, progress runs from 0 to the total Tree row count, since each
        /// visited row ticks once.
        /// </summary>
        public void RebuildFlags()
        {
            DataTable dt;
            if (ProgressTick != null)
            {
                SqlCommand CountCmd = new SqlCommand("SELECT count(ID) FROM Tree", m_Conn, m_Trans);
                m_iTotalTicks = (int) CountCmd.ExecuteScalar();
                m_iCurrentTick = 0;
                ProgressTick(m_iCurrentTick, m_iTotalTicks);
            }
            dt = QueryTable("SELECT ID, Type FROM Tree WHERE ParentID = 0");
            foreach (DataRow dr in dt.Rows)
            {
                bool Status, Avail;
                PartTreeType Type = (PartTreeType) (byte) dr["Type"];
                RebuildFlags((int) dr["ID"], Type, out Status, out Avail);
            }
        }

        /// <summary>
        /// Post-order pass. Status starts true and Avail false. Any linked part with PartStatus 0
        /// makes Status false, and Avail becomes true if any such part has
        /// AvailableForPartsOnlyDealer set. Children then combine with AND for Status and OR for
        /// Avail. Example: no parts of its own and children (true,false) and (false,true) give
        /// Status false and Avail true. A node with no parts and no children gets Status 1 and
        /// Avail 0.
        /// </summary>
        private void RebuildFlags(int TreeID, PartTreeType Type, out bool Status, out bool Avail)
        {
            string sTreeID = TreeID.ToString();

            Status = true;
            Avail = false;

            // Only parts with PartStatus 0 take part in this calculation. Linked parts with any
            // other status affect neither flag.
            SqlCommand Cmd = new SqlCommand("SELECT AvailableForPartsOnlyDealer as Avail FROM Tree2Parts INNER JOIN Parts ON Tree2Parts.PartID = Parts.ID WHERE Parts.PartStatus = 0 AND Tree2Parts.TreeID = " + sTreeID,m_Conn,m_Trans);
            SqlDataReader dr = Cmd.ExecuteReader();
            while (dr.Read())
            {
                Status = false;
                if ((bool) dr["Avail"])
                {
                    Avail = true;
                }
            }
            // Closed before the child query and recursion reuse the connection.
            dr.Close();
            DataTable dt = QueryTable("SELECT ID, Type FROM Tree WHERE ParentID = " + sTreeID);
            foreach (DataRow row in dt.Rows)
            {
                bool ChildStatus, ChildAvail;
                // The Type column is read as a byte, then cast to the enum.
                RebuildFlags((int) row["ID"],(PartTreeType) (int) (byte) row["Type"],out ChildStatus, out ChildAvail);
                Status = ChildStatus && Status;
                Avail = Avail || ChildAvail;
            }
            string sTable = null;
            // Only the four fixed levels are mirrored into a source table. Spacer and free-form
            // rows update Tree alone.
            switch (Type)
            {
                case PartTreeType.Brand:
                    sTable = "Brands";
                    break;
                case PartTreeType.Catalog:
                    sTable = "Catalogs";
                    break;
                case PartTreeType.Product:
                    sTable = "Products";
                    break;
                case PartTreeType.StyleShape:
                    sTable = "StylesShapes";
                    break;
            }

            string sStatus;
            string sAvail;

            if (Status)
                sStatus = "1";
            else
                sStatus = "0";

            if (Avail)
                sAvail = "1";
            else
                sAvail = "0";

            // Cmd is reused here, which works because its reader was closed above.
            Cmd.CommandText = "UPDATE Tree SET Status = " + sStatus + ", AvailableForPartsOnlyDealer = " + sAvail + " WHERE ID = " + sTreeID;
            Cmd.ExecuteNonQuery();

            if (sTable != null)
            {
                Cmd.CommandText = "UPDATE " + sTable + " SET Status = "+sStatus+", AvailableForPartsOnlyDealer = "+sAvail+" WHERE TreeID = " + sTreeID;
                Cmd.ExecuteNonQuery();
            }

            if (ProgressTick != null)
            {
                ProgressTick(++m_iCurrentTick, m_iTotalTicks);
            }
        }

        /// <summary>
        /// Each wrapper refreshes one Tree row from its source record by passing the table and its
        /// name column to SyncTreeRecord.
        /// </summary>
        public void SyncBrandTreeRecord(int BrandID)
        {
            SyncTreeRecord(BrandID, "Brands", "BrandName");
        }

        public void SyncCatalogTreeRecord(int CatalogID)
        {
            SyncTreeRecord(CatalogID, "Catalogs", "CatalogName");
        }

        public void SyncProductTreeRecord(int ProductID)
        {
            SyncTreeRecord(ProductID, "Products", "ProductName");
        }

        public void SyncStyleShapeTreeRecord(int StyleShapeID)
        {
            SyncTreeRecord(StyleShapeID, "StylesShapes", "StyleShapeName");
        }
        /// <summary>
        /// Copies the label, token, Status and AvailableForPartsOnlyDealer of one source row onto
        /// the Tree row named by its TreeID. It does nothing when the ID is not found or the row
        /// has no TreeID. Parent, type and image columns are not touched.
        /// </summary>
        private void SyncTreeRecord(int ID, string Table, string NameCol)
        {
            string sQuery = "SELECT TreeID, TokenID, Status, AvailableForPartsOnlyDealer, " + NameCol +
                " as Name FROM " + Table + " WHERE ID = " + ID.ToString();
            DataTable dt = QueryTable(sQuery);
            if (dt.Rows.Count != 0)
            {
                DataRow row = dt.Rows[0];
                if (row["TreeID"] != DBNull.Value)
                {
                    // The bool casts throw if Status or AvailableForPartsOnlyDealer is NULL in the
                    // source row.
                    string sStatus = (bool) row["Status"] ? "1" : "0";
                    string sAvail = (bool) row["AvailableForPartsOnlyDealer"] ? "1" : "0";
                    // The name passes through SQLHelper.MakeSQLStatementSafeQuotesAllowed and is
                    // then wrapped in single quotes in the UPDATE text.
                    string sName = SQLHelper.MakeSQLStatementSafeQuotesAllowed((string) row["Name"]);
                    string sToken = row["TokenID"] == DBNull.Value ? "NULL" : row["TokenID"].ToString();

                    sQuery = "UPDATE Tree SET Label = '" + sName + "', TokenID = " + sToken + ", Status = " + sStatus +
                        ", AvailableForPartsOnlyDealer = " + sAvail + " WHERE ID = " + row["TreeID"].ToString();

                    SqlCommand Cmd = new SqlCommand(sQuery, m_Conn, m_Trans);
                    Cmd.ExecuteNonQuery();
                }
            }
        }


        /// <summary>
        /// Builds the content under each brand's spacer in three phases. First it finds existing
        /// spacer rows to reuse their IDs. Next it attaches NodeStringNode trees bound to the
        /// brand. Last it adds parts that have a brand but no catalog, and it writes the spacer and
        /// its subtree only when something landed in it.
        /// </summary>
        private void BuildBrandChildren()
        {
            Dictionary<int, BaseTreeNode> Parents = new Dictionary<int,BaseTreeNode>();
            // Reusing an existing spacer ID matters because DeleteOldTree keeps spacer rows. Their
            // window links therefore stay attached to the same ID.
            DataTable dt = QueryTable("SELECT ID, ParentID FROM Tree WHERE ParentID IN (SELECT TreeID FROM Brands) AND Type = " + ((int)PartTreeType.Spacer).ToString());
            foreach (DataRow dr in dt.Rows)
            {
                int iParentID = Convert.ToInt32(dr["ParentID"]);
                // Only the first spacer row found per brand is used. Any others stay in Tree
                // untouched.
                if (!Parents.ContainsKey(iParentID))
                {
                    BaseTreeNode node = new BaseTreeNode();
                    node.TreeID = Convert.ToInt32(dr["ID"]);
                    node.ParentTreeID = iParentID;
                    node.Type = PartTreeType.Spacer;
                    Parents[iParentID] = node;
                }
            }

            // NodeStringNode rows bound to a brand become FreeFormRoot children of that brand's
            // spacer, each with its own NodeStringNode subtree.
            dt = QueryTable("SELECT NSN.NodeStringNodeID, NSN.NodeStringName AS NAME, NSN.ImageLocation, NSN.ImageToolTip, NSN.QuestionName, NSN.TreeID As NSN_Tree_ID, Brands.TreeID FROM NodeStringNode AS NSN INNER JOIN Brands ON NSN.NodeStringBrandID = Brands.ID");
            foreach (DataRow dr in dt.Rows)
            {
                int iParentID = Convert.ToInt32(dr["TreeID"]);
                int iTreeID = -1;
                // A NULL TreeID turns into an empty string. TryParse then fails and sets iTreeID
                // to 0 rather than keeping -1, so the "> 0" test below sends it down the
                // allocation path.
                Int32.TryParse(dr["NSN_Tree_ID"].ToString(), out iTreeID);
                int iNodeStringNodeID = Convert.ToInt32(dr["NodeStringNodeID"]);
                BaseTreeNode ParentNode;
                if (!Parents.TryGetValue(iParentID, out ParentNode))
                {
                    ParentNode = new BaseTreeNode();
                    // The brand has no spacer row yet. A new ID is allocated and stored, so later
                    // NodeStringNode rows for the same brand share it.
                    ParentNode.TreeID = m_iNextTreeID++;

                    ParentNode.ParentTreeID = iParentID;
                    ParentNode.Type = PartTreeType.Spacer;
                    Parents[iParentID] = ParentNode;
                }
                string sName = dr["Name"].ToString();
                // When two NodeStringNode rows under one brand have the same name, the first one
                // wins. The later row and its whole subtree are skipped.
                if (!ParentNode.Children.ContainsKey(sName))
                {

                    BaseTreeNode node = new BaseTreeNode(sName, PartTreeType.FreeFormRoot);
                    // Keeping the stored TreeID ties the node to the Tree row that DeleteOldTree
                    // preserved, and to that row's window links.
                    if (iTreeID > 0)
                    {
                        node.TreeID = iTreeID;
                    }
                    else
                    {
                        // The new ID is written back to NodeStringNode inside the transaction, so
                        // the next rebuild reuses it. DeleteOldTree will also keep that row.
                        node.TreeID = m_iNextTreeID++;
                        SqlCommand UpdateCmd = new SqlCommand();
                        UpdateCmd.CommandText = "UPDATE NodeStringNode SET TreeID = @TreeID WHERE NodeStringNodeID = @NodeStringNodeID";
                        UpdateCmd.Connection = this.m_Conn;
                        UpdateCmd.Transaction = this.m_Trans;
                        SqlParameter ParamTreeID = new SqlParameter("@TreeID",System.Data.SqlDbType.Int);
                        ParamTreeID.Value = node.TreeID;
                        UpdateCmd.Parameters.Add(ParamTreeID);
                        SqlParameter ParamNodeStringNodeID = new SqlParameter("@NodeStringNodeID",System.Data.SqlDbType.Int);
                        ParamNodeStringNodeID.Value = iNodeStringNodeID;
                        UpdateCmd.Parameters.Add(ParamNodeStringNodeID);
                        UpdateCmd.ExecuteNonQuery();
                    }
                    node.ImagePath = dr["ImageLocation"] != DBNull.Value ? dr["ImageLocation"].ToString() : string.Empty;
                    node.ImageTooltip = dr["ImageToolTip"] != DBNull.Value ? dr["ImageToolTip"].ToString() : string.Empty;
                    node.QuestionName = dr["QuestionName"] != DBNull.Value ? dr["QuestionName"].ToString() : string.Empty;
                    node.ParentTreeID = ParentNode.TreeID;
                    ParentNode.Children[sName] = node;
                    // NodeStringNodeID is the key its children use in NodeStringParentID.
                    BuildNodeStringNodeChildren(node, Convert.ToInt32(dr["NodeStringNodeID"]));
                }
            }

            // Runs after the NodeStringNode phase, so BuildChildren finds the
            // NodeStringNode-backed nodes by name and hangs parts under them. Their existing
            // TreeIDs are reused instead of new nodes being created.
            dt = QueryTable("SELECT ID, TreeID FROM Brands");
            foreach (DataRow dr in dt.Rows)
            {
                // Every brand has a TreeID here because SyncBrandsToTree ran first.
                // Convert.ToInt32 would throw on a NULL.
                int iTreeID = Convert.ToInt32(dr["TreeID"]);
                BaseTreeNode ParentNode;
                Parents.TryGetValue(iTreeID, out ParentNode);
                if (ParentNode == null)
                {
                    // This spacer is not stored in Parents. If it stays empty, the allocated ID is
                    // never written and that number is skipped.
                    ParentNode = new BaseTreeNode();
                    ParentNode.TreeID = m_iNextTreeID++;
                    ParentNode.ParentTreeID = iTreeID;
                    ParentNode.Type = PartTreeType.Spacer;
                }
                // Only parts with no catalog are attached at brand level. Parts with a catalog are
                // handled by BuildCatalogChildren.
                BuildChildren("WHERE CatalogID is null AND BrandID = "+dr["ID"].ToString(), ParentNode);
                if (ParentNode.Children.Count > 0 || ParentNode.PartChildren.Count > 0)
                {
                    // InsertTreeRecord skips IDs that already exist, so a reused spacer row keeps
                    // its current label and flags. The label only applies to a newly created
                    // spacer.
                    InsertTreeRecord(ParentNode.TreeID, ALL_CATALOGS_NODE_LABEL, iTreeID, PartTreeType.Spacer, string.Empty, string.Empty, string.Empty);
                    SaveChildren(ParentNode);
                }
                if (ProgressTick != null)
                {
                    ProgressTick(++m_iCurrentTick, m_iTotalTicks);
                }
            }
        }

        /// <summary>
        /// Same three phases as BuildBrandChildren, one level down. Spacers hang under catalog Tree
        /// rows, and the parts attached are those with a catalog but no product.
        /// </summary>
        private void BuildCatalogChildren()
        {
            Dictionary<int, BaseTreeNode> Parents = new Dictionary<int, BaseTreeNode>();
            // Finds an existing spacer under each catalog so its ID and window links carry over.
            DataTable dt = QueryTable("SELECT ID, ParentID FROM Tree WHERE ParentID IN (SELECT TreeID FROM Catalogs) AND Type = " + ((int)PartTreeType.Spacer).ToString());
            foreach (DataRow dr in dt.Rows)
            {
                int iParentID = Convert.ToInt32(dr["ParentID"]);
                if (!Parents.ContainsKey(iParentID))
                {
                    BaseTreeNode node = new BaseTreeNode();
                    node.TreeID = Convert.ToInt32(dr["ID"]);
                    node.ParentTreeID = iParentID;
                    node.Type = PartTreeType.Spacer;
                    Parents[iParentID] = node;
                }
            }

            dt = QueryTable("SELECT NSN.NodeStringNodeID, NSN.NodeStringName AS Name, NSN.ImageLocation, NSN.ImageToolTip, NSN.QuestionName, NSN.TreeID As NSN_Tree_ID, Catalogs.TreeID FROM NodeStringNode AS NSN INNER JOIN Catalogs ON NSN.NodeStringCatalogID = Catalogs.ID");
            foreach (DataRow dr in dt.Rows)
            {
                int iParentID = Convert.ToInt32(dr["TreeID"]);
                int iTreeID = -1;
                // A NULL TreeID parses to 0 and takes the allocation branch below.
                Int32.TryParse(dr["NSN_Tree_ID"].ToString(), out iTreeID);
                int iNodeStringNodeID = Convert.ToInt32(dr["NodeStringNodeID"]);
                BaseTreeNode ParentNode;
                if (!Parents.TryGetValue(iParentID, out ParentNode))
                {
                    ParentNode = new BaseTreeNode();
                    ParentNode.TreeID = m_iNextTreeID++;

                    ParentNode.ParentTreeID = iParentID;
                    ParentNode.Type = PartTreeType.Spacer;
                    Parents[iParentID] = ParentNode;
                }
                string sName = dr["Name"].ToString();
                // The first NodeStringNode row with a given name under a catalog wins. Later
                // same-name rows are skipped with their subtrees.
                if (!ParentNode.Children.ContainsKey(sName))
                {


                    BaseTreeNode node = new BaseTreeNode(sName, PartTreeType.FreeFormRoot);
                    if (iTreeID > 0)
                    {
                        node.TreeID = iTreeID;
                    }
                    else
                    {
                        // The allocated ID is stored back on NodeStringNode, so future rebuilds
                        // keep this row and ID.
                        node.TreeID = m_iNextTreeID++;
                        SqlCommand UpdateCmd = new SqlCommand();
                        UpdateCmd.CommandText = "UPDATE NodeStringNode SET TreeID = @TreeID WHERE NodeStringNodeID = @NodeStringNodeID";
                        UpdateCmd.Connection = this.m_Conn;
                        UpdateCmd.Transaction = this.m_Trans;
                        SqlParameter ParamTreeID = new SqlParameter("@TreeID", System.Data.SqlDbType.Int);
                        UpdateCmd.Parameters.Add(ParamTreeID);
                        ParamTreeID.Value = node.TreeID;
                        SqlParameter ParamNodeStringNodeID = new SqlParameter("@NodeStringNodeID", System.Data.SqlDbType.Int);
                        UpdateCmd.Parameters.Add(ParamNodeStringNodeID);
                        ParamNodeStringNodeID.Value = iNodeStringNodeID;
                        UpdateCmd.ExecuteNonQuery();
                    }
                    node.ImagePath = dr["ImageLocation"] != DBNull.Value ? dr["ImageLocation"].ToString() : string.Empty;
                    node.ImageTooltip = dr["ImageToolTip"] != DBNull.Value ? dr["ImageToolTip"].ToString() : string.Empty;
                    node.QuestionName = dr["QuestionName"] != DBNull.Value ? dr["QuestionName"].ToString() : string.Empty;

                    node.ParentTreeID = ParentNode.TreeID;
                    ParentNode.Children[sName] = node;
                    BuildNodeStringNodeChildren(node, Convert.ToInt32(dr["NodeStringNodeID"]));
                }
            }

            dt = QueryTable("SELECT ID, TreeID FROM Catalogs");
            foreach (DataRow dr in dt.Rows)
            {
                // Catalog TreeIDs exist here because SyncCatalogsToTree ran earlier.
                int iTreeID = Convert.ToInt32(dr["TreeID"]);
                BaseTreeNode ParentNode;
                Parents.TryGetValue(iTreeID, out ParentNode);
                if (ParentNode == null)
                {
                    ParentNode = new BaseTreeNode();
                    ParentNode.TreeID = m_iNextTreeID++;
                    ParentNode.ParentTreeID = iTreeID;
                    ParentNode.Type = PartTreeType.Spacer;
                }
                // Picks parts that have this catalog but no product.
                BuildChildren("WHERE ProductID is null AND CatalogID = "+dr["ID"].ToString(), ParentNode);
                // Empty spacers are not written. Only spacers holding parts or child nodes get a
                // Tree row and a saved subtree.
                if (ParentNode.Children.Count > 0 || ParentNode.PartChildren.Count > 0)
                {
                    InsertTreeRecord(ParentNode.TreeID, ALL_PRODUCTS_NODE_LABEL, iTreeID, PartTreeType.Spacer, string.Empty, string.Empty, string.Empty);
                    SaveChildren(ParentNode);
                }

                if (ProgressTick != null)
                {
                    ProgressTick(++m_iCurrentTick, m_iTotalTicks);
                }
            }
        }

        /// <summary>
        /// Same three phases as BuildCatalogChildren, one level down. Parts with a product but no
        /// style/shape go under the product's spacer.
        /// </summary>
        private void BuildProductChildren()
        {
            Dictionary<int, BaseTreeNode> Parents = new Dictionary<int, BaseTreeNode>();
            // Existing spacers under product rows are reused so their IDs and window links
            // survive.
            DataTable dt = QueryTable("SELECT ID, ParentID FROM Tree WHERE ParentID IN (SELECT TreeID FROM Products) AND Type = " + ((int)PartTreeType.Spacer).ToString());
            foreach (DataRow dr in dt.Rows)
            {
                int iParentID = Convert.ToInt32(dr["ParentID"]);
                if (!Parents.ContainsKey(iParentID))
                {
                    BaseTreeNode node = new BaseTreeNode();
                    node.TreeID = Convert.ToInt32(dr["ID"]);
                    node.ParentTreeID = iParentID;
                    node.Type = PartTreeType.Spacer;
                    Parents[iParentID] = node;
                }
            }

            dt = QueryTable("SELECT NSN.NodeStringNodeID, NSN.NodeStringName AS Name, NSN.ImageLocation, NSN.ImageToolTip, NSN.QuestionName, NSN.TreeID As NSN_Tree_ID, Products.TreeID FROM NodeStringNode AS NSN INNER JOIN Products ON NSN.NodeStringProductID = Products.ID");
            foreach (DataRow dr in dt.Rows)
            {
                int iParentID = Convert.ToInt32(dr["TreeID"]);
                int iTreeID = -1;
                // A NULL TreeID parses to 0 and leads to a new ID below.
                Int32.TryParse(dr["NSN_Tree_ID"].ToString(), out iTreeID);
                int iNodeStringNodeID = Convert.ToInt32(dr["NodeStringNodeID"]);
                BaseTreeNode ParentNode;
                if (!Parents.TryGetValue(iParentID, out ParentNode))
                {
                    ParentNode = new BaseTreeNode();
                    ParentNode.TreeID = m_iNextTreeID++;

                    ParentNode.ParentTreeID = iParentID;
                    ParentNode.Type = PartTreeType.Spacer;
                    Parents[iParentID] = ParentNode;
                }
                string sName = dr["Name"].ToString();
                // The first same-name NodeStringNode row under a product wins. Later ones are
                // skipped with their subtrees.
                if (!ParentNode.Children.ContainsKey(sName))
                {

                    BaseTreeNode node = new BaseTreeNode(sName, PartTreeType.FreeFormRoot);
                    if (iTreeID > 0)
                    {
                        node.TreeID = iTreeID;
                    }
                    else
                    {
                        // The new ID is persisted to NodeStringNode so the row survives
                        // DeleteOldTree next time.
                        node.TreeID = m_iNextTreeID++;
                        SqlCommand UpdateCmd = new SqlCommand();
                        UpdateCmd.CommandText = "UPDATE NodeStringNode SET TreeID = @TreeID WHERE NodeStringNodeID = @NodeStringNodeID";
                        UpdateCmd.Connection = this.m_Conn;
                        UpdateCmd.Transaction = this.m_Trans;
                        SqlParameter ParamTreeID = new SqlParameter("@TreeID", System.Data.SqlDbType.Int);
                        UpdateCmd.Parameters.Add(ParamTreeID);
                        ParamTreeID.Value = node.TreeID;
                        SqlParameter ParamNodeStringNodeID = new SqlParameter("@NodeStringNodeID", System.Data.SqlDbType.Int);
                        UpdateCmd.Parameters.Add(ParamNodeStringNodeID);
                        ParamNodeStringNodeID.Value = iNodeStringNodeID;
                        UpdateCmd.ExecuteNonQuery();
                    }
                    node.ImagePath = dr["ImageLocation"] != DBNull.Value ? dr["ImageLocation"].ToString() : string.Empty;
                    node.ImageTooltip = dr["ImageToolTip"] != DBNull.Value ? dr["ImageToolTip"].ToString() : string.Empty;
                    node.QuestionName = dr["QuestionName"] != DBNull.Value ? dr["QuestionName"].ToString() : string.Empty;

                    node.ParentTreeID = ParentNode.TreeID;
                    ParentNode.Children[sName] = node;
                    BuildNodeStringNodeChildren(node, Convert.ToInt32(dr["NodeStringNodeID"]));
                }
            }

            dt = QueryTable("SELECT ID, TreeID FROM Products");
            foreach (DataRow dr in dt.Rows)
            {
                int iTreeID = Convert.ToInt32(dr["TreeID"]);
                BaseTreeNode ParentNode;
                Parents.TryGetValue(iTreeID, out ParentNode);
                if (ParentNode == null)
                {
                    ParentNode = new BaseTreeNode();
                    ParentNode.TreeID = m_iNextTreeID++;
                    ParentNode.ParentTreeID = iTreeID;
                    ParentNode.Type = PartTreeType.Spacer;
                }
                // Picks parts that have this product but no style/shape.
                BuildChildren("WHERE StyleShapeID is null AND ProductID = "+dr["ID"].ToString(), ParentNode);

                // Only a non-empty spacer gets its Tree row and subtree written.
                if (ParentNode.Children.Count > 0 || ParentNode.PartChildren.Count > 0)
                {
                    InsertTreeRecord(ParentNode.TreeID, ALL_STYLES_NODE_LABEL, iTreeID, PartTreeType.Spacer, string.Empty, string.Empty, string.Empty);
                    SaveChildren(ParentNode);
                }

                if (ProgressTick != null)
                {
                    ProgressTick(++m_iCurrentTick, m_iTotalTicks);
                }
            }
        }

        /// <summary>
        /// Style/shape level, with no spacer. The style/shape's own Tree row is the parent of its
        /// NodeStringNode roots and of every part that has this StyleShapeID, wherever the part's
        /// other IDs point.
        /// </summary>
        private void BuildStyleChildren()
        {
            Dictionary<int, BaseTreeNode> Parents = new Dictionary<int, BaseTreeNode>();

            DataTable dt = QueryTable("SELECT NSN.NodeStringNodeID, NSN.NodeStringName AS Name, NSN.ImageLocation, NSN.ImageToolTip, NSN.QuestionName, NSN.TreeID As NSN_Tree_ID, StylesShapes.TreeID FROM NodeStringNode AS NSN INNER JOIN StylesShapes ON NSN.NodeStringStyleShapeID = StylesShapes.ID");
            foreach (DataRow dr in dt.Rows)
            {
                int iParentID = Convert.ToInt32(dr["TreeID"]);
                int iTreeID = -1;
                // A NULL TreeID parses to 0 and is treated as not yet assigned.
                Int32.TryParse(dr["NSN_Tree_ID"].ToString(), out iTreeID);
                int iNodeStringNodeID = Convert.ToInt32(dr["NodeStringNodeID"]);
                BaseTreeNode ParentNode;
                // The parent node takes the style/shape's TreeID itself, so children are written
                // directly under the existing style/shape row.
                if (!Parents.TryGetValue(iParentID, out ParentNode))
                {
                    ParentNode = new BaseTreeNode();
                    ParentNode.TreeID = iParentID;

                    ParentNode.Type = PartTreeType.StyleShape;
                    Parents[iParentID] = ParentNode;
                }
                string sName = dr["Name"].ToString();
                // The first same-name NodeStringNode row under a style/shape wins. Later ones are
                // skipped with their subtrees.
                if (!ParentNode.Children.ContainsKey(sName))
                {

                    BaseTreeNode node = new BaseTreeNode(sName, PartTreeType.FreeFormRoot);
                    if (iTreeID > 0)
                    {
                        node.TreeID = iTreeID;
                    }
                    else
                    {
                        // The new ID is written back to NodeStringNode within the transaction.
                        node.TreeID = m_iNextTreeID++;
                        SqlCommand UpdateCmd = new SqlCommand();
                        UpdateCmd.CommandText = "UPDATE NodeStringNode SET TreeID = @TreeID WHERE NodeStringNodeID = @NodeStringNodeID";
                        UpdateCmd.Connection = this.m_Conn;
                        UpdateCmd.Transaction = this.m_Trans;
                        SqlParameter ParamTreeID = new SqlParameter("@TreeID", System.Data.SqlDbType.Int);
                        UpdateCmd.Parameters.Add(ParamTreeID);
                        ParamTreeID.Value = node.TreeID;
                        SqlParameter ParamNodeStringNodeID = new SqlParameter("@NodeStringNodeID", System.Data.SqlDbType.Int);
                        UpdateCmd.Parameters.Add(ParamNodeStringNodeID);
                        ParamNodeStringNodeID.Value = iNodeStringNodeID;
                        UpdateCmd.ExecuteNonQuery();
                    }
                    node.ImagePath = dr["ImageLocation"] != DBNull.Value ? dr["ImageLocation"].ToString() : string.Empty;
                    node.ImageTooltip = dr["ImageToolTip"] != DBNull.Value ? dr["ImageToolTip"].ToString() : string.Empty;
                    node.QuestionName = dr["QuestionName"] != DBNull.Value ? dr["QuestionName"].ToString() : string.Empty;

                    node.ParentTreeID = ParentNode.TreeID;
                    ParentNode.Children[sName] = node;
                    BuildNodeStringNodeChildren(node, Convert.ToInt32(dr["NodeStringNodeID"]));
                }
            }

            dt = QueryTable("SELECT ID, TreeID FROM StylesShapes");
            foreach (DataRow dr in dt.Rows)
            {
                // Style/shape TreeIDs exist because SyncStylesShapesToTree ran earlier.
                int iTreeID = Convert.ToInt32(dr["TreeID"]);
                BaseTreeNode ParentNode;
                Parents.TryGetValue(iTreeID, out ParentNode);
                if (ParentNode == null)
                {
                    ParentNode = new BaseTreeNode();
                    ParentNode.TreeID = iTreeID;
                    ParentNode.Type = PartTreeType.StyleShape;
                }
                string sID = dr["ID"].ToString();
                // Filters on StyleShapeID alone, with no null checks on other columns.
                BuildChildren("WHERE StyleShapeID = " + sID, ParentNode);
                if (ParentNode.Children.Count > 0 || ParentNode.PartChildren.Count > 0)
                {
                    // No InsertTreeRecord here: the parent row is the style/shape row that
                    // SyncStylesShapesToTree already wrote.
                    SaveChildren(ParentNode);
                }

                if (ProgressTick != null)
                {
                    ProgressTick(++m_iCurrentTick, m_iTotalTicks);
                }
            }
        }

        /// <summary>
        /// Loads the direct NodeStringNode children of ParentID as FreeForm nodes under
        /// NodeStringRoot. It finishes the whole level before recursing into each new child. A
        /// child whose name already exists under NodeStringRoot is skipped, along with its subtree.
        /// </summary>
        private void BuildNodeStringNodeChildren(BaseTreeNode NodeStringRoot, int ParentID)
        {
            Dictionary<int, BaseTreeNode> Parents = new Dictionary<int, BaseTreeNode>();
            // QueryTable is needed because UPDATE commands run while these rows are iterated.
            DataTable dt = QueryTable("SELECT NodeStringNodeID, NodeStringName AS Name, ImageLocation, ImageToolTip, TreeID As NSN_Tree_ID, QuestionName FROM NodeStringNode WHERE NodeStringParentID = " + ParentID.ToString());
            foreach (DataRow dr in dt.Rows)
            {
                int iTreeID = -1;
                // A NULL TreeID gives an empty string, so TryParse yields 0 and a new ID is
                // allocated.
                Int32.TryParse(dr["NSN_Tree_ID"].ToString(), out iTreeID);
                int iNodeStringNodeID = Convert.ToInt32(dr["NodeStringNodeID"]);
                string sName = dr["Name"].ToString();
                if (!NodeStringRoot.Children.ContainsKey(sName))
                {
                    BaseTreeNode node = new BaseTreeNode(sName, PartTreeType.FreeForm);
                    if (iTreeID > 0)
                    {
                        node.TreeID = iTreeID;
                    }
                    else
                    {
                        // The allocated ID is written back so the Tree row is kept and reused on
                        // the next rebuild.
                        node.TreeID = m_iNextTreeID++;
                        SqlCommand UpdateCmd = new SqlCommand();
                        UpdateCmd.CommandText = "UPDATE NodeStringNode SET TreeID = @TreeID WHERE NodeStringNodeID = @NodeStringNodeID";
                        UpdateCmd.Connection = this.m_Conn;
                        UpdateCmd.Transaction = this.m_Trans;
                        SqlParameter ParamTreeID = new SqlParameter("@TreeID", System.Data.SqlDbType.Int);
                        UpdateCmd.Parameters.Add(ParamTreeID);
                        ParamTreeID.Value = node.TreeID;
                        SqlParameter ParamNodeStringNodeID = new SqlParameter("@NodeStringNodeID", System.Data.SqlDbType.Int);
                        UpdateCmd.Parameters.Add(ParamNodeStringNodeID);
                        ParamNodeStringNodeID.Value = iNodeStringNodeID;
                        UpdateCmd.ExecuteNonQuery();
                    }
                    node.ImagePath = dr["ImageLocation"] != DBNull.Value ? dr["ImageLocation"].ToString() : string.Empty;
                    node.ImageTooltip = dr["ImageToolTip"] != DBNull.Value ? dr["ImageToolTip"].ToString() : string.Empty;
                    node.QuestionName = dr["QuestionName"] != DBNull.Value ? dr["QuestionName"].ToString() : string.Empty;

                    node.ParentTreeID = NodeStringRoot.TreeID;
                    NodeStringRoot.Children[sName] = node;
                    // Keyed by NodeStringNodeID so the recursion can query each new node's
                    // children by that ID.
                    Parents[Convert.ToInt32(dr["NodeStringNodeID"])] = node;
                }
            }
            foreach (KeyValuePair<int, BaseTreeNode> kv in Parents)
            {
                BuildNodeStringNodeChildren(kv.Value, kv.Key);
            }
        }


        /// <summary>
        /// Writes a node's subtree depth-first. It inserts the Tree2Parts links for the node's own
        /// parts, then the Tree rows for all direct children, then recurses into each child. The
        /// parent node's own Tree row must already exist or be inserted by the caller.
        /// </summary>
        private void SaveChildren(BaseTreeNode Parent)
        {
            string sParentID = Parent.TreeID.ToString();

            SqlCommand Cmd = new SqlCommand();
            Cmd.Connection = m_Conn;
            Cmd.Transaction = m_Trans;

            foreach (int PartID in Parent.PartChildren)
            {
                // Tree2Parts was truncated in DeleteOldTree, so every link is inserted fresh. A
                // part listed twice under one node would be inserted twice.
                Cmd.CommandText = "INSERT INTO Tree2Parts (TreeID,PartID) VALUES (" + sParentID + "," + PartID.ToString() + ")";
                Cmd.ExecuteNonQuery();
            }
            foreach (BaseTreeNode node in Parent.Children.Values)
            {
                // InsertTreeRecord skips IDs that already exist, so rows kept for
                // NodeStringNode-backed nodes are not duplicated and keep their stored values.
                InsertTreeRecord(node.TreeID, node.Name, Parent.TreeID, node.Type, node.ImagePath, node.ImageTooltip, node.QuestionName);
            }
            foreach (BaseTreeNode node in Parent.Children.Values)
            {
                SaveChildren(node);
            }
        }

        /// <summary>
        /// Where is appended to the query as given, so it must start with WHERE. Parts with a blank
        /// or NULL NodeString attach directly to SpacerNode. Otherwise the string is split on '|'
        /// and each trimmed segment is found or created as a nested child: the first as
        /// FreeFormRoot, the rest as FreeForm. The part attaches to the last segment. Example:
        /// "Doors | Hinges|Left" builds Doors &gt; Hinges &gt; Left, with the part under Left.
        /// </summary>
        private void BuildChildren(string Where, BaseTreeNode SpacerNode)
        {
            SqlCommand Cmd = new SqlCommand("SELECT ID, NodeString FROM Parts " + Where + " ORDER BY NodeString", m_Conn, m_Trans);
            // The reader can stay open through the loop because CreateOrFindChild only touches
            // memory and issues no commands on the connection.
            SqlDataReader dr = Cmd.ExecuteReader();
            while (dr.Read())
            {
                int PartID = (int) dr["ID"];
                string sNodeString = string.Empty;
                if (dr["NodeString"] != DBNull.Value)
                {
                    sNodeString = ((string) dr["NodeString"]).Trim();
                }
                if (sNodeString.Length == 0)
                {
                    SpacerNode.PartChildren.Add(PartID);
                }
                else
                {
                    // Consecutive pipes produce an empty segment, which becomes a child whose name
                    // is the empty string.
                    string[] sNames = sNodeString.Split("|".ToCharArray());
                    BaseTreeNode ParentNode = CreateOrFindChild(sNames[0].Trim(), SpacerNode, PartTreeType.FreeFormRoot);
                    for (int i = 1; i < sNames.Length; i++)
                    {
                        ParentNode = CreateOrFindChild(sNames[i].Trim(), ParentNode, PartTreeType.FreeForm);
                    }
                    ParentNode.PartChildren.Add(PartID);
                }
            }
            dr.Close();
        }

        /// <summary>
        /// Returns the existing same-name child unchanged, keeping its type even when ChildType
        /// differs. Only a newly created child gets the next ID and this parent's TreeID.
        /// </summary>
        private BaseTreeNode CreateOrFindChild(string ChildName, BaseTreeNode ParentNode, PartTreeType ChildType)
        {
            BaseTreeNode ChildNode = null;
            if (!ParentNode.Children.TryGetValue(ChildName, out ChildNode))
            {
                ChildNode = new BaseTreeNode(ChildName, ChildType);
                ChildNode.TreeID = m_iNextTreeID++;
                ChildNode.ParentTreeID = ParentNode.TreeID;
                ParentNode.Children.Add(ChildName, ChildNode);
            }
            return ChildNode;
        }

        /// <summary>
        /// Upserts one root Tree row (ParentID 0) per brand, copying label, flags, token, image,
        /// question and inheritance columns. A brand without a TreeID gets a new ID and an INSERT,
        /// and the ID is then written back to Brands. A brand with a TreeID gets an UPDATE of that
        /// row. Parameters are built once and only their values change per row.
        /// </summary>
        private void SyncBrandsToTree()
        {
            SqlCommand InsertCmd = new SqlCommand();
            InsertCmd.Connection = m_Conn;
            InsertCmd.Transaction = m_Trans;
            SqlParameter ID = new SqlParameter("@ID", System.Data.SqlDbType.Int);
            ID.Direction = System.Data.ParameterDirection.InputOutput;
            InsertCmd.Parameters.Add(ID);
            SqlParameter Label = new SqlParameter("@Label", System.Data.SqlDbType.VarChar, 50);
            InsertCmd.Parameters.Add(Label);
            SqlParameter Type = new SqlParameter("@Type", System.Data.SqlDbType.TinyInt);
            // Fixed for every row, since all rows written here are brands.
            Type.Value = Convert.ToInt16(PartTreeType.Brand);
            InsertCmd.Parameters.Add(Type);
            SqlParameter Avail = new SqlParameter("@AvailableForPartsOnlyDealer", System.Data.SqlDbType.Bit);
            InsertCmd.Parameters.Add(Avail);
            SqlParameter Status = new SqlParameter("@Status", System.Data.SqlDbType.Bit);
            InsertCmd.Parameters.Add(Status);
            SqlParameter Token = new SqlParameter("@TokenID", System.Data.SqlDbType.Int);
            InsertCmd.Parameters.Add(Token);
            SqlParameter ImagePath = new SqlParameter("@ImageLocation", System.Data.SqlDbType.VarChar, 254);
            InsertCmd.Parameters.Add(ImagePath);
            SqlParameter ImageTooltip = new SqlParameter("@ImageToolTip", System.Data.SqlDbType.VarChar, int.MaxValue);
            InsertCmd.Parameters.Add(ImageTooltip);
            SqlParameter QuestionName = new SqlParameter("@QuestionName", System.Data.SqlDbType.VarChar, 200);
            InsertCmd.Parameters.Add(QuestionName);
            SqlParameter InheritParentGroups = new SqlParameter("@InheritParentGroups", System.Data.SqlDbType.Bit);
            InsertCmd.Parameters.Add(InheritParentGroups);

            SqlCommand UpdateCmd = new SqlCommand();
            UpdateCmd.CommandText = "UPDATE Brands SET TreeID = @TreeID WHERE ID = @BrandID";
            UpdateCmd.Connection = m_Conn;
            UpdateCmd.Transaction = m_Trans;
            SqlParameter BrandID = new SqlParameter("@BrandID", System.Data.SqlDbType.Int);
            UpdateCmd.Parameters.Add(BrandID);
            SqlParameter TreeID = new SqlParameter("@TreeID", System.Data.SqlDbType.Int);
            UpdateCmd.Parameters.Add(TreeID);

            DataTable dt = QueryTable("SELECT ID, TreeID, BrandName as Name, ImageLocation, ImageToolTip, QuestionName, TokenID, Status, AvailableForPartsOnlyDealer, InheritParentGroups FROM Brands");
            foreach (DataRow dr in dt.Rows)
            {
                object oTreeID = dr["TreeID"];
                // The null check guards against the column value being a null reference as well as
                // DBNull.
                bool Insert = (oTreeID == null || oTreeID == DBNull.Value);
                if (Insert)
                {
                    oTreeID = m_iNextTreeID++;
                    // New brand: a freshly allocated ID with ParentID fixed at 0.
                    InsertCmd.CommandText = "INSERT INTO Tree (ID,ParentID,Label,Type,Status,AvailableForPartsOnlyDealer,TokenID,ImageLocation,ImageToolTip,QuestionName,InheritParentGroups) " +
                        "VALUES (@ID,0,@Label,@Type,@Status,@AvailableForPartsOnlyDealer,@TokenID,@ImageLocation,@ImageToolTip,@QuestionName, @InheritParentGroups)";
                }
                else
                {
                    InsertCmd.CommandText = "UPDATE Tree SET ParentID = 0, Label = @Label, Type = @Type, Status = @Status, AvailableForPartsOnlyDealer = @AvailableForPartsOnlyDealer, TokenID = @TokenID, ImageLocation = @ImageLocation, ImageToolTip = @ImageToolTip, QuestionName = @QuestionName, InheritParentGroups = @InheritParentGroups WHERE ID = @ID";
                }
                // Column values are passed as raw objects, so a DBNull in the source becomes a SQL
                // NULL in Tree.
                ID.Value = oTreeID;
                Label.Value = dr["Name"];
                Status.Value = dr["Status"];
                Avail.Value = dr["AvailableForPartsOnlyDealer"];
                Token.Value = dr["TokenID"];
                ImagePath.Value = dr["ImageLocation"];
                ImageTooltip.Value = dr["ImageToolTip"];
                QuestionName.Value = dr["QuestionName"];
                InheritParentGroups.Value = dr["InheritParentGroups"];
                InsertCmd.ExecuteNonQuery();

                // Runs for inserts and updates alike, so ProductGroupsToPartTree rows for this
                // brand always point at its current Tree ID.
                UpdatePrdouctGroupsToPartTreeID((int)oTreeID, (int)dr["ID"], "PartBrandID");

                // Only new brands need the write-back. Existing ones already hold this TreeID.
                if (Insert)
                {
                    BrandID.Value = dr["ID"];
                    TreeID.Value = oTreeID;
                    UpdateCmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Upserts one Tree row per catalog, parented under its brand's Tree row. New catalogs get
        /// an ID that is written back to Catalogs. The inner join skips catalogs whose brand row is
        /// missing.
        /// </summary>
        private void SyncCatalogsToTree()
        {
            SqlCommand InsertCmd = new SqlCommand();
            InsertCmd.Connection = m_Conn;
            InsertCmd.Transaction = m_Trans;
            SqlParameter ID = new SqlParameter("@ID", System.Data.SqlDbType.Int);
            ID.Direction = System.Data.ParameterDirection.InputOutput;
            InsertCmd.Parameters.Add(ID);
            SqlParameter ParentID = new SqlParameter("@ParentID", System.Data.SqlDbType.Int);
            InsertCmd.Parameters.Add(ParentID);
            SqlParameter Type = new SqlParameter("@Type", System.Data.SqlDbType.TinyInt);
            Type.Value = Convert.ToInt16(PartTreeType.Catalog);
            InsertCmd.Parameters.Add(Type);
            SqlParameter Label = new SqlParameter("@Label", System.Data.SqlDbType.VarChar, 50);
            InsertCmd.Parameters.Add(Label);
            SqlParameter Avail = new SqlParameter("@AvailableForPartsOnlyDealer", System.Data.SqlDbType.Bit);
            InsertCmd.Parameters.Add(Avail);
            SqlParameter Status = new SqlParameter("@Status", System.Data.SqlDbType.Bit);
            InsertCmd.Parameters.Add(Status);
            SqlParameter Token = new SqlParameter("@TokenID", System.Data.SqlDbType.Int);
            InsertCmd.Parameters.Add(Token);
            SqlParameter ImagePath = new SqlParameter("@ImageLocation", System.Data.SqlDbType.VarChar, 254);
            InsertCmd.Parameters.Add(ImagePath);
            SqlParameter ImageTooltip = new SqlParameter("@ImageToolTip", System.Data.SqlDbType.VarChar, int.MaxValue);
            InsertCmd.Parameters.Add(ImageTooltip);
            SqlParameter QuestionName = new SqlParameter("@QuestionName", System.Data.SqlDbType.VarChar, 200);
            InsertCmd.Parameters.Add(QuestionName);
            SqlParameter InheritParentGroups = new SqlParameter("@InheritParentGroups", System.Data.SqlDbType.Bit);
            InsertCmd.Parameters.Add(InheritParentGroups);

            SqlCommand UpdateCmd = new SqlCommand();
            UpdateCmd.CommandText = "UPDATE Catalogs SET TreeID = @TreeID WHERE ID = @CatalogID";
            UpdateCmd.Connection = m_Conn;
            UpdateCmd.Transaction = m_Trans;
            SqlParameter CatalogID = new SqlParameter("@CatalogID", System.Data.SqlDbType.Int);
            UpdateCmd.Parameters.Add(CatalogID);
            SqlParameter TreeID = new SqlParameter("@TreeID", System.Data.SqlDbType.Int);
            UpdateCmd.Parameters.Add(TreeID);

            // ParentTreeID comes from Brands.TreeID, which SyncBrandsToTree has just filled for
            // any new brand.
            DataTable dt = QueryTable("SELECT Catalogs.ID as ID, Catalogs.CatalogName as Name, Brands.TreeID as ParentTreeID, Catalogs.ImageLocation, Catalogs.ImageToolTip, Catalogs.QuestionName, Catalogs.TreeID, Catalogs.Status, Catalogs.AvailableForPartsOnlyDealer, Catalogs.TokenID, Catalogs.InheritParentGroups FROM Catalogs INNER JOIN Brands ON Catalogs.BrandID = Brands.ID");
            foreach (DataRow dr in dt.Rows)
            {
                object oTreeID = dr["TreeID"];
                bool Insert = (oTreeID == null || oTreeID == DBNull.Value);
                if (Insert)
                {
                    oTreeID = m_iNextTreeID++;
                    InsertCmd.CommandText = "INSERT INTO Tree (ID,ParentID,Label,Type,Status,AvailableForPartsOnlyDealer,TokenID,ImageLocation,ImageToolTip,QuestionName, InheritParentGroups) " +
                        "VALUES (@ID,@ParentID,@Label,@Type,@Status,@AvailableForPartsOnlyDealer,@TokenID,@ImageLocation,@ImageToolTip,@QuestionName,@InheritParentGroups)";
                }
                else
                {
                    InsertCmd.CommandText = "UPDATE Tree SET ParentID = @ParentID, Label = @Label, Type = @Type, Status = @Status, AvailableForPartsOnlyDealer = @AvailableForPartsOnlyDealer, TokenID = @TokenID, ImageLocation = @ImageLocation, ImageToolTip = @ImageToolTip, QuestionName = @QuestionName, InheritParentGroups = @InheritParentGroups WHERE ID = @ID";
                }
                ID.Value = oTreeID;
                Label.Value = dr["Name"];
                // Set on both the INSERT and the UPDATE path, so a catalog moved to another brand
                // is re-parented in Tree.
                ParentID.Value = dr["ParentTreeID"];
                Status.Value = dr["Status"];
                Avail.Value = dr["AvailableForPartsOnlyDealer"];
                Token.Value = dr["TokenID"];
                ImagePath.Value = dr["ImageLocation"];
                ImageTooltip.Value = dr["ImageToolTip"];
                QuestionName.Value = dr["QuestionName"];
                InheritParentGroups.Value = dr["InheritParentGroups"];
                InsertCmd.ExecuteNonQuery();

                // ProductGroupsToPartTree rows for this catalog are pointed at its Tree ID on
                // every run.
                UpdatePrdouctGroupsToPartTreeID((int)oTreeID, (int)dr["ID"], "PartCatalogID");

                // Only a newly allocated ID is written back to Catalogs.
                if (Insert)
                {
                    CatalogID.Value = dr["ID"];
                    TreeID.Value = oTreeID;
                    UpdateCmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Upserts one Tree row per product under its catalog's Tree row, with the same
        /// insert/update split and write-back as the catalog sync. Products whose catalog row is
        /// missing are skipped by the inner join.
        /// </summary>
        private void SyncProductsToTree()
        {
            SqlCommand InsertCmd = new SqlCommand();
            InsertCmd.Connection = m_Conn;
            InsertCmd.Transaction = m_Trans;
            SqlParameter ID = new SqlParameter("@ID", System.Data.SqlDbType.Int);
            ID.Direction = System.Data.ParameterDirection.InputOutput;
            InsertCmd.Parameters.Add(ID);
            SqlParameter ParentID = new SqlParameter("@ParentID", System.Data.SqlDbType.Int);
            InsertCmd.Parameters.Add(ParentID);
            SqlParameter Type = new SqlParameter("@Type", System.Data.SqlDbType.TinyInt);
            Type.Value = Convert.ToInt16(PartTreeType.Product);
            InsertCmd.Parameters.Add(Type);
            SqlParameter Label = new SqlParameter("@Label", System.Data.SqlDbType.VarChar, 50);
            InsertCmd.Parameters.Add(Label);
            SqlParameter Avail = new SqlParameter("@AvailableForPartsOnlyDealer", System.Data.SqlDbType.Bit);
            InsertCmd.Parameters.Add(Avail);
            SqlParameter Status = new SqlParameter("@Status", System.Data.SqlDbType.Bit);
            InsertCmd.Parameters.Add(Status);
            SqlParameter Token = new SqlParameter("@TokenID", System.Data.SqlDbType.Int);
            InsertCmd.Parameters.Add(Token);
            SqlParameter ImagePath = new SqlParameter("@ImageLocation", System.Data.SqlDbType.VarChar, 254);
            InsertCmd.Parameters.Add(ImagePath);
            SqlParameter ImageTooltip = new SqlParameter("@ImageToolTip", System.Data.SqlDbType.VarChar, int.MaxValue);
            InsertCmd.Parameters.Add(ImageTooltip);
            SqlParameter QuestionName = new SqlParameter("@QuestionName", System.Data.SqlDbType.VarChar, 200);
            InsertCmd.Parameters.Add(QuestionName);
            SqlParameter InheritParentGroups = new SqlParameter("@InheritParentGroups", System.Data.SqlDbType.Bit);
            InsertCmd.Parameters.Add(InheritParentGroups);

            SqlCommand UpdateCmd = new SqlCommand();
            UpdateCmd.CommandText = "UPDATE Products SET TreeID = @TreeID WHERE ID = @ProductID";
            UpdateCmd.Connection = m_Conn;
            UpdateCmd.Transaction = m_Trans;
            SqlParameter ProductID = new SqlParameter("@ProductID", System.Data.SqlDbType.Int);
            UpdateCmd.Parameters.Add(ProductID);
            SqlParameter TreeID = new SqlParameter("@TreeID", System.Data.SqlDbType.Int);
            UpdateCmd.Parameters.Add(TreeID);

            // ParentTreeID comes from Catalogs.TreeID, which SyncCatalogsToTree has just filled.
            DataTable dt = QueryTable("SELECT Products.ID as ID, Products.ProductName as Name, Catalogs.TreeID as ParentTreeID, Products.ImageLocation, Products.ImageToolTip, Products.QuestionName, Products.TreeID, Products.Status, Products.AvailableForPartsOnlyDealer, Products.TokenID, Products.ImageLocation, Products.ImageToolTip, Products.QuestionName, Products.InheritParentGroups FROM Products INNER JOIN Catalogs ON Products.CatalogID = Catalogs.ID");
            foreach (DataRow dr in dt.Rows)
            {
                object oTreeID = dr["TreeID"];
                bool Insert = (oTreeID == null || oTreeID == DBNull.Value);
                if (Insert)
                {
                    oTreeID = m_iNextTreeID++;
                    InsertCmd.CommandText = "INSERT INTO Tree (ID,ParentID,Label,Type,Status,AvailableForPartsOnlyDealer,TokenID,ImageLocation,ImageToolTip,QuestionName,InheritParentGroups) " +
                        "VALUES (@ID,@ParentID,@Label,@Type,@Status,@AvailableForPartsOnlyDealer,@TokenID,@ImageLocation,@ImageToolTip,@QuestionName,@InheritParentGroups)";
                }
                else
                {
                    InsertCmd.CommandText = "UPDATE Tree SET ParentID = @ParentID, Label = @Label, Type = @Type, Status = @Status, AvailableForPartsOnlyDealer = @AvailableForPartsOnlyDealer, TokenID = @TokenID, ImageLocation = @ImageLocation, ImageToolTip = @ImageToolTip, QuestionName = @QuestionName, InheritParentGroups = @InheritParentGroups WHERE ID = @ID";
                }
                ID.Value = oTreeID;
                Label.Value = dr["Name"];
                // Applied on both paths, so moving a product to another catalog re-parents its
                // Tree row.
                ParentID.Value = dr["ParentTreeID"];
                Status.Value = dr["Status"];
                Avail.Value = dr["AvailableForPartsOnlyDealer"];
                Token.Value = dr["TokenID"];
                ImagePath.Value = dr["ImageLocation"];
                ImageTooltip.Value = dr["ImageToolTip"];
                QuestionName.Value = dr["QuestionName"];
                InheritParentGroups.Value = dr["InheritParentGroups"];
                InsertCmd.ExecuteNonQuery();

                // ProductGroupsToPartTree rows for this product are pointed at its Tree ID on
                // every run.
                UpdatePrdouctGroupsToPartTreeID((int)oTreeID, (int)dr["ID"], "PartProductID");

                if (Insert)
                {
                    ProductID.Value = dr["ID"];
                    TreeID.Value = oTreeID;
                    UpdateCmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Upserts one Tree row per style/shape under its product's Tree row. New rows get an ID
        /// that is written back to StylesShapes, and rows whose product is missing are skipped by
        /// the inner join.
        /// </summary>
        private void SyncStylesShapesToTree()
        {
            SqlCommand InsertCmd = new SqlCommand();
            InsertCmd.Connection = m_Conn;
            InsertCmd.Transaction = m_Trans;
            SqlParameter ID = new SqlParameter("@ID", System.Data.SqlDbType.Int);
            ID.Direction = System.Data.ParameterDirection.InputOutput;
            InsertCmd.Parameters.Add(ID);
            SqlParameter ParentID = new SqlParameter("@ParentID", System.Data.SqlDbType.Int);
            InsertCmd.Parameters.Add(ParentID);
            SqlParameter Type = new SqlParameter("@Type", System.Data.SqlDbType.TinyInt);
            Type.Value = Convert.ToInt16(PartTreeType.StyleShape);
            InsertCmd.Parameters.Add(Type);
            SqlParameter Label = new SqlParameter("@Label", System.Data.SqlDbType.VarChar, 50);
            InsertCmd.Parameters.Add(Label);
            SqlParameter Avail = new SqlParameter("@AvailableForPartsOnlyDealer", System.Data.SqlDbType.Bit);
            InsertCmd.Parameters.Add(Avail);
            SqlParameter Status = new SqlParameter("@Status", System.Data.SqlDbType.Bit);
            InsertCmd.Parameters.Add(Status);
            SqlParameter Token = new SqlParameter("@TokenID", System.Data.SqlDbType.Int);
            InsertCmd.Parameters.Add(Token);
            SqlParameter ImagePath = new SqlParameter("@ImageLocation", System.Data.SqlDbType.VarChar, 254);
            InsertCmd.Parameters.Add(ImagePath);
            SqlParameter ImageTooltip = new SqlParameter("@ImageToolTip", System.Data.SqlDbType.VarChar, int.MaxValue);
            InsertCmd.Parameters.Add(ImageTooltip);
            SqlParameter QuestionName = new SqlParameter("@QuestionName", System.Data.SqlDbType.VarChar, 200);
            InsertCmd.Parameters.Add(QuestionName);
            SqlParameter InheritParentGroups = new SqlParameter("@InheritParentGroups", System.Data.SqlDbType.Bit);
            InsertCmd.Parameters.Add(InheritParentGroups);

            SqlCommand UpdateCmd = new SqlCommand();
            UpdateCmd.CommandText = "UPDATE StylesShapes SET TreeID = @TreeID WHERE ID = @StyleShapeID";
            UpdateCmd.Connection = m_Conn;
            UpdateCmd.Transaction = m_Trans;
            SqlParameter StyleShapeID = new SqlParameter("@StyleShapeID", System.Data.SqlDbType.Int);
            UpdateCmd.Parameters.Add(StyleShapeID);
            SqlParameter TreeID = new SqlParameter("@TreeID", System.Data.SqlDbType.Int);
            UpdateCmd.Parameters.Add(TreeID);

            // ParentTreeID comes from Products.TreeID, which SyncProductsToTree has just filled.
            DataTable dt = QueryTable("SELECT StylesShapes.ID as ID, StylesShapes.StyleShapeName as Name, Products.TreeID as ParentTreeID, StylesShapes.ImageLocation, StylesShapes.ImageToolTip, StylesShapes.QuestionName, StylesShapes.TreeID, StylesShapes.Status, StylesShapes.AvailableForPartsOnlyDealer, StylesShapes.TokenID, StylesShapes.InheritParentGroups FROM StylesShapes INNER JOIN Products ON StylesShapes.ProductID = Products.ID");
            foreach (DataRow dr in dt.Rows)
            {
                object oTreeID = dr["TreeID"];
                bool Insert = (oTreeID == null || oTreeID == DBNull.Value);
                if (Insert)
                {
                    oTreeID = m_iNextTreeID++;
                    InsertCmd.CommandText = "INSERT INTO Tree (ID,ParentID,Label,Type,Status,AvailableForPartsOnlyDealer,TokenID,ImageLocation,ImageToolTip,QuestionName,InheritParentGroups) " +
                        "VALUES (@ID,@ParentID,@Label,@Type,@Status,@AvailableForPartsOnlyDealer,@TokenID,@ImageLocation,@ImageToolTip,@QuestionName, @InheritParentGroups)";
                }
                else
                {
                    InsertCmd.CommandText = "UPDATE Tree SET ParentID = @ParentID, Label = @Label, Type = @Type, Status = @Status, AvailableForPartsOnlyDealer = @AvailableForPartsOnlyDealer, TokenID = @TokenID, ImageLocation = @ImageLocation, ImageToolTip = @ImageToolTip, QuestionName = @QuestionName, InheritParentGroups = @InheritParentGroups WHERE ID = @ID";
                }
                ID.Value = oTreeID;
                Label.Value = dr["Name"];
                // Applied on both paths, so a style/shape moved to another product is re-parented
                // in Tree.
                ParentID.Value = dr["ParentTreeID"];
                Status.Value = dr["Status"];
                Avail.Value = dr["AvailableForPartsOnlyDealer"];
                Token.Value = dr["TokenID"];
                ImagePath.Value = dr["ImageLocation"];
                ImageTooltip.Value = dr["ImageToolTip"];
                QuestionName.Value = dr["QuestionName"];
                InheritParentGroups.Value = dr["InheritParentGroups"];
                InsertCmd.ExecuteNonQuery();

                // ProductGroupsToPartTree rows for this style/shape are pointed at its Tree ID.
                UpdatePrdouctGroupsToPartTreeID((int)oTreeID, (int)dr["ID"], "PartStyleShapeID");

                if (Insert)
                {
                    StyleShapeID.Value = dr["ID"];
                    TreeID.Value = oTreeID;
                    UpdateCmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Refreshes display columns on Tree rows that already belong to a NodeStringNode. Parent,
        /// type, status and token are left unchanged. Rows without a TreeID are skipped here and
        /// get an ID later in the Build...Children methods.
        /// </summary>
        private void SyncNodeStringNodeToTree()
        {
            SqlCommand InsertCmd = new SqlCommand();
            InsertCmd.Connection = m_Conn;
            InsertCmd.Transaction = m_Trans;
            SqlParameter ID = new SqlParameter("@ID", System.Data.SqlDbType.Int);
            ID.Direction = System.Data.ParameterDirection.InputOutput;
            InsertCmd.Parameters.Add(ID);
            SqlParameter Label = new SqlParameter("@Label", System.Data.SqlDbType.VarChar, 50);
            InsertCmd.Parameters.Add(Label);
            SqlParameter ImagePath = new SqlParameter("@ImageLocation", System.Data.SqlDbType.VarChar, 254);
            InsertCmd.Parameters.Add(ImagePath);
            SqlParameter ImageTooltip = new SqlParameter("@ImageToolTip", System.Data.SqlDbType.VarChar, int.MaxValue);
            InsertCmd.Parameters.Add(ImageTooltip);
            SqlParameter QuestionName = new SqlParameter("@QuestionName", System.Data.SqlDbType.VarChar, 200);
            InsertCmd.Parameters.Add(QuestionName);
            SqlParameter InheritParentGroups = new SqlParameter("@InheritParentGroups", System.Data.SqlDbType.Bit);
            InsertCmd.Parameters.Add(InheritParentGroups);
            DataTable dt = QueryTable("SELECT NodeStringNode.NodeStringNodeID as ID, NodeStringNode.NodeStringName as Name, NodeStringNode.ImageLocation, NodeStringNode.ImageToolTip, NodeStringNode.QuestionName, NodeStringNode.TreeID, NodeStringNode.InheritParentGroups FROM NodeStringNode");
            foreach (DataRow dr in dt.Rows)
            {
                object oTreeID = dr["TreeID"];
                if (!(oTreeID == null || oTreeID == DBNull.Value))
                {
                    // Only an UPDATE exists here. Creating the Tree row for a NodeStringNode
                    // happens in SaveChildren via InsertTreeRecord.
                    InsertCmd.CommandText = "UPDATE Tree SET Label = @Label, ImageLocation = @ImageLocation, ImageToolTip = @ImageToolTip, QuestionName = @QuestionName, InheritParentGroups = @InheritParentGroups WHERE ID = @ID";
                    ID.Value = oTreeID;
                    Label.Value = dr["Name"];
                    ImagePath.Value = dr["ImageLocation"];
                    ImageTooltip.Value = dr["ImageToolTip"];
                    QuestionName.Value = dr["QuestionName"];
                    InheritParentGroups.Value = dr["InheritParentGroups"];
                    InsertCmd.ExecuteNonQuery();

                    // ProductGroupsToPartTree rows keyed by this NodeStringNode ID get its Tree
                    // ID.
                    UpdatePrdouctGroupsToPartTreeID((int)oTreeID, (int)dr["ID"], "PartNodeStringID");
                }
            }
        }

        /// <summary>
        /// Repoints every ProductGroupsToPartTree row whose ColumnName column equals ID to TreeID.
        /// ColumnName is placed into the statement text, so it must be a column of that table. The
        /// callers shown pass fixed literals.
        /// </summary>
        private void UpdatePrdouctGroupsToPartTreeID(int TreeID, int ID, string ColumnName)
        {
            SqlCommand UpdateCmd = new SqlCommand(string.Format("Update ProductGroupsToPartTree set TreeID = @TreeID where {0} = @ID", ColumnName), m_Conn, m_Trans);
            UpdateCmd.Parameters.AddWithValue("@TreeID", TreeID);
            UpdateCmd.Parameters.AddWithValue("@ID", ID);
            UpdateCmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Clears what the rebuild regenerates. It empties Tree2Parts and deletes FreeForm and
        /// FreeFormRoot rows that no NodeStringNode references. It then removes window and
        /// window-set links that now point at missing Tree rows. Brand, catalog, product,
        /// style/shape and spacer rows survive, and so do their IDs and links.
        /// </summary>
        private void DeleteOldTree()
        {
            SqlCommand Cmd = new SqlCommand("TRUNCATE Table Tree2Parts", m_Conn, m_Trans);
            Cmd.ExecuteNonQuery();
            // Free-form rows whose ID is still referenced by NodeStringNode.TreeID are kept, so
            // their IDs and window links remain valid.
            Cmd.CommandText = "DELETE FROM Tree WHERE Type in (" + ((byte)PartTreeType.FreeForm).ToString() + "," + ((byte)PartTreeType.FreeFormRoot).ToString() + ") "+
                "And ID not in (Select TreeID From NodeStringNode Where TreeID is not null)";
            Cmd.ExecuteNonQuery();

            // Runs after the Tree delete so that links to the rows just removed are gone too.
            Cmd.CommandText = "DELETE FROM WindowTreeToPartTree WHERE PartTreeID not in (SELECT ID FROM Tree)";
            Cmd.ExecuteNonQuery();
            Cmd.CommandText = "DELETE FROM WindowSetsToPartTree WHERE PartTreeID not in (SELECT ID FROM Tree)";
            Cmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Returns the highest Tree.ID. An empty table makes max() return NULL, which gives 0.
        /// </summary>
        private int LoadLastTreeID()
        {
            int iMax = 0;
            SqlCommand Cmd = new SqlCommand("SELECT max(ID) FROM Tree", m_Conn, m_Trans);
            object oMax = Cmd.ExecuteScalar();
            if (oMax != null && oMax != DBNull.Value)
            {
                iMax = (int) oMax;
            }
            return iMax;
        }

        /// <summary>
        /// Inserts a Tree row only if no row with this ID exists. An existing row keeps all its
        /// values. Status 0 and AvailableForPartsOnlyDealer 1 are only initial values, which
        /// RebuildFlags later overwrites. Empty or null image path, tooltip and question name are
        /// stored as SQL NULL. TokenID is left unset.
        /// </summary>
        private void InsertTreeRecord(int TreeID, string Label, int ParentID, PartTreeType Type, string ImageLocation, string ImageToolTip, string QuestionName)
        {
            string sLabel, sImageToolTip, sImageLocation, sQuestionName;
            // The text values pass through SQLHelper.MakeSQLStatementSafeQuotesAllowed before
            // being placed inside single quotes in the statement.
            sLabel = SQLHelper.MakeSQLStatementSafeQuotesAllowed(Label);
            sImageLocation = !string.IsNullOrEmpty(ImageLocation) ? ("'" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(ImageLocation) + "'") : "NULL";
            sImageToolTip = !string.IsNullOrEmpty(ImageToolTip) ?  ("'" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(ImageToolTip) + "'") : "NULL";
            sQuestionName = !string.IsNullOrEmpty(QuestionName) ? ("'" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(QuestionName) + "'") : "NULL";
            SqlCommand Cmd = new SqlCommand("If Not EXISTS (Select ID From Tree Where ID = " + TreeID + ") " +
                "INSERT INTO Tree (ID,Label,Type,ParentID,Status,AvailableForPartsOnlyDealer,ImageLocation,ImageToolTip,QuestionName) " +
                "VALUES (" + TreeID + ",'" + sLabel + "'," + ((int)Type) + "," + ParentID + ",0,1," + sImageLocation + "," + sImageToolTip + "," + sQuestionName + ")", m_Conn, m_Trans);
            Cmd.ExecuteNonQuery();
        }

        /// <summary>
        /// For each child of Parent2 whose name also exists under Parent1: when name and type
        /// match, the child's ParentTreeID is set to Parent1. When the type differs, it stays under
        /// Parent2 and the result becomes true. Children with no same-name counterpart are not
        /// touched. The result is true only if at least one name collision had a type mismatch.
        /// </summary>
        private bool SetParentTreeIDsForChildren(BaseTreeNode Parent1, BaseTreeNode Parent2)
        {
            bool OkToMerge = false;
            BaseTreeNode ExistingChild;
            foreach (KeyValuePair<string, BaseTreeNode> kv in Parent2.Children)
            {
                if (Parent1.Children.TryGetValue(kv.Key, out ExistingChild))
                {
                    if (ExistingChild.MatchesNameAndTypeValues(kv.Value))
                    {
                        kv.Value.ParentTreeID = Parent1.TreeID;
                    }
                    else
                    {
                        kv.Value.ParentTreeID = Parent2.TreeID;
                        OkToMerge = true;
                    }
                }
            }
            return OkToMerge;
        }
    }
}
