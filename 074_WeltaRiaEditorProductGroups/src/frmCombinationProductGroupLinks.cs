using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary.ProductGroups;


namespace WeltaRiaEditor.ProductGroups
{
    public partial class frmCombinationProductGroupLinks : System.Windows.Forms.Form
    {
        #region Class Level Variables

        /// <summary>
        /// Set by creating or removing links. While it is false SaveData does no database work and
        /// Cancel closes without asking; while it is true Cancel asks for confirmation and SaveData
        /// runs both its delete and insert phases.
        /// </summary>
        private bool m_IsFormDirty;
        /// <summary>
        /// Connection passed to Initialize and shared by every query and adapter on the form; it
        /// stays null until Initialize runs, so no loading method can be called before that.
        /// </summary>
        private SqlConnection m_oPPlusConn;
        /// <summary>
        /// Maps each product-group ListViewItem, keyed by the item object itself, to its
        /// clsProductGroupShell, so btnCreateLinks_Click can get the group's ID and name from a
        /// checked list item.
        /// </summary>
        private Hashtable m_oPGListViewItems;
        /// <summary>
        /// Maps each link type to its one category node in tvwLinkedItems. SaveData walks this map
        /// to find every link node to insert, so a link node must sit directly under the category
        /// of its type or it is never written.
        /// </summary>
        private Hashtable m_oLinkTypeTreeViewNodes;
        /// <summary>
        /// Loaded-children flag per TreeNode in both trees. False means the node still holds only
        /// its placeholder child and must be filled on expand; true means its children are real.
        /// Hashtable.Add throws on a key that is already present, so each node is added once, and
        /// the places that reset a flag remove the key first.
        /// </summary>
        private Hashtable m_oHaveLoadedChildren;
        /// <summary>
        /// Maps each queued ListViewItem to the tree object it was made from; btnCreateLinks_Click
        /// reads the object back from each checked queue item.
        /// </summary>
        private Hashtable m_oSelectedItems;
        /// <summary>
        /// Link IDs the user removed from the linked tree; SaveData puts them into its delete
        /// command.
        /// </summary>
        private List<int> m_oRemovedLinks;
        /// <summary>
        /// IDs of every link read from the database by LoadLinkedObjectChildNodes. SaveData deletes
        /// all of them before reinserting the nodes still in the tree, which is how changes to a
        /// loaded category are written back.
        /// </summary>
        private List<int> m_oExistingLinks;
        /// <summary>
        /// Window set ID to name, filled by LoadData. The link queries do not join WindowSets, so
        /// the root part of every existing link's label comes from here; an ID missing from the map
        /// gives a null name and an empty part in the label.
        /// </summary>
        private Hashtable m_oWSIDDescriptions;
        /// <summary>
        /// Product group ID to name, filled by LoadData and used for the product-group part of
        /// existing links' labels.
        /// </summary>
        private Hashtable m_oPGDescriptions;


        #endregion

        #region Constructors and Destructors

        /// <summary>
        /// Creates the empty maps and lists before anything is read; no database access happens
        /// until Initialize is called.
        /// </summary>
        public frmCombinationProductGroupLinks()
        {
            // The designer controls must exist before the maps are created, since later methods
            // attach these collections to those controls.
            InitializeComponent();

            m_oPGListViewItems = new Hashtable();
            m_oLinkTypeTreeViewNodes = new Hashtable();
            m_oHaveLoadedChildren = new Hashtable();
            m_oSelectedItems = new Hashtable();
            m_oRemovedLinks = new List<int>();
            m_oExistingLinks = new List<int>();
            m_oWSIDDescriptions = new Hashtable();
            m_oPGDescriptions = new Hashtable();

            m_IsFormDirty = false; 
        }

        #endregion

        #region Methods

        /// <summary>
        /// Entry point after construction: stores the connection and loads all three controls at
        /// once. The connection should already be open, because LoadData and the expand handlers
        /// use ExecuteReader, which does not open a closed connection the way SqlDataAdapter.Fill
        /// does.
        /// </summary>
        public void Initialize(SqlConnection PPlusConnection)
        {
            m_oPPlusConn = PPlusConnection;
            LoadData();
        }

        /// <summary>
        /// Runs three queries in order: window sets into the object tree, product groups into the
        /// checked list, then the link types present in ProductGroupLinks into category nodes. A
        /// failing query is rethrown to Initialize's caller, leaving earlier controls filled and
        /// later ones empty. The two name maps filled here must be complete before any category
        /// expands, because link labels look names up in them.
        /// </summary>
        private void LoadData()
        {
            DataSet dt;
            string strCommand;
            SqlCommand oComm;
            SqlDataAdapter da;

            //Load all window sets.
            try
            {
                // Only WindowSetID and Name are read; both feed the root nodes and the window set
                // name map.
                strCommand = "Select WindowSetID, Name from WindowSets";
                oComm = new SqlCommand(strCommand, m_oPPlusConn);
                oComm.CommandType = CommandType.Text;
                da = new SqlDataAdapter(oComm);
                da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                SqlCommandBuilder cb = new SqlCommandBuilder(da);

                dt = new DataSet();
                // Fill opens and closes the connection itself when it is closed and puts the rows
                // into the single table read back as Tables[0] below.
                da.Fill(dt, "WindowSets");
            }
            catch (Exception f) { throw f; }

            // Only the tree is cleared, not the maps, so a second LoadData call on the same form
            // would throw ArgumentException at the first window set ID already in
            // m_oWSIDDescriptions.
            tvwPKObjects.Nodes.Clear();

            int id;
            string name;
            clsCombinationLinkObject oObject;
            TreeNode newNode;

            // Each window set becomes a root node tagged with a level-1 clsCombinationLinkObject
            // holding its integer ID, labelled in the ID - Name form, for example 3 - WS.
            foreach (DataRow row in dt.Tables[0].Rows)
            {
                // The -1 preset is overwritten by the cast, so the guard below drops only a row
                // whose WindowSetID really is -1; a null ID makes the cast throw
                // InvalidCastException instead.
                id = -1;
                id = (int) row["WindowSetID"];
                name = "";
                name = row["Name"].ToString();

                if (id != -1)
                {
                    oObject = new clsCombinationLinkObject(1, id, name, LinkedObjectsForProductGroups.WindowSet, -1, -1);
                    newNode = new TreeNode(id + " - " + name);
                    newNode.Tag = oObject;
                    // Marked unloaded and given a dummy child so the tree shows an expand box;
                    // tvwPKObjects_AfterExpand later replaces the dummy with the real subtree.
                    m_oHaveLoadedChildren.Add(newNode, false);
                    newNode.Nodes.Add("Loading...");
                    tvwPKObjects.Nodes.Add(newNode);

                    m_oWSIDDescriptions.Add(id, name);
                }
            }

            // Every root starts collapsed, so no subtree is read until the user opens it.
            tvwPKObjects.CollapseAll();

            //Load all product groups.
            try
            {
                // Product group IDs are read as int; a null ID makes the cast throw, and a
                // duplicate ID throws from Hashtable.Add on m_oPGDescriptions.
                strCommand = "Select ID, Name from ProductGroups";
                oComm = new SqlCommand(strCommand, m_oPPlusConn);
                oComm.CommandType = CommandType.Text;
                da = new SqlDataAdapter(oComm);
                da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                SqlCommandBuilder cb = new SqlCommandBuilder(da);

                dt = new DataSet();
                da.Fill(dt, "ProductGroups");
            }
            catch (Exception f) { throw f; }

            int nPGIndex;
            string strPGName;
            clsProductGroupShell oPG;
            ListViewItem itemPG;

            // Each product group becomes one unchecked list item labelled ID - Name; the item
            // object is the key into m_oPGListViewItems.
            foreach (DataRow row in dt.Tables[0].Rows)
            {
                nPGIndex = -1;
                nPGIndex = (int) row["ID"];
                strPGName = "";
                strPGName = row["Name"].ToString();

                if (nPGIndex != -1)
                {
                    oPG = new clsProductGroupShell(nPGIndex, strPGName);
                    itemPG = new ListViewItem(nPGIndex + " - " + strPGName);
                    m_oPGListViewItems.Add(itemPG, oPG);
                    lvwProductGroups.Items.Add(itemPG);

                    m_oPGDescriptions.Add(nPGIndex, strPGName);
                }
            }

            // Builds one category node per distinct link type found in ProductGroupLinks, limited
            // to the listed LinkType values; the links themselves are not loaded here.
            tvwLinkedItems.Nodes.Clear();

            try
            {
                // ORDER BY LinkType makes the categories appear in type order, and the lookup
                // below makes every later row of the same type reuse the node made for the first.
                strCommand = "SELECT ID, LinkType FROM ProductGroupLinks WHERE LinkType IN (1, 18, 19, 20, 21, 22, 23, 24, 25, 26, 27, 28, 29, 30, 31, 32, 33, 34, 35, 36, 37,40,41,42) ORDER BY LinkType";
                oComm = new SqlCommand(strCommand, m_oPPlusConn);
                SqlDataReader oDR = oComm.ExecuteReader();

                while (oDR.Read())
                {
                    int nLinkID = (int) oDR["ID"];
                    // LinkType is stored as an int and cast to the enum; a value with no named
                    // member still gets its own category, captioned with GenerateLinkTypeString's
                    // default text.
                    LinkedObjectsForProductGroups nLinkType = (LinkedObjectsForProductGroups)((int) oDR["LinkType"]);

                    // The Hashtable indexer returns null for a type not seen yet, which is the
                    // signal to create its category node.
                    newNode = (TreeNode) m_oLinkTypeTreeViewNodes[nLinkType];

                    if ( newNode == null )
                    {
                        newNode = new TreeNode(GenerateLinkTypeString(nLinkType ));
                        // The category is tagged with the bare enum value rather than a link
                        // object; ExpandLinkedItemsChildren casts this tag back to the enum to
                        // choose the query to run.
                        newNode.Tag = nLinkType;
                        tvwLinkedItems.Nodes.Add(newNode);
                        m_oLinkTypeTreeViewNodes.Add(nLinkType, newNode);
                        // Starts unloaded with a placeholder child, so the existing links of this
                        // type are read only when the category is expanded, when new links are
                        // added to it, or when it is removed.
                        m_oHaveLoadedChildren.Add(newNode, false);
                        newNode.Nodes.Add("Loading...");
                    }
                }

                // The reader is closed before any other command runs on this connection, since a
                // SqlConnection without multiple active result sets allows only one open reader.
                oDR.Close();
            }
            catch (Exception f) { throw f; }


        }

        private clsCombinationLinkObject GenerateChildObject(clsCombinationLinkObject ParentObj, DataRow DR, string IDColumnName, string NameColumnName, int LinkLevel, LinkedObjectsForProductGroups LinkType)
        {
            Guid guidID = Guid.Empty;
            int nIntID = -1;

            clsCombinationLinkObject oTempObj = null;

            try
            {
                guidID = (Guid)DR[IDColumnName];
            }
            catch
            {
                nIntID = (int) DR[IDColumnName];
            }

            string strName = DR[NameColumnName].ToString();
            if (guidID != Guid.Empty && strName.Length > 0)
            {
                oTempObj = new clsCombinationLinkObject(ParentObj, LinkLevel, guidID, strName, LinkType, -1, -1);
            }
            else if (nIntID != -1 && strName.Length > 0)
            {
                oTempObj = new clsCombinationLinkObject(ParentObj, LinkLevel, nIntID, strName, LinkType, -1, -1);
            }

            return oTempObj;
        }

        /// <summary>
        /// Reads one level of an existing link from the current reader row and wraps it as a child
        /// of ParentObj at the given level. It first casts the ID column to Guid; when that throws
        /// it casts to int, so one method serves both column kinds. For example, ObjectID2Int
        /// holding 5 with name W fails the Guid cast and yields an int-ID object. It returns null
        /// when the ID is Guid.Empty or -1 or the name is empty, and a null ID makes the int cast
        /// throw out of the method.
        /// </summary>
        private clsCombinationLinkObject GenerateChildObject(clsCombinationLinkObject ParentObj, SqlDataReader DR, string IDColumnName, string NameColumnName, int LinkLevel, LinkedObjectsForProductGroups LinkType)
        {
            Guid guidID = Guid.Empty;
            int nIntID = -1;

            clsCombinationLinkObject oTempObj = null;

            try
            {
                guidID = (Guid)DR[IDColumnName];
            }
            catch
            {
                nIntID = (int) DR[IDColumnName];
            }

            // DBNull.ToString gives an empty string, so a null name column leads to the null
            // return below.
            string strName = DR[NameColumnName].ToString();
            if (guidID != Guid.Empty && strName.Length > 0)
            {
                oTempObj = new clsCombinationLinkObject(ParentObj, LinkLevel, guidID, strName, LinkType, -1, -1);
            }
            else if (nIntID != -1 && strName.Length > 0)
            {
                oTempObj = new clsCombinationLinkObject(ParentObj, LinkLevel, nIntID, strName, LinkType, -1, -1);
            }

            return oTempObj;
        }

        private clsCombinationLinkObject GenerateWSObject(DataRow DR)
        {
            int nID = -1;
            string strName = "";

            nID = (int) DR["WSID"];
            strName = DR["WSIDName"].ToString();

            if (nID != -1 && strName.Length > 0)
            {
                clsCombinationLinkObject oTempObj = new clsCombinationLinkObject(1, nID, strName, LinkedObjectsForProductGroups.WindowSet, -1, -1);
                return oTempObj;
            }

            return null;
        }

        /// <summary>
        /// Formats one level of a link label: ID - Name when the object has an integer ID, only the
        /// name for Guid-keyed objects, plus " &gt; " when AppendSeparator is set. ObjectIDInt 5,
        /// Name W and AppendSeparator true give "5 - W &gt; ". Callers prepend each outer level to
        /// the string built so far, so the separator always sits between that level and the one
        /// below it.
        /// </summary>
        private string GenerateNodeString(clsCombinationLinkObject Obj, bool AppendSeparator)
        {
            string strRetVal = "";

            if (Obj.ObjectIDInt != -1)
            {
                strRetVal += Obj.ObjectIDInt + " - ";
            }

            strRetVal += Obj.Name;

            if (AppendSeparator)
            {
                strRetVal += " > ";
            }

            return strRetVal;
        }

        //Used to save all added links
        private bool SaveData()
        {
            // With nothing changed, no database work is done and the save counts as successful.
            // Otherwise the method deletes first and inserts second; a SQL error in either phase
            // propagates as an exception rather than a false return.
            if (!m_IsFormDirty)
            {
                return true;
            }

            bool bFirst;
            string strCommand;

            //First remove all deleted links
            if (m_oRemovedLinks.Count > 0 || m_oExistingLinks.Count > 0)
            {
                // Removed and loaded-existing IDs are joined into one OR list. With removed [4]
                // and existing [9, 12] the command becomes Delete From ProductGroupLinks Where ID
                // = 4 OR ID = 9 OR ID = 12; bFirst keeps the OR off the first term.
                bFirst = true;

                strCommand = "Delete From ProductGroupLinks Where";

                for (int i = 0; i < m_oRemovedLinks.Count; i++)
                {
                    if (!bFirst)
                    {
                        strCommand += " OR";
                    }
                    else
                    {
                        bFirst = false;
                    }
                    strCommand += " ID = " + m_oRemovedLinks[i];
                }

                // Existing links are deleted as well because every link node still in the tree is
                // inserted again below; deleting and reinserting is how a loaded category is
                // written back. Links of categories that were never loaded are in neither list, so
                // their rows stay as they are.
                for (int j = 0; j < m_oExistingLinks.Count; j++)
                {
                    if (!bFirst)
                    {
                        strCommand += " OR";
                    }
                    else
                    {
                        bFirst = false;
                    }
                    strCommand += " ID = " + m_oExistingLinks[j];
                }

                SqlCommand oComm = new SqlCommand(strCommand, m_oPPlusConn);
                oComm.CommandType = CommandType.Text;
                oComm.ExecuteNonQuery();
            }

            //Second save all new links
            string sql = "Select * From ProductGroupLinks Where 1=0";
            // The 1=0 filter returns no rows but gives the adapter the table's schema; AddWithKey
            // and the SqlCommandBuilder let Update generate the INSERT for the rows added to this
            // empty table.
            SqlCommand cmd = new SqlCommand(sql, m_oPPlusConn);
            cmd.CommandType = CommandType.Text;
            SqlDataAdapter da = new SqlDataAdapter(cmd);
            da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            SqlCommandBuilder cb = new SqlCommandBuilder(da);
            DataSet dsGroups = new DataSet();
            da.Fill(dsGroups, "ProductGroupLinks");

            // Every direct child of every category node becomes one new row, whether it came from
            // the database or from btnCreateLinks_Click. That child's Tag must be the deepest
            // clsCombinationLinkObject of the link, as both of those set it.
            foreach (LinkedObjectsForProductGroups nObjType in m_oLinkTypeTreeViewNodes.Keys)
            {
                TreeNode oNode = (TreeNode)m_oLinkTypeTreeViewNodes[nObjType];
                if (oNode != null)
                {
                    foreach (TreeNode oNewParent in oNode.Nodes)
                    {
                        // The new row is made before the tag check but is only added to the table
                        // when the tag is a link object.
                        DataRow newRow = dsGroups.Tables[0].NewRow();
                        clsCombinationLinkObject oObj = (clsCombinationLinkObject)oNewParent.Tag;

                        if (oObj != null)
                        {
                            // Product group and link type both come from the deepest object; the
                            // intermediate objects of loaded links carry a default type that is
                            // never written.
                            newRow["ProductGroupID"] = oObj.ProductGroup;

                            newRow["LinkType"] = (int) oObj.LinkType;

                            // FillDataRow then writes this object's ID and each ancestor's into
                            // their level columns.
                            FillDataRow(ref newRow, oObj);

                            //Add row to dataset
                            dsGroups.Tables[0].Rows.Add(newRow);
                        }
                    }
                }
            }

            //Commit records
            da.Update(dsGroups, "ProductGroupLinks");

            return true;
        }

        //This recursive function will handle the insert of linked records
        private void FillDataRow(ref DataRow DR, clsCombinationLinkObject oObj)
        {
            // Writes a link chain's IDs into the row by walking from the given object up through
            // ParentObject. LinkLevel 1 to 5 selects the column pair ObjectIDInt/ObjectIDGuid,
            // ObjectID2Int/ObjectID2Guid and so on; the Int column is used when ObjectIDInt is not
            // -1, otherwise the Guid column. A window set, window, question, answer chain at
            // levels 1 to 4 fills ObjectIDInt, ObjectID2Int, ObjectID3Guid and ObjectID4Guid.
            // Levels outside 1 to 5 write nothing but still recurse.
            switch (oObj.LinkLevel)
            {
                case 1:

                    if (oObj.ObjectIDInt != -1)
                    {
                        DR["ObjectIDInt"] = oObj.ObjectIDInt;
                    }
                    else
                    {
                        DR["ObjectIDGuid"] = oObj.ObjectIDGuid;
                    }

                    break;
                case 2:

                    if (oObj.ObjectIDInt != -1)
                    {
                        DR["ObjectID2Int"] = oObj.ObjectIDInt;
                    }
                    else
                    {
                        DR["ObjectID2Guid"] = oObj.ObjectIDGuid;
                    }

                    break;
                case 3:

                    if (oObj.ObjectIDInt != -1)
                    {
                        DR["ObjectID3Int"] = oObj.ObjectIDInt;
                    }
                    else
                    {
                        DR["ObjectID3Guid"] = oObj.ObjectIDGuid;
                    }

                    break;
                case 4:

                    if (oObj.ObjectIDInt != -1)
                    {
                        DR["ObjectID4Int"] = oObj.ObjectIDInt;
                    }
                    else
                    {
                        DR["ObjectID4Guid"] = oObj.ObjectIDGuid;
                    }

                    break;
                case 5:

                    if (oObj.ObjectIDInt != -1)
                    {
                        DR["ObjectID5Int"] = oObj.ObjectIDInt;
                    }
                    else
                    {
                        DR["ObjectID5Guid"] = oObj.ObjectIDGuid;
                    }

                    break;
                default:
                    break;
            }

            // Recursion ends at the root object, whose ParentObject is null; the ref parameter is
            // the same row on every call.
            if (oObj.ParentObject != null)
            {
                FillDataRow(ref DR, oObj.ParentObject);
            }
        }

        /// <summary>
        /// Fills a node of the object tree with its children and, through recursion, all of their
        /// descendants, so expanding a window set reads its whole subtree in one go. A node's Tag
        /// is either a clsCombinationLinkObject (an object node) or a bare
        /// LinkedObjectsForProductGroups value (a category node). Object nodes of types that have
        /// subcategories get those category nodes; category nodes query the database for their
        /// objects, using oParentObj, the object above the category, for the filter IDs. Each
        /// created node is flagged loaded, so expanding it later loads nothing more.
        /// </summary>
        private void LoadChildrenNodes(TreeNode oNode, clsCombinationLinkObject oParentObj)
        {
            // A null Tag, as on a placeholder node, loads nothing.
            if (oNode.Tag != null)
            {
                //Determine if we are dealing with a parent object
                LinkedObjectsForProductGroups ObjType = LinkedObjectsForProductGroups.WindowSet; //Just so we have some form of type
                bool bParentObj = false;
                // The class cast throws for a boxed enum tag, so reaching the catch means a
                // category node: bParentObj stays false and the tag is unboxed as the type to
                // list.
                try
                {
                    ObjType = ((clsCombinationLinkObject)oNode.Tag).LinkType;
                    bParentObj = true;
                }
                catch
                {
                    ObjType = (LinkedObjectsForProductGroups) oNode.Tag;
                }

                string strCommand = "";
                SqlCommand oComm = null;
                SqlDataAdapter da = null;
                DataSet ds;
                int nParentObjID = -1;
                Guid guidParentObjID = Guid.Empty;

                switch (ObjType)
                {
                    // A window-set object node gets six category nodes, all using the window set
                    // as the parent object for their queries. Each category is filled by the
                    // recursive call before it is attached and is flagged true, so expanding it
                    // does no further work.
                    case LinkedObjectsForProductGroups.WindowSet:

                        TreeNode oNewNodeWindows = new TreeNode("Windows");
                        oNewNodeWindows.Tag = LinkedObjectsForProductGroups.WSIDtoWID;
                        LoadChildrenNodes(oNewNodeWindows, (clsCombinationLinkObject)oNode.Tag);
                        m_oHaveLoadedChildren.Add(oNewNodeWindows, true);
                        oNode.Nodes.Add(oNewNodeWindows);

                        TreeNode oNewNodeDim = new TreeNode("Dimensions");
                        oNewNodeDim.Tag = LinkedObjectsForProductGroups.Dimension;
                        LoadChildrenNodes(oNewNodeDim, (clsCombinationLinkObject)oNode.Tag);
                        m_oHaveLoadedChildren.Add(oNewNodeDim, true);
                        oNode.Nodes.Add(oNewNodeDim);

                        TreeNode oNewNodeLQ = new TreeNode("Layout Questions");
                        oNewNodeLQ.Tag = LinkedObjectsForProductGroups.LayoutQuestion;
                        LoadChildrenNodes(oNewNodeLQ, (clsCombinationLinkObject)oNode.Tag);
                        m_oHaveLoadedChildren.Add(oNewNodeLQ, true);
                        oNode.Nodes.Add(oNewNodeLQ);

                        TreeNode oNewNodeHM = new TreeNode("Horizontal Mulls");
                        oNewNodeHM.Tag = LinkedObjectsForProductGroups.WSIDToMullH;
                        LoadChildrenNodes(oNewNodeHM, (clsCombinationLinkObject)oNode.Tag);
                        m_oHaveLoadedChildren.Add(oNewNodeHM, true);
                        oNode.Nodes.Add(oNewNodeHM);

                        oNewNodeHM = new TreeNode("Vertical Mulls");
                        oNewNodeHM.Tag = LinkedObjectsForProductGroups.WSIDToMullV;
                        LoadChildrenNodes(oNewNodeHM, (clsCombinationLinkObject)oNode.Tag);
                        m_oHaveLoadedChildren.Add(oNewNodeHM, true);
                        oNode.Nodes.Add(oNewNodeHM);
                    
                        oNewNodeHM = new TreeNode("Mull Options");
                        oNewNodeHM.Tag = LinkedObjectsForProductGroups.MullOption;
                        LoadChildrenNodes(oNewNodeHM, (clsCombinationLinkObject)oNode.Tag);
                        m_oHaveLoadedChildren.Add(oNewNodeHM, true);
                        oNode.Nodes.Add(oNewNodeHM);

                        break;

                    // Category under a window set listing its mulls through MullsToWindowSets,
                    // ordered by DisplayName. Mull IDs are integers, so these level-2 objects go
                    // into ObjectID2Int when saved.
                    case LinkedObjectsForProductGroups.MullOption:

                        nParentObjID = oParentObj.ObjectIDInt; //WS ID

                        strCommand = "SELECT M.* ";
                        strCommand += "FROM Mulls M INNER JOIN (WindowSets WS INNER JOIN MullsToWindowSets MTWS ON WS.WindowSetID = MTWS.WindowSetID) ON M.MullID = MTWS.MullID ";
                        strCommand += "WHERE MTWS.WindowSetID = @WindowSetID ";                        
                        strCommand += "ORDER BY DisplayName";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@WindowSetID", nParentObjID);
                        da = new SqlDataAdapter(oComm);
                        ds = new DataSet();

                        da.Fill(ds, "Mulls");

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            // Convert.ToInt32 accepts any numeric column type here, where the
                            // other cases cast directly to int.
                            int nID = System.Convert.ToInt32(row["MullID"]);
                            string strName = (string) row["DisplayName"];                      

                            clsCombinationLinkObject oMullObj = new clsCombinationLinkObject(oParentObj, 2, nID, strName, LinkedObjectsForProductGroups.MullOption, -1, -1);
                            TreeNode oNewChildNode = new TreeNode(strName);
                            oNewChildNode.Tag = oMullObj;
                            LoadChildrenNodes(oNewChildNode, oMullObj);
                            m_oHaveLoadedChildren.Add(oNewChildNode, true);
                            oNode.Nodes.Add(oNewChildNode);
                        }

                        break;

                    // Horizontal mull values of the window set, selected by MullOrientation = 1
                    // and ordered by mullorder. Their MullID is a Guid, so these level-2 objects
                    // go into ObjectID2Guid when saved.
                    case LinkedObjectsForProductGroups.WSIDToMullH:

                        nParentObjID = oParentObj.ObjectIDInt; //WS ID

                        strCommand = "SELECT mullvalues.* ";
                        strCommand += "FROM MullValues INNER JOIN (WindowSets INNER JOIN WindowSetsToMulls ON WindowSets.WindowSetID = WindowSetsToMulls.WindowSetID) ON MullValues.MullID = WindowSetsToMulls.MullID ";
                        strCommand += "where WindowSetsToMulls.WindowSetID = @WindowSetID and ";
                        strCommand += "Mullvalues.MullOrientation = 1 ";
                        strCommand += "order by mullorder";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@WindowSetID", nParentObjID);
                        da = new SqlDataAdapter(oComm);
                        ds = new DataSet();

                        da.Fill(ds, "mullvalues");

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            Guid guidID = (Guid)row["MullID"];
                            string strName = (string)row["DisplayName"];

                            clsCombinationLinkObject oMullObj = new clsCombinationLinkObject(oParentObj, 2, guidID, strName, LinkedObjectsForProductGroups.WSIDToMullH, -1, -1);
                            TreeNode oNewChildNode = new TreeNode(strName);
                            oNewChildNode.Tag = oMullObj;
                            LoadChildrenNodes(oNewChildNode, oMullObj);
                            m_oHaveLoadedChildren.Add(oNewChildNode, true);
                            oNode.Nodes.Add(oNewChildNode);
                        }
                        break;

                    // Same query as the horizontal case except for MullOrientation = 0; the
                    // objects carry the vertical link type instead.
                    case LinkedObjectsForProductGroups.WSIDToMullV:

                        nParentObjID = oParentObj.ObjectIDInt; //WS ID

                        strCommand = "SELECT mullvalues.* ";
                        strCommand += "FROM MullValues INNER JOIN (WindowSets INNER JOIN WindowSetsToMulls ON WindowSets.WindowSetID = WindowSetsToMulls.WindowSetID) ON MullValues.MullID = WindowSetsToMulls.MullID ";
                        strCommand += "where WindowSetsToMulls.WindowSetID = @WindowSetID and ";
                        strCommand += "Mullvalues.MullOrientation = 0 ";
                        strCommand += "order by mullorder";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@WindowSetID", nParentObjID);
                        da = new SqlDataAdapter(oComm);
                        ds = new DataSet();

                        da.Fill(ds, "mullvalues");

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            Guid guidID = (Guid)row["MullID"];
                            string strName = (string)row["DisplayName"];

                            clsCombinationLinkObject oMullObj = new clsCombinationLinkObject(oParentObj, 2, guidID, strName, LinkedObjectsForProductGroups.WSIDToMullV, -1, -1);
                            TreeNode oNewChildNode = new TreeNode(strName);
                            oNewChildNode.Tag = oMullObj;
                            LoadChildrenNodes(oNewChildNode, oMullObj);
                            m_oHaveLoadedChildren.Add(oNewChildNode, true);
                            oNode.Nodes.Add(oNewChildNode);
                        }
                        break;


                    // On a dimension object node this adds the single Dimension Answers category
                    // and stops; on the Dimensions category node it goes on to list the window
                    // set's dimensions.
                    case LinkedObjectsForProductGroups.Dimension:

                        if (bParentObj)
                        {
                            TreeNode oNewNode = new TreeNode("Dimension Answers");
                            oNewNode.Tag = LinkedObjectsForProductGroups.DimensionAnswer;
                            LoadChildrenNodes(oNewNode, (clsCombinationLinkObject)oNode.Tag);
                            m_oHaveLoadedChildren.Add(oNewNode, true);
                            oNode.Nodes.Add(oNewNode);

                            return;
                        }

                        // Here oParentObj is the window set, because the Dimensions category was
                        // filled with the window set passed down from the root.
                        nParentObjID = oParentObj.ObjectIDInt; //WS ID

                        //Pull the dimension records related to this window set
                        strCommand = "select Dimensions.* FROM Dimensions INNER JOIN WindowSetsToDimensions ON Dimensions.DimensionID = WindowSetsToDimensions.DimensionID ";
                        strCommand += "where WindowSetsToDimensions.WindowSetID = @WindowSetID";
                        strCommand += " order by DimensionOrder";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@WindowSetID", nParentObjID);
                        da = new SqlDataAdapter(oComm);
                        ds = new DataSet();

                        da.Fill(ds, "Dimensions");

                        // Dimensions are Guid-keyed level-2 objects in DimensionOrder; each is
                        // recursed at once, which takes the object-node branch above and gives it
                        // its answers category.
                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            Guid guidID = (Guid)row["DimensionID"];
                            string strName = (string)row["DisplayName"];

                            clsCombinationLinkObject oTempObj = new clsCombinationLinkObject(oParentObj, 2, guidID, strName, LinkedObjectsForProductGroups.Dimension, -1, -1);
                            TreeNode oNewChildNode = new TreeNode(strName);
                            oNewChildNode.Tag = oTempObj;
                            LoadChildrenNodes(oNewChildNode, oTempObj);
                            m_oHaveLoadedChildren.Add(oNewChildNode, true);
                            oNode.Nodes.Add(oNewChildNode);
                        }

                        break;

                    // Runs for the Dimension Answers category, whose parent object is a dimension:
                    // the dimension's parent supplies the window set ID and the dimension its
                    // Guid, since answers are linked per window set and dimension pair. Answers
                    // become level-3 Guid objects.
                    case LinkedObjectsForProductGroups.DimensionAnswer:

                        nParentObjID = oParentObj.ParentObject.ObjectIDInt; //WS ID
                        guidParentObjID = oParentObj.ObjectIDGuid;

                        //Pull the dimension answers related to this window set and dimension.
                        strCommand = "SELECT DimensionAnswers.AnswerID, DimensionAnswers.DisplayName, DimensionAnswers.AnswerOrder FROM DimensionAnswers INNER JOIN DimensionsToDimensionAnswers ON DimensionAnswers.AnswerID = DimensionsToDimensionAnswers.AnswerID ";
                        strCommand += "where DimensionsToDimensionAnswers.WindowSetID = @WindowSetID and DimensionsToDimensionAnswers.DimensionID = @DimensionID ";
                        strCommand += "order by AnswerOrder";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@WindowSetID", nParentObjID);
                        oComm.Parameters.AddWithValue("@DimensionID", guidParentObjID);
                        da = new SqlDataAdapter(oComm);
                        ds = new DataSet();

                        da.Fill(ds, "DimensionAnswers");

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            Guid guidID = (Guid)row["AnswerID"];
                            string strName = (string)row["DisplayName"];

                            clsCombinationLinkObject oTempObj = new clsCombinationLinkObject(oParentObj, 3, guidID, strName, LinkedObjectsForProductGroups.DimensionAnswer, -1, -1);
                            TreeNode oNewChildNode = new TreeNode(strName);
                            oNewChildNode.Tag = oTempObj;
                            LoadChildrenNodes(oNewChildNode, oTempObj);
                            m_oHaveLoadedChildren.Add(oNewChildNode, true);
                            oNode.Nodes.Add(oNewChildNode);
                        }

                        break;

                    // Mirrors the Dimension case: an object node gets a Layout Answers category,
                    // and the category node lists the window set's layout questions in
                    // QuestionOrder as level-2 Guid objects.
                    case LinkedObjectsForProductGroups.LayoutQuestion:

                        if (bParentObj)
                        {
                            TreeNode oNewNode = new TreeNode("Layout Answers");
                            oNewNode.Tag = LinkedObjectsForProductGroups.LayoutAnswer;
                            LoadChildrenNodes(oNewNode, (clsCombinationLinkObject)oNode.Tag);
                            m_oHaveLoadedChildren.Add(oNewNode, true);
                            oNode.Nodes.Add(oNewNode);

                            return;
                        }

                        nParentObjID = oParentObj.ObjectIDInt; //WS ID

                        //Pull the layout questions related to this window set
                        strCommand = "SELECT LayoutQuestions.QuestionID, LayoutQuestions.DisplayName, LayoutQuestions.QuestionOrder ";
                        strCommand += "FROM WindowSets INNER JOIN (LayoutQuestions INNER JOIN WindowSetsToLayoutQuestions ON LayoutQuestions.QuestionID = WindowSetsToLayoutQuestions.QuestionID) ON WindowSets.WindowSetID = WindowSetsToLayoutQuestions.WindowSetID ";
                        strCommand += "where WindowSetsToLayoutQuestions.WindowSetID = @WindowSetID";
                        strCommand += " order by QuestionOrder";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@WindowSetID", nParentObjID);
                        da = new SqlDataAdapter(oComm);
                        ds = new DataSet();

                        da.Fill(ds, "LayoutQuestions");

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            Guid guidID = (Guid)row["QuestionID"];
                            string strName = (string)row["DisplayName"];

                            clsCombinationLinkObject oTempObj = new clsCombinationLinkObject(oParentObj, 2, guidID, strName, LinkedObjectsForProductGroups.LayoutQuestion, -1, -1);
                            TreeNode oNewChildNode = new TreeNode(strName);
                            oNewChildNode.Tag = oTempObj;
                            LoadChildrenNodes(oNewChildNode, oTempObj);
                            m_oHaveLoadedChildren.Add(oNewChildNode, true);
                            oNode.Nodes.Add(oNewChildNode);
                        }

                        break;

                    // Layout answers are keyed by window set and question together: the question
                    // object's parent gives the window set ID and the question its Guid. They
                    // become level-3 objects.
                    case LinkedObjectsForProductGroups.LayoutAnswer:

                        nParentObjID = oParentObj.ParentObject.ObjectIDInt; //WS ID
                        guidParentObjID = oParentObj.ObjectIDGuid;

                        //Pull the layout answers related to this window set and layout question.
                        strCommand = "Select LayoutAnswers.AnswerID, LayoutAnswers.DisplayName, LayoutAnswers.AnswerOrder ";
                        strCommand += "FROM ((LayoutQuestions INNER JOIN LayoutQuestionsToAnswers ON LayoutQuestions.QuestionID = LayoutQuestionsToAnswers.QuestionID) INNER JOIN WindowSets ON LayoutQuestionsToAnswers.WindowSetID = WindowSets.WindowSetID) INNER JOIN LayoutAnswers ON LayoutQuestionsToAnswers.AnswerID = LayoutAnswers.AnswerID ";
                        strCommand += "WHERE (((LayoutQuestionsToAnswers.WindowSetID)= @WindowSetID) AND ((LayoutQuestionsToAnswers.QuestionID)= @QuestionID)) ";
                        strCommand += "Order By AnswerOrder";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@WindowSetID", nParentObjID);
                        oComm.Parameters.AddWithValue("@QuestionID", guidParentObjID);
                        da = new SqlDataAdapter(oComm);
                        ds = new DataSet();

                        da.Fill(ds, "LayoutAnswers");

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            Guid guidID = (Guid)row["AnswerID"];
                            string strName = (string)row["DisplayName"];

                            clsCombinationLinkObject oTempObj = new clsCombinationLinkObject(oParentObj, 3, guidID, strName, LinkedObjectsForProductGroups.LayoutAnswer, -1, -1);
                            TreeNode oNewChildNode = new TreeNode(strName);
                            oNewChildNode.Tag = oTempObj;
                            LoadChildrenNodes(oNewChildNode, oTempObj);
                            m_oHaveLoadedChildren.Add(oNewChildNode, true);
                            oNode.Nodes.Add(oNewChildNode);
                        }

                        break;

                    // A window object node gets five subcategories, for window dimensions,
                    // questions, grille apps, grille patterns and wrappings, each filled with the
                    // window as parent object. The Windows category node instead lists the windows
                    // of the window set.
                    case LinkedObjectsForProductGroups.WSIDtoWID:

                        if (bParentObj)
                        {
                            TreeNode oNewNode = new TreeNode("Window Dimensions");
                            oNewNode.Tag = LinkedObjectsForProductGroups.WindowDimension;
                            LoadChildrenNodes(oNewNode, (clsCombinationLinkObject)oNode.Tag);
                            m_oHaveLoadedChildren.Add(oNewNode, true);
                            oNode.Nodes.Add(oNewNode);

                            TreeNode oNewNodeQ = new TreeNode("Questions");
                            oNewNodeQ.Tag = LinkedObjectsForProductGroups.Question;
                            LoadChildrenNodes(oNewNodeQ, (clsCombinationLinkObject)oNode.Tag);
                            m_oHaveLoadedChildren.Add(oNewNodeQ, true);
                            oNode.Nodes.Add(oNewNodeQ);

                            TreeNode oNewNodeGAS = new TreeNode("Grille Apps");
                            oNewNodeGAS.Tag = LinkedObjectsForProductGroups.GrilleApp;
                            LoadChildrenNodes(oNewNodeGAS, (clsCombinationLinkObject)oNode.Tag);
                            m_oHaveLoadedChildren.Add(oNewNodeGAS, true);
                            oNode.Nodes.Add(oNewNodeGAS);

                            TreeNode oNewNodeGPat = new TreeNode("Grille Patterns");
                            oNewNodeGPat.Tag = LinkedObjectsForProductGroups.GrillePattern;
                            LoadChildrenNodes(oNewNodeGPat, (clsCombinationLinkObject)oNode.Tag);
                            m_oHaveLoadedChildren.Add(oNewNodeGPat, true);
                            oNode.Nodes.Add(oNewNodeGPat);

                            TreeNode oNewNodeWrap = new TreeNode("Wrappings");
                            oNewNodeWrap.Tag = LinkedObjectsForProductGroups.WSIDtoWIDtoWrapping;
                            LoadChildrenNodes(oNewNodeWrap, (clsCombinationLinkObject)oNode.Tag);
                            m_oHaveLoadedChildren.Add(oNewNodeWrap, true);
                            oNode.Nodes.Add(oNewNodeWrap);
                             
                            return;
                        }

                        // Here oParentObj is the window set; windows are found through
                        // WindowsToWindowSets on its WSID and WID columns, in WindowID order.
                        nParentObjID = oParentObj.ObjectIDInt; //WS ID

                        strCommand = "select Windows.WindowID, Windows.Name from Windows Inner Join WindowsToWindowSets on Windows.WindowID = WindowsToWindowSets.WID Where WindowsToWindowSets.WSID = @WindowSetID order by WindowID";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@WindowSetID", nParentObjID);
                        da = new SqlDataAdapter(oComm);
                        ds = new DataSet();

                        da.Fill(ds, "Windows");

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            int nID = (int) row["WindowID"];
                            string strName = (string) row["Name"];

                            // Windows are level-2 integer objects labelled ID - Name. Recursing
                            // into each one right away adds its five subcategories, which run
                            // their own queries, so opening one window set issues several queries
                            // per window.
                            clsCombinationLinkObject oTempObj = new clsCombinationLinkObject(oParentObj, 2, nID, strName, LinkedObjectsForProductGroups.WSIDtoWID, -1, -1);
                            TreeNode oNewChildNode = new TreeNode(nID + " - " + strName);
                            oNewChildNode.Tag = oTempObj;
                            LoadChildrenNodes(oNewChildNode, oTempObj);
                            m_oHaveLoadedChildren.Add(oNewChildNode, true);
                            oNode.Nodes.Add(oNewChildNode);
                        }

                        break;

                    // An object node gets a Grille App Questions category; the category node lists
                    // the grille apps attached to the window (oParentObj is the window here) in
                    // grilleapporder as level-3 integer objects.
                    case LinkedObjectsForProductGroups.GrilleApp:

                        if (bParentObj)
                        {
                            TreeNode oNewNode = new TreeNode("Grille App Questions");
                            oNewNode.Tag = LinkedObjectsForProductGroups.GrilleAppQuestion;
                            LoadChildrenNodes(oNewNode, (clsCombinationLinkObject)oNode.Tag);
                            m_oHaveLoadedChildren.Add(oNewNode, true);
                            oNode.Nodes.Add(oNewNode);

                            return;
                        }

                        nParentObjID = oParentObj.ObjectIDInt; //Window ID

                        strCommand = "SELECT GrilleApp.GAI, GrilleApp.DisplayName, GrilleApp.GrilleAppOrder FROM GrilleApp INNER JOIN GrilleAppToWindow ON GrilleApp.GAI = GrilleAppToWindow.GAI WHERE GrilleAppToWindow.WindowID = @WindowID order by grilleapporder";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@WindowID", nParentObjID);
                        da = new SqlDataAdapter(oComm);
                        ds = new DataSet();

                        da.Fill(ds, "GrilleApp");

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            int nID = (int)row["GAI"];
                            string strName = (string)row["DisplayName"];

                            clsCombinationLinkObject oTempObj = new clsCombinationLinkObject(oParentObj, 3, nID, strName, LinkedObjectsForProductGroups.GrilleApp, -1, -1);
                            TreeNode oNewChildNode = new TreeNode(nID + " - " + strName);
                            oNewChildNode.Tag = oTempObj;
                            LoadChildrenNodes(oNewChildNode, oTempObj);
                            m_oHaveLoadedChildren.Add(oNewChildNode, true);
                            oNode.Nodes.Add(oNewChildNode);
                        }

                        break;

                    // A grille app object node gets a Grille App Answers category; the questions
                    // category node lists the app's questions by GAI as level-4 Guid objects.
                    case LinkedObjectsForProductGroups.GrilleAppQuestion:

                        if (bParentObj)
                        {
                            TreeNode oNewNode = new TreeNode("Grille App Answers");
                            oNewNode.Tag = LinkedObjectsForProductGroups.GrilleAppAnswer;
                            LoadChildrenNodes(oNewNode, (clsCombinationLinkObject)oNode.Tag);
                            m_oHaveLoadedChildren.Add(oNewNode, true);
                            oNode.Nodes.Add(oNewNode);

                            return;
                        }

                        nParentObjID = oParentObj.ObjectIDInt; //GrilleApp ID

                        strCommand = "SELECT GrilleAppQuestion.QuestionID, GrilleAppQuestion.DisplayName, GrilleAppQuestion.QuestionOrder ";
                        strCommand += "FROM GrilleApp INNER JOIN (GrilleAppQuestion INNER JOIN GrilleAppToQuestion ON GrilleAppQuestion.QuestionID = GrilleAppToQuestion.QuestionID) ON GrilleApp.GAI = GrilleAppToQuestion.GAI ";
                        strCommand += "where GrilleAppToQuestion.GAI = @GAI order by questionorder";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@GAI", nParentObjID);
                        da = new SqlDataAdapter(oComm);
                        ds = new DataSet();

                        da.Fill(ds, "GrilleAppQuestion");

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            Guid guidID = (Guid)row["QuestionID"];
                            string strName = (string)row["DisplayName"];

                            clsCombinationLinkObject oTempObj = new clsCombinationLinkObject(oParentObj, 4, guidID, strName, LinkedObjectsForProductGroups.GrilleAppQuestion, -1, -1);
                            TreeNode oNewChildNode = new TreeNode(strName);
                            oNewChildNode.Tag = oTempObj;
                            LoadChildrenNodes(oNewChildNode, oTempObj);
                            m_oHaveLoadedChildren.Add(oNewChildNode, true);
                            oNode.Nodes.Add(oNewChildNode);
                        }

                        break;

                    // Answers depend on both app and question: the question object's parent is the
                    // grille app giving GAI, and the question gives its Guid. Results are level-5
                    // objects, the deepest level FillDataRow writes.
                    case LinkedObjectsForProductGroups.GrilleAppAnswer:

                        nParentObjID = oParentObj.ParentObject.ObjectIDInt; //GrilleApp ID
                        guidParentObjID = oParentObj.ObjectIDGuid;

                        strCommand = "select GrilleAppAnswer.AnswerID, GrilleAppAnswer.DisplayName, GrilleAppAnswer.AnswerOrder ";
                        strCommand += "FROM ((GrilleAppQuestion INNER JOIN GrilleAppQuestionToAnswer ON GrilleAppQuestion.QuestionID = GrilleAppQuestionToAnswer.QuestionID) INNER JOIN GrilleApp ON GrilleAppQuestionToAnswer.GAI = GrilleApp.GAI) INNER JOIN GrilleAppAnswer ON GrilleAppQuestionToAnswer.AnswerID = GrilleAppAnswer.AnswerID ";
                        strCommand += "WHERE (((GrilleAppQuestionToAnswer.GAI)= @GAI) AND ((GrilleAppQuestionToAnswer.QuestionID)= @QuestionID)) ";
                        strCommand += "order by answerorder";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@GAI", nParentObjID);
                        oComm.Parameters.AddWithValue("@QuestionID", guidParentObjID);
                        da = new SqlDataAdapter(oComm);
                        ds = new DataSet();

                        da.Fill(ds, "GrilleAppAnswer");

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            Guid guidID = (Guid)row["AnswerID"];
                            string strName = (string)row["DisplayName"];

                            clsCombinationLinkObject oTempObj = new clsCombinationLinkObject(oParentObj, 5, guidID, strName, LinkedObjectsForProductGroups.GrilleAppAnswer, -1, -1);
                            TreeNode oNewChildNode = new TreeNode(strName);
                            oNewChildNode.Tag = oTempObj;
                            LoadChildrenNodes(oNewChildNode, oTempObj);
                            m_oHaveLoadedChildren.Add(oNewChildNode, true);
                            oNode.Nodes.Add(oNewChildNode);
                        }

                        break;

                    // Same shape as grille apps, using GrillePatternToWindow and GPI: patterns
                    // become level-3 integer objects under a window, and a pattern object node
                    // gets a questions category.
                    case LinkedObjectsForProductGroups.GrillePattern:

                        if (bParentObj)
                        {
                            TreeNode oNewNode = new TreeNode("Grille Pattern Questions");
                            oNewNode.Tag = LinkedObjectsForProductGroups.GrillePatternQuestion;
                            LoadChildrenNodes(oNewNode, (clsCombinationLinkObject)oNode.Tag);
                            m_oHaveLoadedChildren.Add(oNewNode, true);
                            oNode.Nodes.Add(oNewNode);

                            return;
                        }

                        nParentObjID = oParentObj.ObjectIDInt; //Window ID

                        strCommand = "SELECT GrillePattern.GPI, GrillePattern.DisplayName, GrillePattern.GrillePatternOrder FROM GrillePattern INNER JOIN GrillePatternToWindow ON GrillePattern.GPI = GrillePatternToWindow.GPI WHERE GrillePatternToWindow.WindowID = @WindowID order by grillepatternorder";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@WindowID", nParentObjID);
                        da = new SqlDataAdapter(oComm);
                        ds = new DataSet();

                        da.Fill(ds, "GrillePattern");

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            int nID = (int)row["GPI"];
                            string strName = (string)row["DisplayName"];

                            clsCombinationLinkObject oTempObj = new clsCombinationLinkObject(oParentObj, 3, nID, strName, LinkedObjectsForProductGroups.GrillePattern, -1, -1);
                            TreeNode oNewChildNode = new TreeNode(nID + " - " + strName);
                            oNewChildNode.Tag = oTempObj;
                            LoadChildrenNodes(oNewChildNode, oTempObj);
                            m_oHaveLoadedChildren.Add(oNewChildNode, true);
                            oNode.Nodes.Add(oNewChildNode);
                        }

                        break;

                    // Pattern questions found by GPI become level-4 Guid objects; a question
                    // object node gets the Grille Pattern Answers category.
                    case LinkedObjectsForProductGroups.GrillePatternQuestion:

                        if (bParentObj)
                        {
                            TreeNode oNewNode = new TreeNode("Grille Pattern Answers");
                            oNewNode.Tag = LinkedObjectsForProductGroups.GrillePatternAnswer;
                            LoadChildrenNodes(oNewNode, (clsCombinationLinkObject)oNode.Tag);
                            m_oHaveLoadedChildren.Add(oNewNode, true);
                            oNode.Nodes.Add(oNewNode);

                            return;
                        }

                        nParentObjID = oParentObj.ObjectIDInt; //GrillePattern ID

                        strCommand = "SELECT GrillePatternQuestion.QuestionID, GrillePatternQuestion.DisplayName, GrillePatternQuestion.QuestionOrder ";
                        strCommand += "FROM GrillePattern INNER JOIN (GrillePatternQuestion INNER JOIN GrillePatternToQuestion ON GrillePatternQuestion.QuestionID = GrillePatternToQuestion.QuestionID) ON GrillePattern.GPI = GrillePatternToQuestion.GPI ";
                        strCommand += "where GrillePatternToQuestion.GPI = @GPI order by questionorder";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@GPI", nParentObjID);
                        da = new SqlDataAdapter(oComm);
                        ds = new DataSet();

                        da.Fill(ds, "GrillePatternQuestion");

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            Guid guidID = (Guid)row["QuestionID"];
                            string strName = (string)row["DisplayName"];

                            clsCombinationLinkObject oTempObj = new clsCombinationLinkObject(oParentObj, 4, guidID, strName, LinkedObjectsForProductGroups.GrillePatternQuestion, -1, -1);
                            TreeNode oNewChildNode = new TreeNode(strName);
                            oNewChildNode.Tag = oTempObj;
                            LoadChildrenNodes(oNewChildNode, oTempObj);
                            m_oHaveLoadedChildren.Add(oNewChildNode, true);
                            oNode.Nodes.Add(oNewChildNode);
                        }

                        break;

                    // Pattern answers filter on the GPI of the question's parent pattern and on
                    // the question Guid, giving level-5 objects in answer order.
                    case LinkedObjectsForProductGroups.GrillePatternAnswer:

                        nParentObjID = oParentObj.ParentObject.ObjectIDInt; //GrillePattern ID
                        guidParentObjID = oParentObj.ObjectIDGuid;

                        strCommand = "select GrillePatternAnswer.AnswerID, GrillePatternAnswer.DisplayName, GrillePatternAnswer.AnswerOrder ";
                        strCommand += "FROM ((GrillePatternQuestion INNER JOIN GrillePatternQuestionToAnswer ON GrillePatternQuestion.QuestionID = GrillePatternQuestionToAnswer.QuestionID) INNER JOIN GrillePattern ON GrillePatternQuestionToAnswer.GPI = GrillePattern.GPI) INNER JOIN GrillePatternAnswer ON GrillePatternQuestionToAnswer.AnswerID = GrillePatternAnswer.AnswerID ";
                        strCommand += "WHERE (((GrillePatternQuestionToAnswer.GPI)= @GPI) AND ((GrillePatternQuestionToAnswer.QuestionID)= @QuestionID)) ";
                        strCommand += "order by answerorder";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@GPI", nParentObjID);
                        oComm.Parameters.AddWithValue("@QuestionID", guidParentObjID);
                        da = new SqlDataAdapter(oComm);
                        ds = new DataSet();

                        da.Fill(ds, "GrillePatternAnswer");

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            Guid guidID = (Guid)row["AnswerID"];
                            string strName = (string)row["DisplayName"];

                            clsCombinationLinkObject oTempObj = new clsCombinationLinkObject(oParentObj, 5, guidID, strName, LinkedObjectsForProductGroups.GrillePatternAnswer, -1, -1);
                            TreeNode oNewChildNode = new TreeNode(strName);
                            oNewChildNode.Tag = oTempObj;
                            LoadChildrenNodes(oNewChildNode, oTempObj);
                            m_oHaveLoadedChildren.Add(oNewChildNode, true);
                            oNode.Nodes.Add(oNewChildNode);
                        }

                        break;

                    // An object node gets an Answers category. The category node lists the
                    // window's questions ordered by question group order, then group ID, then
                    // question order, so questions of one group stay together; they become level-3
                    // Guid objects.
                    case LinkedObjectsForProductGroups.Question:

                        if (bParentObj)
                        {
                            TreeNode oNewNode = new TreeNode("Answers");
                            oNewNode.Tag = LinkedObjectsForProductGroups.Answer;
                            LoadChildrenNodes(oNewNode, (clsCombinationLinkObject)oNode.Tag);
                            m_oHaveLoadedChildren.Add(oNewNode, true);
                            oNode.Nodes.Add(oNewNode);

                            return;
                        }

                        // oParentObj is the window here, so its integer ID is the
                        // WindowsToQuestions filter.
                        nParentObjID = oParentObj.ObjectIDInt;

                        strCommand = "SELECT questions.QuestionID, Questions.DisplayName, Questions.GroupID, Questions.QuestionOrder, QuestionGroups.GroupOrder ";
                        strCommand += "FROM (QuestionGroups INNER JOIN Questions ON QuestionGroups.GroupID = Questions.GroupID) INNER JOIN WindowsToQuestions ON Questions.QuestionID = WindowsToQuestions.QuestionID ";
                        strCommand += "where windowstoquestions.WindowID = @WindowID";
                        strCommand += " order by GroupOrder, Questions.GroupID, QuestionOrder";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@WindowID", nParentObjID);
                        da = new SqlDataAdapter(oComm);
                        ds = new DataSet();

                        da.Fill(ds, "Questions");

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            Guid guidID = (Guid)row["QuestionID"];
                            string strName = (string)row["DisplayName"];

                            clsCombinationLinkObject oTempObj = new clsCombinationLinkObject(oParentObj, 3, guidID, strName, LinkedObjectsForProductGroups.Question, -1, -1);
                            TreeNode oNewChildNode = new TreeNode(strName);
                            oNewChildNode.Tag = oTempObj;
                            LoadChildrenNodes(oNewChildNode, oTempObj);
                            m_oHaveLoadedChildren.Add(oNewChildNode, true);
                            oNode.Nodes.Add(oNewChildNode);
                        }

                        break;

                    // Answers are stored per window and question in WindowQuestionsToAnswers: the
                    // question's parent gives the window ID, the question its Guid, and the
                    // results are level-4 objects.
                    case LinkedObjectsForProductGroups.Answer:

                        nParentObjID = oParentObj.ParentObject.ObjectIDInt; //ID of window
                        guidParentObjID =  oParentObj.ObjectIDGuid; //ID of question

                        strCommand = "SELECT Answers.AnswerID, Answers.DisplayName, Answers.AnswerOrder  ";
                        strCommand += "FROM Questions INNER JOIN (Windows INNER JOIN (Answers INNER JOIN WindowQuestionsToAnswers ON Answers.AnswerID = WindowQuestionsToAnswers.AnswerID) ON Windows.WindowID = WindowQuestionsToAnswers.WindowID) ON Questions.QuestionID = WindowQuestionsToAnswers.QuestionID ";
                        strCommand += "where WindowQuestionsToAnswers.WindowID = @WindowID and WindowQuestionsToAnswers.QuestionID = @QuestionID ";
                        strCommand += "order by Answers.AnswerOrder";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@WindowID", nParentObjID);
                        oComm.Parameters.AddWithValue("@QuestionID", guidParentObjID);
                        da = new SqlDataAdapter(oComm);
                        ds = new DataSet();

                        da.Fill(ds, "Answers");

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            Guid guidID = (Guid)row["AnswerID"];
                            string strName = (string)row["DisplayName"];

                            clsCombinationLinkObject oTempObj = new clsCombinationLinkObject(oParentObj, 4, guidID, strName, LinkedObjectsForProductGroups.Answer, -1, -1);
                            TreeNode oNewChildNode = new TreeNode(strName);
                            oNewChildNode.Tag = oTempObj;
                            LoadChildrenNodes(oNewChildNode, oTempObj);
                            m_oHaveLoadedChildren.Add(oNewChildNode, true);
                            oNode.Nodes.Add(oNewChildNode);
                        }

                        break;

                    // Window dimensions of the window as level-3 Guid objects in DimensionOrder; a
                    // dimension object node gets a Window Dimension Answers category.
                    case LinkedObjectsForProductGroups.WindowDimension:

                        if (bParentObj)
                        {
                            TreeNode oNewNode = new TreeNode("Window Dimension Answers");
                            oNewNode.Tag = LinkedObjectsForProductGroups.WindowDimensionAnswer;
                            LoadChildrenNodes(oNewNode, (clsCombinationLinkObject)oNode.Tag);
                            m_oHaveLoadedChildren.Add(oNewNode, true);
                            oNode.Nodes.Add(oNewNode);

                            return;
                        }

                        nParentObjID = oParentObj.ObjectIDInt;

                        //Pull the window dimension record related to this window
                        strCommand = "select WindowDimensions.DimensionID, WindowDimensions.DisplayName, WindowDimensions.DimensionOrder ";
                        strCommand += "FROM WindowDimensions INNER JOIN WindowsToDimensions ON WindowDimensions.DimensionID = WindowsToDimensions.DimensionID ";
                        strCommand += "where WindowsToDimensions.WindowID = @WindowID ";
                        strCommand += "order by DimensionOrder";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@WindowID", nParentObjID);
                        da = new SqlDataAdapter(oComm);
                        ds = new DataSet();

                        da.Fill(ds, "WindowDimensions");

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            Guid guidID = (Guid)row["DimensionID"];
                            string strName = (string)row["DisplayName"];

                            clsCombinationLinkObject oTempObj = new clsCombinationLinkObject(oParentObj, 3, guidID, strName, LinkedObjectsForProductGroups.WindowDimension, -1, -1);
                            TreeNode oNewChildNode = new TreeNode(strName);
                            oNewChildNode.Tag = oTempObj;
                            LoadChildrenNodes(oNewChildNode, oTempObj);
                            m_oHaveLoadedChildren.Add(oNewChildNode, true);
                            oNode.Nodes.Add(oNewChildNode);
                        }

                        break;

                    // Window dimension answers filter on the window ID, taken from the dimension's
                    // parent, and on the dimension Guid, and become level-4 objects.
                    case LinkedObjectsForProductGroups.WindowDimensionAnswer:

                        nParentObjID = oParentObj.ParentObject.ObjectIDInt; //ID of window
                        guidParentObjID = oParentObj.ObjectIDGuid; //ID of window dimension

                        strCommand = "SELECT WindowDimensionAnswers.AnswerID, WindowDimensionAnswers.DisplayName, WindowDimensionAnswers.AnswerOrder ";
                        strCommand += "FROM WindowDimensionAnswers INNER JOIN WindowDimensionsToDimensionAnswers ON WindowDimensionAnswers.AnswerID = WindowDimensionsToDimensionAnswers.AnswerID ";
                        strCommand += "where WindowDimensionsToDimensionAnswers.WindowID = @WindowID and WindowDimensionsToDimensionAnswers.DimensionID = @DimensionID ";
                        strCommand += "order by AnswerOrder";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@WindowID", nParentObjID);
                        oComm.Parameters.AddWithValue("@DimensionID", guidParentObjID);
                        da = new SqlDataAdapter(oComm);
                        ds = new DataSet();

                        da.Fill(ds, "WindowDimensionAnswers");

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            Guid guidID = (Guid)row["AnswerID"];
                            string strName = (string)row["DisplayName"];

                            clsCombinationLinkObject oTempObj = new clsCombinationLinkObject(oParentObj, 4, guidID, strName, LinkedObjectsForProductGroups.WindowDimensionAnswer, -1, -1);
                            TreeNode oNewChildNode = new TreeNode(strName);
                            oNewChildNode.Tag = oTempObj;
                            LoadChildrenNodes(oNewChildNode, oTempObj);
                            m_oHaveLoadedChildren.Add(oNewChildNode, true);
                            oNode.Nodes.Add(oNewChildNode);
                        }

                        break;

                    // A wrapping object node gets a Wrapping Questions category. The Wrappings
                    // category reads the window's WrapID from Windows and makes a level-3 object
                    // per returned row, labelled with the number's text because no wrapping name
                    // is joined.
                    case LinkedObjectsForProductGroups.WSIDtoWIDtoWrapping:

                        if (bParentObj)
                        {
                            TreeNode oNewNode = new TreeNode("Wrapping Questions");
                            oNewNode.Tag = LinkedObjectsForProductGroups.WrappingQuestion;
                            LoadChildrenNodes(oNewNode, (clsCombinationLinkObject)oNode.Tag);
                            m_oHaveLoadedChildren.Add(oNewNode, true);
                            oNode.Nodes.Add(oNewNode);

                            return;
                        }

                        nParentObjID = oParentObj.ObjectIDInt;

                        //Pull the wrapping choice based on the ID in the windows table.
                        strCommand = "Select Windows.WrapID from Windows Where Windows.WindowID = @WindowID"; 

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@WindowID", nParentObjID);
                        da = new SqlDataAdapter(oComm);
                        ds = new DataSet();

                        da.Fill(ds, "Windows");

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            // A null WrapID makes this cast throw InvalidCastException, which ends
                            // the load of the whole window set.
                            int nID = (int)row["WrapID"];
                            string strName = row["WrapID"].ToString();

                            // The wrap object becomes the parent of Wrapping Questions, whose
                            // query uses its integer ID as the WrapID.
                            clsCombinationLinkObject oTempObj = new clsCombinationLinkObject(oParentObj, 3, nID, strName, LinkedObjectsForProductGroups.WSIDtoWIDtoWrapping, -1, -1);
                            TreeNode oNewChildNode = new TreeNode(strName);
                            oNewChildNode.Tag = oTempObj;
                            LoadChildrenNodes(oNewChildNode, oTempObj);
                            m_oHaveLoadedChildren.Add(oNewChildNode, true);
                            oNode.Nodes.Add(oNewChildNode);
                        }

                        break;

                    // Wrapping questions of the wrap (oParentObj is the wrapping object) ordered
                    // by group order, group ID and question order, as level-4 Guid objects; a
                    // question object node gets a Wrapping Answers category.
                    case LinkedObjectsForProductGroups.WrappingQuestion:

                        if (bParentObj)
                        {
                            TreeNode oNewNode = new TreeNode("Wrapping Answers");
                            oNewNode.Tag = LinkedObjectsForProductGroups.WrappingAnswer;
                            LoadChildrenNodes(oNewNode, (clsCombinationLinkObject)oNode.Tag);
                            m_oHaveLoadedChildren.Add(oNewNode, true);
                            oNode.Nodes.Add(oNewNode);

                            return;
                        }

                        nParentObjID = oParentObj.ObjectIDInt;

                        strCommand = "SELECT WrappingQuestions.QuestionID, WrappingQuestions.DisplayName  ";
                        strCommand += "FROM (WrappingQuestionGroups INNER JOIN WrappingQuestions ON WrappingQuestionGroups.GroupID = WrappingQuestions.GroupID) INNER JOIN WrapToQuestions ON WrappingQuestions.QuestionID = WrapToQuestions.QuestionID ";
                        strCommand += "where WrapToQuestions.WrapID = @WrapID";
                        strCommand += " order by GroupOrder,  WrappingQuestions.GroupID, QuestionOrder";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@WrapID", nParentObjID);
                        da = new SqlDataAdapter(oComm);
                        ds = new DataSet();

                        da.Fill(ds, "WrappingQuestions");

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            Guid guidID = (Guid)row["QuestionID"];
                            string strName = (string)row["DisplayName"];

                            clsCombinationLinkObject oTempObj = new clsCombinationLinkObject(oParentObj, 4, guidID, strName, LinkedObjectsForProductGroups.WrappingQuestion, -1, -1);
                            TreeNode oNewChildNode = new TreeNode(strName);
                            oNewChildNode.Tag = oTempObj;
                            LoadChildrenNodes(oNewChildNode, oTempObj);
                            m_oHaveLoadedChildren.Add(oNewChildNode, true);
                            oNode.Nodes.Add(oNewChildNode);
                        }

                        break;

                    // Wrapping answers filter on the WrapID from the question's parent and on the
                    // question Guid, giving level-5 objects in AnswerOrder.
                    case LinkedObjectsForProductGroups.WrappingAnswer:

                        nParentObjID = oParentObj.ParentObject.ObjectIDInt;
                        guidParentObjID = oParentObj.ObjectIDGuid;

                        strCommand = "SELECT WrappingAnswers.AnswerID, WrappingAnswers.DisplayName  ";
                        strCommand += "FROM (WrappingAnswers INNER JOIN WrapQuestionsToAnswers ON WrappingAnswers.AnswerID = WrapQuestionsToAnswers.AnswerID) INNER JOIN WrappingQuestions ON WrapQuestionsToAnswers.QuestionID = WrappingQuestions.QuestionID ";
                        strCommand += "WHERE (((WrapQuestionsToAnswers.WrapID)=@WrapID) AND ((WrapQuestionsToAnswers.QuestionID) = @QuestionID)) ";
                        strCommand += "order by WrappingAnswers.AnswerOrder ";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@WrapID", nParentObjID);
                        oComm.Parameters.AddWithValue("@QuestionID", guidParentObjID);
                        da = new SqlDataAdapter(oComm);
                        ds = new DataSet();

                        da.Fill(ds, "WrappingAnswers");

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            Guid guidID = (Guid)row["AnswerID"];
                            string strName = (string)row["DisplayName"];

                            clsCombinationLinkObject oTempObj = new clsCombinationLinkObject(oParentObj, 5, guidID, strName, LinkedObjectsForProductGroups.WrappingAnswer, -1, -1);
                            TreeNode oNewChildNode = new TreeNode(strName);
                            oNewChildNode.Tag = oTempObj;
                            LoadChildrenNodes(oNewChildNode, oTempObj);
                            m_oHaveLoadedChildren.Add(oNewChildNode, true);
                            oNode.Nodes.Add(oNewChildNode);
                        }

                        break;

                }
            }
        }

        /// <summary>
        /// Reads every existing ProductGroupLinks row of one link type and adds a label chain for
        /// each under the category node. Each query joins the link's ID columns to the display
        /// tables so names come with the IDs; the joins are INNER, so a link whose objects no
        /// longer exist is not shown and not added to m_oExistingLinks. The window-set level is
        /// rebuilt from m_oWSIDDescriptions and the other levels with GenerateChildObject. Only the
        /// deepest level gets the real link type, product group and link ID, which SaveData and
        /// removal read.
        /// </summary>
        private void LoadLinkedObjectChildNodes(TreeNode oParentNode, LinkedObjectsForProductGroups LinkType)
        {
            if (oParentNode != null)
            {
                string strCommand = "",
                       strID = "",
                       strName = "";
                SqlCommand oComm = null;
                SqlDataReader oDR = null;

                int nID = -1,
                    nPGID = -1,
                    nLinkID = -1;
                Guid guidID = Guid.Empty;

                clsCombinationLinkObject oInsertObj,
                                         oTemp;
                bool bContinue;

                TreeNode oNode;

                switch (LinkType)
                {
                    // Window set to dimension links: ObjectIDInt is the window set and
                    // ObjectID2Guid the dimension. WITH (NOLOCK) reads without shared locks, so
                    // uncommitted rows can appear.
                    case LinkedObjectsForProductGroups.Dimension:

                        strCommand = "SELECT ProductGroupLinks.ObjectIDInt, ProductGroupLinks.ObjectID2Guid, ProductGroupLinks.ProductGroupID, ProductGroupLinks.ID, Dimensions.DisplayName from ProductGroupLinks WITH (NOLOCK) INNER JOIN Dimensions WITH (NOLOCK) ON Dimensions.DimensionID = ProductGroupLinks.ObjectID2Guid WHERE LinkType = @LinkType";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@LinkType", (int)LinkType);
                        // ExecuteReader needs the connection open and keeps it busy until
                        // oDR.Close after the loop.
                        oDR = oComm.ExecuteReader();

                        while (oDR.Read())
                        {
                            nID = -1;
                            nPGID = -1;
                            nLinkID = -1;

                            // A null window set, product group or link ID fails its int cast; the
                            // swallowed exception leaves that value at -1, and the check below
                            // skips the row.
                            try
                            {
                                nID = (int)oDR["ObjectIDInt"];
                                nPGID = (int)oDR["ProductGroupID"];
                                nLinkID = (int)oDR["ID"];
                            }
                            catch { }

                            if (nID != -1 && nPGID != -1 && nLinkID != -1)
                            {
                                strID = "";
                                // Rebuilds the chain: a level-1 window set object first, then
                                // GenerateChildObject wraps the level-2 dimension around it and
                                // returns the dimension, so oInsertObj ends as the deepest object.
                                oInsertObj = new clsCombinationLinkObject(1, nID, (string)m_oWSIDDescriptions[nID], LinkType, -1, -1);
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID2Guid", "DisplayName", 2, LinkType);
                                // ProductGroup and LinkID go on the deepest object, where SaveData
                                // and the remove handler read them.
                                oInsertObj.ProductGroup = nPGID;
                                oInsertObj.LinkID = nLinkID;

                                oTemp = oInsertObj;

                                oInsertObj.ProductGroup = nPGID;
                                bContinue = false;
                                // Builds the label from the deepest object upward, prepending each
                                // level. For dimension D under window set 3 named WS, the first
                                // pass gives D; the loop then stops because the window set has no
                                // parent, and the check below prepends it, giving 3 - WS > D.
                                // Stopping one level early means the root is added once, by that
                                // check.
                                do
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                    bContinue = true;
                                    oTemp = oTemp.ParentObject;
                                } while (oTemp != null && oTemp.ParentObject != null);

                                if (oTemp != null)
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                }

                                // The product group part follows " -> ", which AssembleNewChildren
                                // also splits on, so it becomes the last, highlighted node. With
                                // group 7 named PG the label is 3 - WS > D -> Product Group: 7 -
                                // PG.
                                strID += " -> Product Group: " + nPGID + " - " + (string)m_oPGDescriptions[nPGID];

                                // Only the chain's root carries the Tag and is added under the
                                // category; SaveData reads link objects from exactly these direct
                                // children.
                                oNode = AssembleNewChildren(strID);
                                oNode.Tag = oInsertObj;
                                
                                oParentNode.Nodes.Add(oNode);

                                //Store he existing links
                                m_oExistingLinks.Add(nLinkID);
                            }
                        }


                        // Remove and then Add replaces the flag, since Hashtable.Add rejects a key
                        // that is already present.
                        m_oHaveLoadedChildren.Remove(oParentNode);
                        m_oHaveLoadedChildren.Add(oParentNode, true);

                        oDR.Close();
                        break;

                    // Three levels: window set, dimension (ObjectID2Guid, named by
                    // Dimensions.DisplayName) and answer (ObjectID3Guid, aliased DAName so the two
                    // DisplayName columns can be told apart).
                    case LinkedObjectsForProductGroups.DimensionAnswer:

                        strCommand = "SELECT ProductGroupLinks.ObjectIDInt, ProductGroupLinks.ObjectID2Guid, ProductGroupLinks.ObjectID3Guid, ProductGroupLinks.ProductGroupID, ProductGroupLinks.ID, Dimensions.DisplayName, DimensionAnswers.DisplayName AS DAName from ProductGroupLinks WITH (NOLOCK) INNER JOIN Dimensions WITH (NOLOCK) ON Dimensions.DimensionID = ProductGroupLinks.ObjectID2Guid INNER JOIN DimensionAnswers WITH (NOLOCK) ON DimensionAnswers.AnswerID = ProductGroupLinks.ObjectID3Guid WHERE LinkType = @LinkType";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@LinkType", (int)LinkType);
                        oDR = oComm.ExecuteReader();

                        while (oDR.Read())
                        {
                            nID = -1;
                            nPGID = -1;
                            nLinkID = -1;

                            try
                            {
                                nID = (int)oDR["ObjectIDInt"];
                                nPGID = (int)oDR["ProductGroupID"];
                                nLinkID = (int)oDR["ID"];
                            }
                            catch { }

                            if (nID != -1 && nPGID != -1 && nLinkID != -1)
                            {
                                strID = "";
                                oInsertObj = new clsCombinationLinkObject(1, nID, (string)m_oWSIDDescriptions[nID], LinkType, -1, -1);
                                // The middle level gets default(LinkedObjectsForProductGroups) and
                                // only the deepest level the real type, since SaveData writes
                                // LinkType from the deepest object alone.
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID2Guid", "DisplayName", 2, default(LinkedObjectsForProductGroups));
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID3Guid", "DAName", 3, LinkType);
                                oInsertObj.ProductGroup = nPGID;
                                oInsertObj.LinkID = nLinkID;

                                oTemp = oInsertObj;

                                oInsertObj.ProductGroup = nPGID;
                                bContinue = false;
                                do
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                    bContinue = true;
                                    oTemp = oTemp.ParentObject;
                                } while (oTemp != null && oTemp.ParentObject != null);

                                if (oTemp != null)
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                }

                                strID += " -> Product Group: " + nPGID + " - " + (string)m_oPGDescriptions[nPGID];

                                oNode = AssembleNewChildren(strID);
                                oNode.Tag = oInsertObj;

                                oParentNode.Nodes.Add(oNode);

                                //Store he existing links
                                m_oExistingLinks.Add(nLinkID);
                            }
                        }

                        m_oHaveLoadedChildren.Remove(oParentNode);
                        m_oHaveLoadedChildren.Add(oParentNode, true);

                        oDR.Close();
                        break;

                    // Window set to layout question links, with the question Guid in
                    // ObjectID2Guid.
                    case LinkedObjectsForProductGroups.LayoutQuestion:

                        strCommand = "SELECT ProductGroupLinks.ObjectIDInt, ProductGroupLinks.ObjectID2Guid, ProductGroupLinks.ProductGroupID, ProductGroupLinks.ID, LayoutQuestions.DisplayName from ProductGroupLinks WITH (NOLOCK) INNER JOIN LayoutQuestions WITH (NOLOCK) ON LayoutQuestions.QuestionID = ProductGroupLinks.ObjectID2Guid WHERE LinkType = @LinkType";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@LinkType", (int)LinkType);
                        oDR = oComm.ExecuteReader();

                        while (oDR.Read())
                        {
                            nID = -1;
                            nPGID = -1;
                            nLinkID = -1;

                            try
                            {
                                nID = (int)oDR["ObjectIDInt"];
                                nPGID = (int)oDR["ProductGroupID"];
                                nLinkID = (int)oDR["ID"];
                            }
                            catch { }

                            if (nID != -1 && nPGID != -1 && nLinkID != -1)
                            {
                                strID = "";
                                oInsertObj = new clsCombinationLinkObject(1, nID, (string)m_oWSIDDescriptions[nID], LinkType, -1, -1);
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID2Guid", "DisplayName", 2, LinkType);
                                oInsertObj.ProductGroup = nPGID;
                                oInsertObj.LinkID = nLinkID;

                                oTemp = oInsertObj;

                                oInsertObj.ProductGroup = nPGID;
                                bContinue = false;
                                do
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                    bContinue = true;
                                    oTemp = oTemp.ParentObject;
                                } while (oTemp != null && oTemp.ParentObject != null);

                                if (oTemp != null)
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                }

                                strID += " -> Product Group: " + nPGID + " - " + (string)m_oPGDescriptions[nPGID];

                                oNode = AssembleNewChildren(strID);
                                oNode.Tag = oInsertObj;

                                oParentNode.Nodes.Add(oNode);

                                //Store he existing links
                                m_oExistingLinks.Add(nLinkID);
                            }
                        }

                        m_oHaveLoadedChildren.Remove(oParentNode);
                        m_oHaveLoadedChildren.Add(oParentNode, true);

                        oDR.Close();
                        break;

                    // Window set, layout question and layout answer, with the answer Guid in
                    // ObjectID3Guid and its name aliased LAName.
                    case LinkedObjectsForProductGroups.LayoutAnswer:

                        strCommand = "SELECT ProductGroupLinks.ObjectIDInt, ProductGroupLinks.ObjectID2Guid, ProductGroupLinks.ObjectID3Guid, ProductGroupLinks.ProductGroupID, ProductGroupLinks.ID, LayoutQuestions.DisplayName, LayoutAnswers.DisplayName AS LAName from ProductGroupLinks WITH (NOLOCK) INNER JOIN LayoutQuestions WITH (NOLOCK) ON LayoutQuestions.QuestionID = ProductGroupLinks.ObjectID2Guid INNER JOIN LayoutAnswers WITH (NOLOCK) ON LayoutAnswers.AnswerID = ProductGroupLinks.ObjectID3Guid WHERE LinkType = @LinkType";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@LinkType", (int)LinkType);
                        oDR = oComm.ExecuteReader();

                        while (oDR.Read())
                        {
                            nID = -1;
                            nPGID = -1;
                            nLinkID = -1;

                            try
                            {
                                nID = (int)oDR["ObjectIDInt"];
                                nPGID = (int)oDR["ProductGroupID"];
                                nLinkID = (int)oDR["ID"];
                            }
                            catch { }

                            if (nID != -1 && nPGID != -1 && nLinkID != -1)
                            {
                                strID = "";
                                oInsertObj = new clsCombinationLinkObject(1, nID, (string)m_oWSIDDescriptions[nID], LinkType, -1, -1);
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID2Guid", "DisplayName", 2, default(LinkedObjectsForProductGroups));
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID3Guid", "LAName", 3, LinkType);
                                oInsertObj.ProductGroup = nPGID;
                                oInsertObj.LinkID = nLinkID;

                                oTemp = oInsertObj;

                                oInsertObj.ProductGroup = nPGID;
                                bContinue = false;
                                do
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                    bContinue = true;
                                    oTemp = oTemp.ParentObject;
                                } while (oTemp != null && oTemp.ParentObject != null);

                                if (oTemp != null)
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                }

                                strID += " -> Product Group: " + nPGID + " - " + (string)m_oPGDescriptions[nPGID];

                                oNode = AssembleNewChildren(strID);
                                oNode.Tag = oInsertObj;

                                oParentNode.Nodes.Add(oNode);

                                //Store he existing links
                                m_oExistingLinks.Add(nLinkID);
                            }
                        }

                        m_oHaveLoadedChildren.Remove(oParentNode);
                        m_oHaveLoadedChildren.Add(oParentNode, true);

                        oDR.Close();
                        break;

                    // Window set to window links; the window's integer ID is in ObjectID2Int and
                    // its name is Windows.Name.
                    case LinkedObjectsForProductGroups.WSIDtoWID:

                        strCommand = "SELECT ProductGroupLinks.ObjectIDInt, ProductGroupLinks.ObjectID2Int, ProductGroupLinks.ProductGroupID, ProductGroupLinks.ID, Windows.Name from ProductGroupLinks WITH (NOLOCK) INNER JOIN Windows WITH (NOLOCK) ON Windows.WindowID = ProductGroupLinks.ObjectID2Int WHERE LinkType = @LinkType";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@LinkType", (int)LinkType);
                        oDR = oComm.ExecuteReader();

                        while (oDR.Read())
                        {
                            nID = -1;
                            nPGID = -1;
                            nLinkID = -1;

                            try
                            {
                                nID = (int)oDR["ObjectIDInt"];
                                nPGID = (int)oDR["ProductGroupID"];
                                nLinkID = (int)oDR["ID"];
                            }
                            catch { }

                            if (nID != -1 && nPGID != -1 && nLinkID != -1)
                            {
                                strID = "";
                                oInsertObj = new clsCombinationLinkObject(1, nID, (string)m_oWSIDDescriptions[nID], LinkType, -1, -1);
                                // The Guid cast fails on ObjectID2Int, so GenerateChildObject
                                // takes the int path and the window shows as ID - Name in the
                                // label.
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID2Int", "Name", 2, LinkType);
                                oInsertObj.ProductGroup = nPGID;
                                oInsertObj.LinkID = nLinkID;

                                oTemp = oInsertObj;

                                oInsertObj.ProductGroup = nPGID;
                                bContinue = false;
                                do
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                    bContinue = true;
                                    oTemp = oTemp.ParentObject;
                                } while (oTemp != null && oTemp.ParentObject != null);

                                if (oTemp != null)
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                }

                                strID += " -> Product Group: " + nPGID + " - " + (string)m_oPGDescriptions[nPGID];

                                oNode = AssembleNewChildren(strID);
                                oNode.Tag = oInsertObj;

                                oParentNode.Nodes.Add(oNode);

                                //Store he existing links
                                m_oExistingLinks.Add(nLinkID);
                            }
                        }

                        m_oHaveLoadedChildren.Remove(oParentNode);
                        m_oHaveLoadedChildren.Add(oParentNode, true);

                        oDR.Close();
                        break;

                    // Window set, window and grille app, with the app in ObjectID3Int and its name
                    // aliased GAName; both lower levels have integer IDs and show as ID - Name.
                    case LinkedObjectsForProductGroups.GrilleApp:

                        strCommand = "SELECT ProductGroupLinks.ObjectIDInt, ProductGroupLinks.ObjectID2Int, ProductGroupLinks.ObjectID3Int, ProductGroupLinks.ProductGroupID, ProductGroupLinks.ID, Windows.Name, GrilleApp.DisplayName AS GAName from ProductGroupLinks WITH (NOLOCK) INNER JOIN Windows WITH (NOLOCK) ON Windows.WindowID = ProductGroupLinks.ObjectID2Int INNER JOIN GrilleApp WITH (NOLOCK) ON GrilleApp.GAI = ProductGroupLinks.ObjectID3Int WHERE LinkType = @LinkType";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@LinkType", (int)LinkType);
                        oDR = oComm.ExecuteReader();

                        while (oDR.Read())
                        {
                            nID = -1;
                            nPGID = -1;
                            nLinkID = -1;

                            try
                            {
                                nID = (int)oDR["ObjectIDInt"];
                                nPGID = (int)oDR["ProductGroupID"];
                                nLinkID = (int)oDR["ID"];
                            }
                            catch { }

                            if (nID != -1 && nPGID != -1 && nLinkID != -1)
                            {
                                strID = "";
                                oInsertObj = new clsCombinationLinkObject(1, nID, (string)m_oWSIDDescriptions[nID], LinkType, -1, -1);
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID2Int", "Name", 2, default(LinkedObjectsForProductGroups));
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID3Int", "GAName", 3, LinkType);
                                oInsertObj.ProductGroup = nPGID;
                                oInsertObj.LinkID = nLinkID;

                                oTemp = oInsertObj;

                                oInsertObj.ProductGroup = nPGID;
                                bContinue = false;
                                do
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                    bContinue = true;
                                    oTemp = oTemp.ParentObject;
                                } while (oTemp != null && oTemp.ParentObject != null);

                                if (oTemp != null)
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                }

                                strID += " -> Product Group: " + nPGID + " - " + (string)m_oPGDescriptions[nPGID];

                                oNode = AssembleNewChildren(strID);
                                oNode.Tag = oInsertObj;

                                oParentNode.Nodes.Add(oNode);

                                //Store he existing links
                                m_oExistingLinks.Add(nLinkID);
                            }
                        }

                        m_oHaveLoadedChildren.Remove(oParentNode);
                        m_oHaveLoadedChildren.Add(oParentNode, true);

                        oDR.Close();
                        break;

                    // Adds a fourth level, the grille app question Guid in ObjectID4Guid named
                    // GAQName, giving window set, window, app, question.
                    case LinkedObjectsForProductGroups.GrilleAppQuestion:

                        strCommand = "SELECT ProductGroupLinks.ObjectIDInt, ProductGroupLinks.ObjectID2Int, ProductGroupLinks.ObjectID3Int, ProductGroupLinks.ObjectID4Guid, ProductGroupLinks.ProductGroupID, ProductGroupLinks.ID, Windows.Name, GrilleApp.DisplayName AS GAName, GrilleAppQuestion.DisplayName AS GAQName from ProductGroupLinks WITH (NOLOCK) INNER JOIN Windows WITH (NOLOCK) ON Windows.WindowID = ProductGroupLinks.ObjectID2Int INNER JOIN GrilleApp WITH (NOLOCK) ON GrilleApp.GAI = ProductGroupLinks.ObjectID3Int INNER JOIN GrilleAppQuestion WITH (NOLOCK) ON GrilleAppQuestion.QuestionID = ProductGroupLinks.ObjectID4Guid WHERE LinkType = @LinkType";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@LinkType", (int)LinkType);
                        oDR = oComm.ExecuteReader();

                        while (oDR.Read())
                        {
                            nID = -1;
                            nPGID = -1;
                            nLinkID = -1;

                            try
                            {
                                nID = (int)oDR["ObjectIDInt"];
                                nPGID = (int)oDR["ProductGroupID"];
                                nLinkID = (int)oDR["ID"];
                            }
                            catch { }

                            if (nID != -1 && nPGID != -1 && nLinkID != -1)
                            {
                                strID = "";
                                oInsertObj = new clsCombinationLinkObject(1, nID, (string)m_oWSIDDescriptions[nID], LinkType, -1, -1);
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID2Int", "Name", 2, default(LinkedObjectsForProductGroups));
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID3Int", "GAName", 3, default(LinkedObjectsForProductGroups));
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID4Guid", "GAQName", 4, LinkType);
                                oInsertObj.ProductGroup = nPGID;
                                oInsertObj.LinkID = nLinkID;

                                oTemp = oInsertObj;

                                oInsertObj.ProductGroup = nPGID;
                                bContinue = false;
                                do
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                    bContinue = true;
                                    oTemp = oTemp.ParentObject;
                                } while (oTemp != null && oTemp.ParentObject != null);

                                if (oTemp != null)
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                }

                                strID += " -> Product Group: " + nPGID + " - " + (string)m_oPGDescriptions[nPGID];

                                oNode = AssembleNewChildren(strID);
                                oNode.Tag = oInsertObj;

                                oParentNode.Nodes.Add(oNode);

                                //Store he existing links
                                m_oExistingLinks.Add(nLinkID);
                            }
                        }

                        m_oHaveLoadedChildren.Remove(oParentNode);
                        m_oHaveLoadedChildren.Add(oParentNode, true);

                        oDR.Close();
                        break;

                    // The full five-level chain down to the grille app answer in ObjectID5Guid,
                    // aliased GAAName; its label has five parts plus the product group, so
                    // AssembleNewChildren builds six nested nodes.
                    case LinkedObjectsForProductGroups.GrilleAppAnswer:

                        strCommand = "SELECT ProductGroupLinks.ObjectIDInt, ProductGroupLinks.ObjectID2Int, ProductGroupLinks.ObjectID3Int, ProductGroupLinks.ObjectID4Guid, ProductGroupLinks.ObjectID5Guid, ProductGroupLinks.ProductGroupID, ProductGroupLinks.ID, Windows.Name, GrilleApp.DisplayName AS GAName, GrilleAppQuestion.DisplayName AS GAQName, GrilleAppAnswer.DisplayName AS GAAName from ProductGroupLinks WITH (NOLOCK) INNER JOIN Windows WITH (NOLOCK) ON Windows.WindowID = ProductGroupLinks.ObjectID2Int INNER JOIN GrilleApp WITH (NOLOCK) ON GrilleApp.GAI = ProductGroupLinks.ObjectID3Int INNER JOIN GrilleAppQuestion WITH (NOLOCK) ON GrilleAppQuestion.QuestionID = ProductGroupLinks.ObjectID4Guid INNER JOIN GrilleAppAnswer WITH (NOLOCK) ON GrilleAppAnswer.AnswerID = ProductGroupLinks.ObjectID5Guid WHERE LinkType = @LinkType";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@LinkType", (int)LinkType);
                        oDR = oComm.ExecuteReader();

                        while (oDR.Read())
                        {
                            nID = -1;
                            nPGID = -1;
                            nLinkID = -1;

                            try
                            {
                                nID = (int)oDR["ObjectIDInt"];
                                nPGID = (int)oDR["ProductGroupID"];
                                nLinkID = (int)oDR["ID"];
                            }
                            catch { }

                            if (nID != -1 && nPGID != -1 && nLinkID != -1)
                            {
                                strID = "";
                                oInsertObj = new clsCombinationLinkObject(1, nID, (string)m_oWSIDDescriptions[nID], LinkType, -1, -1);
                                // Each call wraps the previous result as parent, so after the four
                                // calls oInsertObj is the answer and its ParentObject chain leads
                                // back through question, app and window to the window set.
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID2Int", "Name", 2, default(LinkedObjectsForProductGroups));
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID3Int", "GAName", 3, default(LinkedObjectsForProductGroups));
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID4Guid", "GAQName", 4, default(LinkedObjectsForProductGroups));
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID5Guid", "GAAName", 5, LinkType);
                                oInsertObj.ProductGroup = nPGID;
                                oInsertObj.LinkID = nLinkID;

                                oTemp = oInsertObj;

                                oInsertObj.ProductGroup = nPGID;
                                bContinue = false;
                                // With window set 3 WS, window 5 W, app 8 GA, question Q and
                                // answer A, the loop prepends A, Q, 8 - GA and 5 - W and stops at
                                // the window set, which the check below adds: 3 - WS > 5 - W > 8 -
                                // GA > Q > A.
                                do
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                    bContinue = true;
                                    oTemp = oTemp.ParentObject;
                                } while (oTemp != null && oTemp.ParentObject != null);

                                if (oTemp != null)
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                }

                                strID += " -> Product Group: " + nPGID + " - " + (string)m_oPGDescriptions[nPGID];

                                oNode = AssembleNewChildren(strID);
                                oNode.Tag = oInsertObj;

                                oParentNode.Nodes.Add(oNode);

                                //Store he existing links
                                m_oExistingLinks.Add(nLinkID);
                            }
                        }

                        m_oHaveLoadedChildren.Remove(oParentNode);
                        m_oHaveLoadedChildren.Add(oParentNode, true);

                        oDR.Close();
                        break;

                    // Pattern counterpart of the grille app case: window in ObjectID2Int, pattern
                    // GPI in ObjectID3Int, name aliased GPName.
                    case LinkedObjectsForProductGroups.GrillePattern:

                        strCommand = "SELECT ProductGroupLinks.ObjectIDInt, ProductGroupLinks.ObjectID2Int, ProductGroupLinks.ObjectID3Int, ProductGroupLinks.ProductGroupID, ProductGroupLinks.ID, Windows.Name, GrillePattern.DisplayName AS GPName from ProductGroupLinks WITH (NOLOCK) INNER JOIN Windows WITH (NOLOCK) ON Windows.WindowID = ProductGroupLinks.ObjectID2Int INNER JOIN GrillePattern WITH (NOLOCK) ON GrillePattern.GPI = ProductGroupLinks.ObjectID3Int WHERE LinkType = @LinkType";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@LinkType", (int)LinkType);
                        oDR = oComm.ExecuteReader();

                        while (oDR.Read())
                        {
                            nID = -1;
                            nPGID = -1;
                            nLinkID = -1;

                            try
                            {
                                nID = (int)oDR["ObjectIDInt"];
                                nPGID = (int)oDR["ProductGroupID"];
                                nLinkID = (int)oDR["ID"];
                            }
                            catch { }

                            if (nID != -1 && nPGID != -1 && nLinkID != -1)
                            {
                                strID = "";
                                oInsertObj = new clsCombinationLinkObject(1, nID, (string)m_oWSIDDescriptions[nID], LinkType, -1, -1);
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID2Int", "Name", 2, default(LinkedObjectsForProductGroups));
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID3Int", "GPName", 3, LinkType);
                                oInsertObj.ProductGroup = nPGID;
                                oInsertObj.LinkID = nLinkID;

                                oTemp = oInsertObj;

                                oInsertObj.ProductGroup = nPGID;
                                bContinue = false;
                                do
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                    bContinue = true;
                                    oTemp = oTemp.ParentObject;
                                } while (oTemp != null && oTemp.ParentObject != null);

                                if (oTemp != null)
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                }

                                strID += " -> Product Group: " + nPGID + " - " + (string)m_oPGDescriptions[nPGID];

                                oNode = AssembleNewChildren(strID);
                                oNode.Tag = oInsertObj;

                                oParentNode.Nodes.Add(oNode);

                                //Store he existing links
                                m_oExistingLinks.Add(nLinkID);
                            }
                        }

                        m_oHaveLoadedChildren.Remove(oParentNode);
                        m_oHaveLoadedChildren.Add(oParentNode, true);

                        oDR.Close();
                        break;

                    // Adds the pattern question at level 4 (ObjectID4Guid, name aliased GPQName).
                    case LinkedObjectsForProductGroups.GrillePatternQuestion:

                        strCommand = "SELECT ProductGroupLinks.ObjectIDInt, ProductGroupLinks.ObjectID2Int, ProductGroupLinks.ObjectID3Int, ProductGroupLinks.ObjectID4Guid, ProductGroupLinks.ProductGroupID, ProductGroupLinks.ID, Windows.Name, GrillePattern.DisplayName AS GPName, GrillePatternQuestion.DisplayName AS GPQName from ProductGroupLinks WITH (NOLOCK) INNER JOIN Windows WITH (NOLOCK) ON Windows.WindowID = ProductGroupLinks.ObjectID2Int INNER JOIN GrillePattern WITH (NOLOCK) ON GrillePattern.GPI = ProductGroupLinks.ObjectID3Int INNER JOIN GrillePatternQuestion WITH (NOLOCK) ON GrillePatternQuestion.QuestionID = ProductGroupLinks.ObjectID4Guid WHERE LinkType = @LinkType";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@LinkType", (int)LinkType);
                        oDR = oComm.ExecuteReader();

                        while (oDR.Read())
                        {
                            nID = -1;
                            nPGID = -1;
                            nLinkID = -1;

                            try
                            {
                                nID = (int)oDR["ObjectIDInt"];
                                nPGID = (int)oDR["ProductGroupID"];
                                nLinkID = (int)oDR["ID"];
                            }
                            catch { }

                            if (nID != -1 && nPGID != -1 && nLinkID != -1)
                            {
                                strID = "";
                                oInsertObj = new clsCombinationLinkObject(1, nID, (string)m_oWSIDDescriptions[nID], LinkType, -1, -1);
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID2Int", "Name", 2, default(LinkedObjectsForProductGroups));
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID3Int", "GPName", 3, default(LinkedObjectsForProductGroups));
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID4Guid", "GPQName", 4, LinkType);
                                oInsertObj.ProductGroup = nPGID;
                                oInsertObj.LinkID = nLinkID;

                                oTemp = oInsertObj;

                                oInsertObj.ProductGroup = nPGID;
                                bContinue = false;
                                do
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                    bContinue = true;
                                    oTemp = oTemp.ParentObject;
                                } while (oTemp != null && oTemp.ParentObject != null);

                                if (oTemp != null)
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                }

                                strID += " -> Product Group: " + nPGID + " - " + (string)m_oPGDescriptions[nPGID];

                                oNode = AssembleNewChildren(strID);
                                oNode.Tag = oInsertObj;

                                oParentNode.Nodes.Add(oNode);

                                //Store he existing links
                                m_oExistingLinks.Add(nLinkID);
                            }
                        }

                        m_oHaveLoadedChildren.Remove(oParentNode);
                        m_oHaveLoadedChildren.Add(oParentNode, true);

                        oDR.Close();
                        break;

                    // Adds the pattern answer at level 5 (ObjectID5Guid, name aliased GPAName).
                    case LinkedObjectsForProductGroups.GrillePatternAnswer:

                        strCommand = "SELECT ProductGroupLinks.ObjectIDInt, ProductGroupLinks.ObjectID2Int, ProductGroupLinks.ObjectID3Int, ProductGroupLinks.ObjectID4Guid, ProductGroupLinks.ObjectID5Guid, ProductGroupLinks.ProductGroupID, ProductGroupLinks.ID, Windows.Name, GrillePattern.DisplayName AS GPName, GrillePatternQuestion.DisplayName AS GPQName, GrillePatternAnswer.DisplayName AS GPAName from ProductGroupLinks WITH (NOLOCK) INNER JOIN Windows WITH (NOLOCK) ON Windows.WindowID = ProductGroupLinks.ObjectID2Int INNER JOIN GrillePattern WITH (NOLOCK) ON GrillePattern.GPI = ProductGroupLinks.ObjectID3Int INNER JOIN GrillePatternQuestion WITH (NOLOCK) ON GrillePatternQuestion.QuestionID = ProductGroupLinks.ObjectID4Guid INNER JOIN GrillePatternAnswer WITH (NOLOCK) ON GrillePatternAnswer.AnswerID = ProductGroupLinks.ObjectID5Guid WHERE LinkType = @LinkType";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@LinkType", (int)LinkType);
                        oDR = oComm.ExecuteReader();

                        while (oDR.Read())
                        {
                            nID = -1;
                            nPGID = -1;
                            nLinkID = -1;

                            try
                            {
                                nID = (int)oDR["ObjectIDInt"];
                                nPGID = (int)oDR["ProductGroupID"];
                                nLinkID = (int)oDR["ID"];
                            }
                            catch { }

                            if (nID != -1 && nPGID != -1 && nLinkID != -1)
                            {
                                strID = "";
                                oInsertObj = new clsCombinationLinkObject(1, nID, (string)m_oWSIDDescriptions[nID], LinkType, -1, -1);
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID2Int", "Name", 2, default(LinkedObjectsForProductGroups));
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID3Int", "GPName", 3, default(LinkedObjectsForProductGroups));
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID4Guid", "GPQName", 4, default(LinkedObjectsForProductGroups));
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID5Guid", "GPAName", 5, LinkType);
                                oInsertObj.ProductGroup = nPGID;
                                oInsertObj.LinkID = nLinkID;

                                oTemp = oInsertObj;

                                oInsertObj.ProductGroup = nPGID;
                                bContinue = false;
                                do
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                    bContinue = true;
                                    oTemp = oTemp.ParentObject;
                                } while (oTemp != null && oTemp.ParentObject != null);

                                if (oTemp != null)
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                }

                                strID += " -> Product Group: " + nPGID + " - " + (string)m_oPGDescriptions[nPGID];

                                oNode = AssembleNewChildren(strID);
                                oNode.Tag = oInsertObj;

                                oParentNode.Nodes.Add(oNode);

                                //Store he existing links
                                m_oExistingLinks.Add(nLinkID);
                            }
                        }

                        m_oHaveLoadedChildren.Remove(oParentNode);
                        m_oHaveLoadedChildren.Add(oParentNode, true);

                        oDR.Close();
                        break;

                    // Window set, window and question, with the question Guid in ObjectID3Guid and
                    // its name aliased QName.
                    case LinkedObjectsForProductGroups.Question:


                        strCommand = "SELECT ProductGroupLinks.ObjectIDInt, ProductGroupLinks.ObjectID2Int, ProductGroupLinks.ObjectID3Guid, ProductGroupLinks.ProductGroupID, ProductGroupLinks.ID, Windows.Name, Questions.DisplayName AS QName from ProductGroupLinks WITH (NOLOCK) INNER JOIN Windows WITH (NOLOCK) ON Windows.WindowID = ProductGroupLinks.ObjectID2Int INNER JOIN Questions WITH (NOLOCK) ON Questions.QuestionID = ProductGroupLinks.ObjectID3Guid WHERE LinkType = @LinkType";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@LinkType", (int)LinkType);
                        oDR = oComm.ExecuteReader();

                        while (oDR.Read())
                        {
                            nID = -1;
                            nPGID = -1;
                            nLinkID = -1;

                            try
                            {
                                nID = (int)oDR["ObjectIDInt"];
                                nPGID = (int)oDR["ProductGroupID"];
                                nLinkID = (int)oDR["ID"];
                            }
                            catch { }

                            if (nID != -1 && nPGID != -1 && nLinkID != -1)
                            {
                                strID = "";
                                oInsertObj = new clsCombinationLinkObject(1, nID, (string)m_oWSIDDescriptions[nID], LinkType, -1, -1);
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID2Int", "Name", 2, default(LinkedObjectsForProductGroups));
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID3Guid", "QName", 3, LinkType);
                                oInsertObj.ProductGroup = nPGID;
                                oInsertObj.LinkID = nLinkID;

                                oTemp = oInsertObj;

                                oInsertObj.ProductGroup = nPGID;
                                bContinue = false;
                                do
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                    bContinue = true;
                                    oTemp = oTemp.ParentObject;
                                } while (oTemp != null && oTemp.ParentObject != null);

                                if (oTemp != null)
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                }

                                strID += " -> Product Group: " + nPGID + " - " + (string)m_oPGDescriptions[nPGID];

                                oNode = AssembleNewChildren(strID);
                                oNode.Tag = oInsertObj;

                                oParentNode.Nodes.Add(oNode);

                                //Store he existing links
                                m_oExistingLinks.Add(nLinkID);
                            }
                        }

                        m_oHaveLoadedChildren.Remove(oParentNode);
                        m_oHaveLoadedChildren.Add(oParentNode, true);

                        oDR.Close();

                        break;

                    // Adds the answer at level 4 (ObjectID4Guid, name aliased AName) under the
                    // question.
                    case LinkedObjectsForProductGroups.Answer:

                        strCommand = "SELECT ProductGroupLinks.ObjectIDInt, ProductGroupLinks.ObjectID2Int, ProductGroupLinks.ObjectID3Guid, ProductGroupLinks.ObjectID4Guid, ProductGroupLinks.ProductGroupID, ProductGroupLinks.ID, Windows.Name, Questions.DisplayName AS QName, Answers.DisplayName AS AName from ProductGroupLinks WITH (NOLOCK) INNER JOIN Windows WITH (NOLOCK) ON Windows.WindowID = ProductGroupLinks.ObjectID2Int INNER JOIN Questions WITH (NOLOCK) ON Questions.QuestionID = ProductGroupLinks.ObjectID3Guid INNER JOIN Answers WITH (NOLOCK) ON Answers.AnswerID = ProductGroupLinks.ObjectID4Guid WHERE LinkType = @LinkType";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@LinkType", (int)LinkType);
                        oDR = oComm.ExecuteReader();

                        while (oDR.Read())
                        {
                            nID = -1;
                            nPGID = -1;
                            nLinkID = -1;

                            try
                            {
                                nID = (int)oDR["ObjectIDInt"];
                                nPGID = (int)oDR["ProductGroupID"];
                                nLinkID = (int)oDR["ID"];
                            }
                            catch { }

                            if (nID != -1 && nPGID != -1 && nLinkID != -1)
                            {
                                strID = "";
                                oInsertObj = new clsCombinationLinkObject(1, nID, (string)m_oWSIDDescriptions[nID], LinkType, -1, -1);
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID2Int", "Name", 2, default(LinkedObjectsForProductGroups));
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID3Guid", "QName", 3, default(LinkedObjectsForProductGroups));
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID4Guid", "AName", 4, LinkType);
                                oInsertObj.ProductGroup = nPGID;
                                oInsertObj.LinkID = nLinkID;

                                oTemp = oInsertObj;

                                oInsertObj.ProductGroup = nPGID;
                                bContinue = false;
                                do
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                    bContinue = true;
                                    oTemp = oTemp.ParentObject;
                                } while (oTemp != null && oTemp.ParentObject != null);

                                if (oTemp != null)
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                }

                                strID += " -> Product Group: " + nPGID + " - " + (string)m_oPGDescriptions[nPGID];

                                oNode = AssembleNewChildren(strID);
                                oNode.Tag = oInsertObj;

                                oParentNode.Nodes.Add(oNode);

                                //Store he existing links
                                m_oExistingLinks.Add(nLinkID);
                            }
                        }

                        m_oHaveLoadedChildren.Remove(oParentNode);
                        m_oHaveLoadedChildren.Add(oParentNode, true);

                        oDR.Close();

                        break;

                    // Window dimension Guid at level 3 (ObjectID3Guid, name aliased WDName) under
                    // the window.
                    case LinkedObjectsForProductGroups.WindowDimension:

                        strCommand = "SELECT ProductGroupLinks.ObjectIDInt, ProductGroupLinks.ObjectID2Int, ProductGroupLinks.ObjectID3Guid, ProductGroupLinks.ProductGroupID, ProductGroupLinks.ID, Windows.Name, WindowDimensions.DisplayName AS WDName from ProductGroupLinks WITH (NOLOCK) INNER JOIN Windows WITH (NOLOCK) ON Windows.WindowID = ProductGroupLinks.ObjectID2Int INNER JOIN WindowDimensions WITH (NOLOCK) ON WindowDimensions.DimensionID = ProductGroupLinks.ObjectID3Guid WHERE LinkType = @LinkType";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@LinkType", (int)LinkType);
                        oDR = oComm.ExecuteReader();

                        while (oDR.Read())
                        {
                            nID = -1;
                            nPGID = -1;
                            nLinkID = -1;

                            try
                            {
                                nID = (int)oDR["ObjectIDInt"];
                                nPGID = (int)oDR["ProductGroupID"];
                                nLinkID = (int)oDR["ID"];
                            }
                            catch { }

                            if (nID != -1 && nPGID != -1 && nLinkID != -1)
                            {
                                strID = "";
                                oInsertObj = new clsCombinationLinkObject(1, nID, (string)m_oWSIDDescriptions[nID], LinkType, -1, -1);
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID2Int", "Name", 2, default(LinkedObjectsForProductGroups));
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID3Guid", "WDName", 3, LinkType);
                                oInsertObj.ProductGroup = nPGID;
                                oInsertObj.LinkID = nLinkID;

                                oTemp = oInsertObj;

                                oInsertObj.ProductGroup = nPGID;
                                bContinue = false;
                                do
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                    bContinue = true;
                                    oTemp = oTemp.ParentObject;
                                } while (oTemp != null && oTemp.ParentObject != null);

                                if (oTemp != null)
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                }

                                strID += " -> Product Group: " + nPGID + " - " + (string)m_oPGDescriptions[nPGID];

                                oNode = AssembleNewChildren(strID);
                                oNode.Tag = oInsertObj;

                                oParentNode.Nodes.Add(oNode);

                                //Store he existing links
                                m_oExistingLinks.Add(nLinkID);
                            }
                        }

                        m_oHaveLoadedChildren.Remove(oParentNode);
                        m_oHaveLoadedChildren.Add(oParentNode, true);

                        oDR.Close();

                        break;

                    // Window dimension answer at level 4 (ObjectID4Guid, name aliased WDAName).
                    case LinkedObjectsForProductGroups.WindowDimensionAnswer:

                        strCommand = "SELECT ProductGroupLinks.ObjectIDInt, ProductGroupLinks.ObjectID2Int, ProductGroupLinks.ObjectID3Guid, ProductGroupLinks.ObjectID4Guid, ProductGroupLinks.ProductGroupID, ProductGroupLinks.ID, Windows.Name, WindowDimensions.DisplayName AS WDName, WindowDimensionAnswers.DisplayName AS WDAName from ProductGroupLinks WITH (NOLOCK) INNER JOIN Windows WITH (NOLOCK) ON Windows.WindowID = ProductGroupLinks.ObjectID2Int INNER JOIN WindowDimensions WITH (NOLOCK) ON WindowDimensions.DimensionID = ProductGroupLinks.ObjectID3Guid INNER JOIN WindowDimensionAnswers WITH (NOLOCK) ON WindowDimensionAnswers.AnswerID = ProductGroupLinks.ObjectID4Guid WHERE LinkType = @LinkType";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@LinkType", (int)LinkType);
                        oDR = oComm.ExecuteReader();

                        while (oDR.Read())
                        {
                            nID = -1;
                            nPGID = -1;
                            nLinkID = -1;

                            try
                            {
                                nID = (int)oDR["ObjectIDInt"];
                                nPGID = (int)oDR["ProductGroupID"];
                                nLinkID = (int)oDR["ID"];
                            }
                            catch { }

                            if (nID != -1 && nPGID != -1 && nLinkID != -1)
                            {
                                strID = "";
                                oInsertObj = new clsCombinationLinkObject(1, nID, (string)m_oWSIDDescriptions[nID], LinkType, -1, -1);
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID2Int", "Name", 2, default(LinkedObjectsForProductGroups));
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID3Guid", "WDName", 3, default(LinkedObjectsForProductGroups));
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID4Guid", "WDAName", 4, LinkType);
                                oInsertObj.ProductGroup = nPGID;
                                oInsertObj.LinkID = nLinkID;

                                oTemp = oInsertObj;

                                oInsertObj.ProductGroup = nPGID;
                                bContinue = false;
                                do
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                    bContinue = true;
                                    oTemp = oTemp.ParentObject;
                                } while (oTemp != null && oTemp.ParentObject != null);

                                if (oTemp != null)
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                }

                                strID += " -> Product Group: " + nPGID + " - " + (string)m_oPGDescriptions[nPGID];

                                oNode = AssembleNewChildren(strID);
                                oNode.Tag = oInsertObj;

                                oParentNode.Nodes.Add(oNode);

                                //Store he existing links
                                m_oExistingLinks.Add(nLinkID);
                            }
                        }

                        m_oHaveLoadedChildren.Remove(oParentNode);
                        m_oHaveLoadedChildren.Add(oParentNode, true);

                        oDR.Close();

                        break;

                    // Wrapping links keep the wrap ID in ObjectID3Int, and the join to Wrapping
                    // adds no name column, so ObjectID3Int serves as both ID and name column
                    // below.
                    case LinkedObjectsForProductGroups.WSIDtoWIDtoWrapping:

                        strCommand = "SELECT ProductGroupLinks.ObjectIDInt, ProductGroupLinks.ObjectID2Int, ProductGroupLinks.ObjectID3Int, ProductGroupLinks.ProductGroupID, ProductGroupLinks.ID, Windows.Name from ProductGroupLinks WITH (NOLOCK) INNER JOIN Windows WITH (NOLOCK) ON Windows.WindowID = ProductGroupLinks.ObjectID2Int INNER JOIN Wrapping WITH (NOLOCK) ON Wrapping.WrapID = ProductGroupLinks.ObjectID3Int WHERE LinkType = @LinkType";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@LinkType", (int)LinkType);
                        oDR = oComm.ExecuteReader();

                        while (oDR.Read())
                        {
                            nID = -1;
                            nPGID = -1;
                            nLinkID = -1;

                            try
                            {
                                nID = (int)oDR["ObjectIDInt"];
                                nPGID = (int)oDR["ProductGroupID"];
                                nLinkID = (int)oDR["ID"];
                            }
                            catch { }

                            if (nID != -1 && nPGID != -1 && nLinkID != -1)
                            {
                                strID = "";
                                oInsertObj = new clsCombinationLinkObject(1, nID, (string)m_oWSIDDescriptions[nID], LinkType, -1, -1);
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID2Int", "Name", 2, default(LinkedObjectsForProductGroups));
                                // With wrap ID 4 the object gets ID 4 and name 4, so
                                // GenerateNodeString shows this level as 4 - 4.
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID3Int", "ObjectID3Int", 3, LinkType);
                                oInsertObj.ProductGroup = nPGID;
                                oInsertObj.LinkID = nLinkID;

                                oTemp = oInsertObj;

                                oInsertObj.ProductGroup = nPGID;
                                bContinue = false;
                                do
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                    bContinue = true;
                                    oTemp = oTemp.ParentObject;
                                } while (oTemp != null && oTemp.ParentObject != null);

                                if (oTemp != null)
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                }

                                strID += " -> Product Group: " + nPGID + " - " + (string)m_oPGDescriptions[nPGID];

                                oNode = AssembleNewChildren(strID);
                                oNode.Tag = oInsertObj;

                                oParentNode.Nodes.Add(oNode);

                                //Store he existing links
                                m_oExistingLinks.Add(nLinkID);
                            }
                        }

                        m_oHaveLoadedChildren.Remove(oParentNode);
                        m_oHaveLoadedChildren.Add(oParentNode, true);

                        oDR.Close();

                        break;

                    // Wrapping question Guid at level 4 (ObjectID4Guid);
                    // WrappingQuestions.DisplayName is the only DisplayName column here, so it is
                    // read under that name.
                    case LinkedObjectsForProductGroups.WrappingQuestion:

                        strCommand = "SELECT ProductGroupLinks.ObjectIDInt, ProductGroupLinks.ObjectID2Int, ProductGroupLinks.ObjectID3Int, ProductGroupLinks.ObjectID4Guid, ProductGroupLinks.ProductGroupID, ProductGroupLinks.ID, Windows.Name, WrappingQuestions.DisplayName from ProductGroupLinks WITH (NOLOCK) INNER JOIN Windows WITH (NOLOCK) ON Windows.WindowID = ProductGroupLinks.ObjectID2Int INNER JOIN Wrapping WITH (NOLOCK) ON Wrapping.WrapID = ProductGroupLinks.ObjectID3Int INNER JOIN WrappingQuestions WITH (NOLOCK) ON WrappingQuestions.QuestionID = ProductGroupLinks.ObjectID4Guid WHERE LinkType = @LinkType";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@LinkType", (int)LinkType);
                        oDR = oComm.ExecuteReader();

                        while (oDR.Read())
                        {
                            nID = -1;
                            nPGID = -1;
                            nLinkID = -1;

                            try
                            {
                                nID = (int)oDR["ObjectIDInt"];
                                nPGID = (int)oDR["ProductGroupID"];
                                nLinkID = (int)oDR["ID"];
                            }
                            catch { }

                            if (nID != -1 && nPGID != -1 && nLinkID != -1)
                            {
                                strID = "";
                                oInsertObj = new clsCombinationLinkObject(1, nID, (string)m_oWSIDDescriptions[nID], LinkType, -1, -1);
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID2Int", "Name", 2, default(LinkedObjectsForProductGroups));
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID3Int", "ObjectID3Int", 3, default(LinkedObjectsForProductGroups));
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID4Guid", "DisplayName", 4, LinkType);
                                oInsertObj.ProductGroup = nPGID;
                                oInsertObj.LinkID = nLinkID;

                                oTemp = oInsertObj;

                                oInsertObj.ProductGroup = nPGID;
                                bContinue = false;
                                do
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                    bContinue = true;
                                    oTemp = oTemp.ParentObject;
                                } while (oTemp != null && oTemp.ParentObject != null);

                                if (oTemp != null)
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                }

                                strID += " -> Product Group: " + nPGID + " - " + (string)m_oPGDescriptions[nPGID];

                                oNode = AssembleNewChildren(strID);
                                oNode.Tag = oInsertObj;

                                oParentNode.Nodes.Add(oNode);

                                //Store he existing links
                                m_oExistingLinks.Add(nLinkID);
                            }
                        }

                        m_oHaveLoadedChildren.Remove(oParentNode);
                        m_oHaveLoadedChildren.Add(oParentNode, true);

                        oDR.Close();
                        break;

                    // Wrapping answer at level 5; its name is aliased DisplayName2 so it does not
                    // clash with the question's DisplayName.
                    case LinkedObjectsForProductGroups.WrappingAnswer:

                        strCommand = "SELECT ProductGroupLinks.ObjectIDInt, ProductGroupLinks.ObjectID2Int, ProductGroupLinks.ObjectID3Int, ProductGroupLinks.ObjectID4Guid, ProductGroupLinks.ObjectID5Guid, ProductGroupLinks.ProductGroupID, ProductGroupLinks.ID, Windows.Name, WrappingQuestions.DisplayName, WrappingAnswers.DisplayName AS DisplayName2 from ProductGroupLinks WITH (NOLOCK) INNER JOIN Windows WITH (NOLOCK) ON Windows.WindowID = ProductGroupLinks.ObjectID2Int INNER JOIN Wrapping WITH (NOLOCK) ON Wrapping.WrapID = ProductGroupLinks.ObjectID3Int INNER JOIN WrappingQuestions WITH (NOLOCK) ON WrappingQuestions.QuestionID = ProductGroupLinks.ObjectID4Guid INNER JOIN WrappingAnswers WITH (NOLOCK) ON WrappingAnswers.AnswerID = ProductGroupLinks.ObjectID5Guid WHERE LinkType = @LinkType";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@LinkType", (int)LinkType);
                        oDR = oComm.ExecuteReader();

                        while (oDR.Read())
                        {
                            nID = -1;
                            nPGID = -1;
                            nLinkID = -1;

                            try
                            {
                                nID = (int)oDR["ObjectIDInt"];
                                nPGID = (int)oDR["ProductGroupID"];
                                nLinkID = (int)oDR["ID"];
                            }
                            catch { }

                            if (nID != -1 && nPGID != -1 && nLinkID != -1)
                            {
                                strID = "";
                                oInsertObj = new clsCombinationLinkObject(1, nID, (string)m_oWSIDDescriptions[nID], LinkType, -1, -1);
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID2Int", "Name", 2, default(LinkedObjectsForProductGroups));
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID3Int", "ObjectID3Int", 3, default(LinkedObjectsForProductGroups));
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID4Guid", "DisplayName", 4, default(LinkedObjectsForProductGroups));
                                // Only the answer level receives the real link type; window, wrap
                                // and question levels carry the default type.
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID5Guid", "DisplayName2", 5, LinkType);
                                oInsertObj.ProductGroup = nPGID;
                                oInsertObj.LinkID = nLinkID;

                                oTemp = oInsertObj;

                                oInsertObj.ProductGroup = nPGID;
                                bContinue = false;
                                do
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                    bContinue = true;
                                    oTemp = oTemp.ParentObject;
                                } while (oTemp != null && oTemp.ParentObject != null);

                                if (oTemp != null)
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                }

                                strID += " -> Product Group: " + nPGID + " - " + (string)m_oPGDescriptions[nPGID];

                                oNode = AssembleNewChildren(strID);
                                oNode.Tag = oInsertObj;

                                oParentNode.Nodes.Add(oNode);

                                //Store he existing links
                                m_oExistingLinks.Add(nLinkID);
                            }
                        }

                        m_oHaveLoadedChildren.Remove(oParentNode);
                        m_oHaveLoadedChildren.Add(oParentNode, true);

                        oDR.Close();

                        break;

                    // Single-level links to a window set, so no join is needed and the label has
                    // only the window set part and the product group, for example 3 - WS ->
                    // Product Group: 7 - PG.
                    case LinkedObjectsForProductGroups.WindowSet:
                        strCommand = "SELECT ObjectIDInt, ProductGroupID, ID from ProductGroupLinks WITH (NOLOCK) WHERE LinkType = @LinkType";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@LinkType", (int)LinkType);
                        oDR = oComm.ExecuteReader();

                        while (oDR.Read())
                        {
                            nID = -1;
                            nPGID = -1;
                            nLinkID = -1;

                            try
                            {
                                nID = (int)oDR["ObjectIDInt"];
                                nPGID = (int)oDR["ProductGroupID"];
                                nLinkID = (int)oDR["ID"];
                            }
                            catch { }

                            if (nID != -1 && nPGID != -1 && nLinkID != -1)
                            {
                                strID = "";
                                // The product group and link ID go into the constructor's last two
                                // arguments, where the other cases pass -1, -1 and set
                                // ProductGroup and LinkID afterwards.
                                oInsertObj = new clsCombinationLinkObject(1, nID, (string)m_oWSIDDescriptions[nID], LinkType, nPGID, nLinkID);
                                strID = GenerateNodeString(oInsertObj, false);
                                strID  += " -> Product Group: " + nPGID + " - " + (string)m_oPGDescriptions[nPGID];

                                oNode = AssembleNewChildren(strID);
                                oNode.Tag = oInsertObj;

                                oParentNode.Nodes.Add(oNode);

                                //Store he existing links
                                m_oExistingLinks.Add(nLinkID);
                            }
                        }

                        m_oHaveLoadedChildren.Remove(oParentNode);
                        m_oHaveLoadedChildren.Add(oParentNode, true);

                        oDR.Close();
                        break;

                    // Window set to horizontal mull links, with the mull value Guid in
                    // ObjectID2Guid and its name from MullValues.
                    case LinkedObjectsForProductGroups.WSIDToMullH:

                        strCommand = "SELECT ProductGroupLinks.ObjectIDInt, ProductGroupLinks.ObjectID2Guid, ProductGroupLinks.ProductGroupID, ProductGroupLinks.ID, MullValues.DisplayName from ProductGroupLinks WITH (NOLOCK) INNER JOIN MullValues WITH (NOLOCK) ON MullValues.MullID = ProductGroupLinks.ObjectID2Guid WHERE LinkType = @LinkType";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@LinkType", (int)LinkType);
                        oDR = oComm.ExecuteReader();

                        while (oDR.Read())
                        {
                            nID = -1;
                            nPGID = -1;
                            nLinkID = -1;

                            try
                            {
                                nID = (int)oDR["ObjectIDInt"];
                                nPGID = (int)oDR["ProductGroupID"];
                                nLinkID = (int)oDR["ID"];
                            }
                            catch { }

                            if (nID != -1 && nPGID != -1 && nLinkID != -1)
                            {
                                strID = "";
                                oInsertObj = new clsCombinationLinkObject(1, nID, (string)m_oWSIDDescriptions[nID], LinkType, -1, -1);
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID2Guid", "DisplayName", 2, LinkType);
                                oInsertObj.ProductGroup = nPGID;
                                oInsertObj.LinkID = nLinkID;

                                oTemp = oInsertObj;

                                oInsertObj.ProductGroup = nPGID;
                                bContinue = false;
                                do
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                    bContinue = true;
                                    oTemp = oTemp.ParentObject;
                                } while (oTemp != null && oTemp.ParentObject != null);

                                if (oTemp != null)
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                }

                                strID += " -> Product Group: " + nPGID + " - " + (string)m_oPGDescriptions[nPGID];

                                oNode = AssembleNewChildren(strID);
                                oNode.Tag = oInsertObj;

                                oParentNode.Nodes.Add(oNode);

                                //Store he existing links
                                m_oExistingLinks.Add(nLinkID);
                            }
                        }

                        m_oHaveLoadedChildren.Remove(oParentNode);
                        m_oHaveLoadedChildren.Add(oParentNode, true);

                        oDR.Close();
                        break;

                    // Same query text as the horizontal case; the rows differ only through the
                    // LinkType parameter.
                    case LinkedObjectsForProductGroups.WSIDToMullV:

                        strCommand = "SELECT ProductGroupLinks.ObjectIDInt, ProductGroupLinks.ObjectID2Guid, ProductGroupLinks.ProductGroupID, ProductGroupLinks.ID, MullValues.DisplayName from ProductGroupLinks WITH (NOLOCK) INNER JOIN MullValues WITH (NOLOCK) ON MullValues.MullID = ProductGroupLinks.ObjectID2Guid WHERE LinkType = @LinkType";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@LinkType", (int)LinkType);
                        oDR = oComm.ExecuteReader();

                        while (oDR.Read())
                        {
                            nID = -1;
                            nPGID = -1;
                            nLinkID = -1;

                            try
                            {
                                nID = (int)oDR["ObjectIDInt"];
                                nPGID = (int)oDR["ProductGroupID"];
                                nLinkID = (int)oDR["ID"];
                            }
                            catch { }

                            if (nID != -1 && nPGID != -1 && nLinkID != -1)
                            {
                                strID = "";
                                oInsertObj = new clsCombinationLinkObject(1, nID, (string)m_oWSIDDescriptions[nID], LinkType, -1, -1);
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID2Guid", "DisplayName", 2, LinkType);
                                oInsertObj.ProductGroup = nPGID;
                                oInsertObj.LinkID = nLinkID;

                                oTemp = oInsertObj;

                                oInsertObj.ProductGroup = nPGID;
                                bContinue = false;
                                do
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                    bContinue = true;
                                    oTemp = oTemp.ParentObject;
                                } while (oTemp != null && oTemp.ParentObject != null);

                                if (oTemp != null)
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                }

                                strID += " -> Product Group: " + nPGID + " - " + (string)m_oPGDescriptions[nPGID];

                                oNode = AssembleNewChildren(strID);
                                oNode.Tag = oInsertObj;

                                oParentNode.Nodes.Add(oNode);

                                //Store he existing links
                                m_oExistingLinks.Add(nLinkID);
                            }
                        }

                        m_oHaveLoadedChildren.Remove(oParentNode);
                        m_oHaveLoadedChildren.Add(oParentNode, true);

                        oDR.Close();

                        break;

                    // Mull option links keep the mull's integer ID in ObjectID2Int, named from
                    // Mulls.
                    case LinkedObjectsForProductGroups.MullOption:

                        strCommand = "SELECT ProductGroupLinks.ObjectIDInt, ProductGroupLinks.ObjectID2Int, ProductGroupLinks.ProductGroupID, ProductGroupLinks.ID, M.DisplayName FROM ProductGroupLinks WITH (NOLOCK) INNER JOIN Mulls M WITH (NOLOCK) ON M.MullID = ProductGroupLinks.ObjectID2Int WHERE LinkType = @LinkType";

                        oComm = new SqlCommand(strCommand, m_oPPlusConn);
                        oComm.CommandType = CommandType.Text;
                        oComm.Parameters.AddWithValue("@LinkType", (int)LinkType);
                        oDR = oComm.ExecuteReader();

                        while (oDR.Read())
                        {
                            nID = -1;
                            nPGID = -1;
                            nLinkID = -1;

                            try
                            {
                                nID = (int)oDR["ObjectIDInt"];
                                nPGID = (int)oDR["ProductGroupID"];
                                nLinkID = (int)oDR["ID"];
                            }
                            catch { }

                            if (nID != -1 && nPGID != -1 && nLinkID != -1)
                            {
                                strID = "";
                                oInsertObj = new clsCombinationLinkObject(1, nID, (string)m_oWSIDDescriptions[nID], LinkType, -1, -1);
                                oInsertObj = GenerateChildObject(oInsertObj, oDR, "ObjectID2Int", "DisplayName", 2, LinkType);
                                oInsertObj.ProductGroup = nPGID;
                                oInsertObj.LinkID = nLinkID;

                                oTemp = oInsertObj;

                                oInsertObj.ProductGroup = nPGID;
                                bContinue = false;
                                do
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                    bContinue = true;
                                    oTemp = oTemp.ParentObject;
                                } while (oTemp != null && oTemp.ParentObject != null);

                                if (oTemp != null)
                                {
                                    strID = GenerateNodeString(oTemp, bContinue) + strID;
                                }

                                strID += " -> Product Group: " + nPGID + " - " + (string)m_oPGDescriptions[nPGID];

                                oNode = AssembleNewChildren(strID);
                                oNode.Tag = oInsertObj;

                                oParentNode.Nodes.Add(oNode);

                                //Store he existing links
                                m_oExistingLinks.Add(nLinkID);
                            }
                        }

                        m_oHaveLoadedChildren.Remove(oParentNode);
                        m_oHaveLoadedChildren.Add(oParentNode, true);

                        oDR.Close();

                        break;


                }
            }

            // Sets the loaded flag once more after the switch, so a link type with no case here is
            // also marked loaded and not queried again; the ContainsKey check avoids the
            // duplicate-key exception from Hashtable.Add.
            if (m_oHaveLoadedChildren.ContainsKey(oParentNode))
                m_oHaveLoadedChildren.Remove(oParentNode);

            m_oHaveLoadedChildren.Add(oParentNode, true);
        }

        /// <summary>
        /// Closes without saving; when anything was changed the user must confirm with OK first,
        /// and choosing Cancel keeps the form open.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            if (m_IsFormDirty)
            {
                if (MessageBox.Show("There is unsaved data on the form, are you sure you wish to close?  Click OK to close the window.", "Unsaved Data", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) == DialogResult.Cancel)
                {
                    return;
                }
            }

            this.Close();
        }

        /// <summary>
        /// Saves and closes. On a false result the user may close anyway with Yes or stay with No;
        /// an exception from SaveData propagates out of this handler before Close runs.
        /// </summary>
        private void btnAccept_Click(object sender, EventArgs e)
        {
            if (!SaveData())
            {
                if (MessageBox.Show("There were errors saving data would you like to close the form without saving?", "Save Data", MessageBoxButtons.YesNo, MessageBoxIcon.Stop) == DialogResult.No)
                {
                    return;
                }
            }
            
            this.Close();
        }

        /// <summary>
        /// Builds a window set's subtree on expansion. Every node of this tree is in
        /// m_oHaveLoadedChildren, so the unboxing cast always finds a flag; nodes made by
        /// LoadChildrenNodes are already true, so only roots flagged false reach the load.
        /// </summary>
        private void tvwPKObjects_AfterExpand(object sender, TreeViewEventArgs e)
        {
            TreeNode oNode = e.Node;
            bool bHaveLoaded = (bool)(m_oHaveLoadedChildren[oNode]);
            if (!bHaveLoaded)
            {
                // The message box blocks until it is dismissed, so the load starts after OK; the
                // placeholder is then cleared so it is not left beside the real children.
                MessageBox.Show("Please wait while the children nodes are loaded.", "Loading Child Nodes", MessageBoxButtons.OK, MessageBoxIcon.Information);
                if (oNode.Nodes.Count > 0) { oNode.Nodes.Clear(); }
                Cursor theCursor = this.Cursor;
                this.Cursor = Cursors.WaitCursor;
                // The root's Tag is the window-set object, which is both the node type to switch
                // on and the parent object for its categories.
                LoadChildrenNodes(oNode, (clsCombinationLinkObject)oNode.Tag);
                this.Cursor = theCursor;
            }
        }

        /// <summary>
        /// Queues the selected object-tree node for linking. Placeholder nodes have a null Tag and
        /// category nodes an enum Tag, and both are refused; only nodes tagged with a
        /// clsCombinationLinkObject are queued, shown with the node's text and already checked.
        /// </summary>
        private void btnAddFromTree_Click(object sender, EventArgs e)
        {
            if (tvwPKObjects.SelectedNode == null)
            {
                MessageBox.Show("Please select a node first.", "Invalid Selection", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }

            if (tvwPKObjects.SelectedNode.Tag == null)
            {
                MessageBox.Show("Please select an object node, not a category node.", "Invalid Selection", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }

            clsCombinationLinkObject oObj = null;
            try
            {
                // Casting a boxed enum tag to the class throws, which is how a category node is
                // detected here.
                oObj = (clsCombinationLinkObject) tvwPKObjects.SelectedNode.Tag;
            }
            catch
            {
                MessageBox.Show("Please select an object node, not a category node.", "Invalid Selection", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }

            // The same object can be queued more than once; each entry is a new ListViewItem and
            // so a distinct key for m_oSelectedItems.
            ListViewItem item = new ListViewItem(tvwPKObjects.SelectedNode.Text);
            item.Checked = true;
            lvwSelectedItems.Items.Add(item);
            m_oSelectedItems.Add(item, oObj);
        }

        /// <summary>
        /// Removes the highlighted queue items, not the checked ones, from both the list and the
        /// item-to-object map.
        /// </summary>
        private void btnRemoveFromQueue_Click(object sender, EventArgs e)
        {
            if (lvwSelectedItems.SelectedItems == null)
            {
                MessageBox.Show("Please select items before trying to remove them.", "Invalid Selection", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }

            foreach (ListViewItem item in lvwSelectedItems.SelectedItems)
            {
                m_oSelectedItems.Remove(item);
                lvwSelectedItems.Items.Remove(item);
            }
        }

        /// <summary>
        /// Creates one link node for each pair of checked queued object and checked product group,
        /// so two checked objects and three checked groups give six nodes. Each goes under the
        /// category of the object's link type, which is where SaveData finds it.
        /// </summary>
        private void btnCreateLinks_Click(object sender, EventArgs e)
        {
            // The queue must not be empty, though only checked items are used below; a queue with
            // nothing checked creates no links but is still cleared and still sets the dirty flag.
            if (lvwSelectedItems.Items.Count == 0)
            {
                MessageBox.Show("Please select at least one item to associate with a product group.", "Invalid Selection", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }

            if (lvwProductGroups.CheckedItems == null || lvwProductGroups.CheckedItems.Count == 0)
            {
                MessageBox.Show("Please select at least one product group to associate the selected item(s) to.", "Invalid Selection", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }

            string strID;
            bool bContinue;

            TreeNode oNode;

            // Unchecked queue items are skipped here.
            foreach (ListViewItem selItem in lvwSelectedItems.CheckedItems)
            {
                foreach (ListViewItem pgItem in lvwProductGroups.CheckedItems)
                {
                    // A new link object is built from the queued one, so each pair has its own
                    // instance to carry its product group.
                    clsCombinationLinkObject oInsertObj = new clsCombinationLinkObject((clsCombinationLinkObject)m_oSelectedItems[selItem]);
                    clsProductGroupShell oPG = (clsProductGroupShell) m_oPGListViewItems[pgItem];

                    if (oPG != null)
                    {
                        //We need to find the node in the tvwLinkedItems that corresponds with the objtype of this node.
                        oNode = (TreeNode)m_oLinkTypeTreeViewNodes[oInsertObj.LinkType];
                        // No category exists for this type yet: one is created and flagged loaded,
                        // so expanding it never queries the database, and later pairs of the same
                        // type reuse it.
                        if (oNode == null)
                        {
                            oNode = new TreeNode(GenerateLinkTypeString(oInsertObj.LinkType));
                            oNode.Tag = oPG;
                            tvwLinkedItems.Nodes.Add(oNode);
                            m_oLinkTypeTreeViewNodes.Add(oInsertObj.LinkType, oNode);
                            m_oHaveLoadedChildren.Add(oNode, true);
                        }
                        else if (!(bool)m_oHaveLoadedChildren[oNode])
                        {
                            //We haven't loaded any nodes here so we need to load them prior to attempting to add anything, this is useless
                            //if we have already loaded them because we would have already loaded all and any new insert would simply be duplicated.
                            if (oNode.Nodes.Count > 0) { oNode.Nodes.Clear(); }
                            // Loading also records the existing link IDs in m_oExistingLinks, so
                            // SaveData deletes and reinserts them together with the new nodes.
                            LoadLinkedObjectChildNodes(oNode, oInsertObj.LinkType);
                        }

                        // Same label scheme as for loaded links, but the product group name comes
                        // from the shell instead of m_oPGDescriptions.
                        strID = "";
                        clsCombinationLinkObject oTemp = oInsertObj;
                        // The product group is set on the deepest object, where SaveData reads it.
                        oInsertObj.ProductGroup = oPG.ID;
                        bContinue = false;
                        do
                        {
                            strID = GenerateNodeString(oTemp, bContinue) + strID;
                            bContinue = true;
                            oTemp = oTemp.ParentObject;
                        } while (oTemp != null && oTemp.ParentObject != null);

                        if (oTemp != null)
                        {
                            strID = GenerateNodeString(oTemp, bContinue) + strID;
                        }

                        strID += " -> Product Group: " + oPG.ID + " - " + oPG.Name;

                        // The chain root carries the link object and is added under the category
                        // looked up again by type, which is the node found or created above.
                        oNode = AssembleNewChildren(strID);
                        oNode.Tag = oInsertObj;

                        ((TreeNode)m_oLinkTypeTreeViewNodes[oInsertObj.LinkType]).Nodes.Add(oNode);
                    }
                }
            }

            // ListView.Clear empties the whole queue, checked or not, and the product group checks
            // are reset; setting the dirty flag makes Cancel warn and SaveData run.
            lvwSelectedItems.Clear();

            foreach (ListViewItem lviRemove in lvwProductGroups.CheckedItems) { lviRemove.Checked = false; }

            m_IsFormDirty = true;
        }

        /// <summary>
        /// Turns a label such as 3 - WS &gt; 5 - W &gt; Q -&gt; Product Group: 7 - PG into nested
        /// nodes, one per part split on " &gt; " and " -&gt; ", here four nodes each the only child
        /// of the one before. Every node's tooltip is the full label, the last node is light green,
        /// and the chain root is returned fully expanded. Split yields at least one part, so the
        /// last-index access holds even for an empty label; a name containing " &gt; " adds extra
        /// levels.
        /// </summary>
        private TreeNode AssembleNewChildren(string AllText)
        {
            string[] arrFinalText = new string[] { " > ", " -> " };
            string[] Temp = AllText.Split(arrFinalText, StringSplitOptions.None);
            
            List<TreeNode> arrNodes = new List<TreeNode>(Temp.Length);
            for (int i = 0; i < Temp.Length; i++)
            {
                arrNodes.Add(new TreeNode());
                arrNodes[i].Text = Temp[i];
                arrNodes[i].ToolTipText = AllText;
                if (i > 0) { arrNodes[i - 1].Nodes.Add(arrNodes[i]); }
            }

            arrNodes[Temp.Length -1].BackColor = Color.LightGreen;

            arrNodes[0].ExpandAll();

            return arrNodes[0];
        }

        //Attempt to remove a selected link from the list box
        private void btnRemoveFromLinkedObjects_Click(object sender, EventArgs e)
        {
            // Removes the selected node from the linked tree and queues link IDs for deletion. For
            // a node with children it reads the link ID from each child's Tag; otherwise from the
            // node's own Tag. A null or non-link tag makes the cast or the LinkID read throw, and
            // the swallowed exception leaves the ID at -1 so nothing is queued for that node.
            if (tvwLinkedItems.SelectedNode == null)
            {
                MessageBox.Show("Please select an item before trying to remove one.", "Invalid Selection", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }

            if (MessageBox.Show("Are you sure you would like to remove the selected combination links?", "Confirmation", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.No)
            {
                return;
            }

            // A category not yet loaded holds only its placeholder; loading it first turns its
            // database links into child nodes with link IDs, so removing the category queues them
            // too. For nodes missing from the loaded map this does nothing.
            ExpandLinkedItemsChildren(tvwLinkedItems.SelectedNode);

            int nLinkID = -1;
            if (tvwLinkedItems.SelectedNode.Nodes.Count > 0)
            {
                //If the selected item has children we need to add each child's link to the removed list.
                foreach (TreeNode nodeRemove in tvwLinkedItems.SelectedNode.Nodes)
                {
                    nLinkID = -1;

                    try
                    {
                        nLinkID = ((clsCombinationLinkObject) nodeRemove.Tag).LinkID;
                    }
                    catch {}

                    if (nLinkID != -1)
                    {
                        m_oRemovedLinks.Add(nLinkID);
                        // Dropping the ID from the existing list keeps it from appearing twice in
                        // SaveData's delete command; the row is deleted either way.
                        m_oExistingLinks.Remove(nLinkID);
                    }
                }

                //Now clear the children
                tvwLinkedItems.SelectedNode.Nodes.Clear();
            }
            else
            {
                //Not a parent node, so add its link ID to the removed list.
                int nRemoveID = -1;
                try
                {
                    nRemoveID = ((clsCombinationLinkObject)tvwLinkedItems.SelectedNode.Tag).LinkID;
                }
                catch {}

                if (nRemoveID != -1)
                {
                    m_oRemovedLinks.Add(nRemoveID);
                    //don't remove from the existing ones because it hasn't been removed from the DB yet
                }
            }

            //Remove the selected node

            tvwLinkedItems.Nodes.Remove(tvwLinkedItems.SelectedNode);
            // Marks the form changed so that Cancel asks before closing and Accept runs the delete
            // and insert phases.
            m_IsFormDirty = true;
        }

        /// <summary>
        /// Gives the category caption for a link type, spelling out the path from the window set to
        /// the linked object; a type with no case keeps the text Error generating string.
        /// </summary>
        private string GenerateLinkTypeString(LinkedObjectsForProductGroups LinkType)
        {
            string strRetVal = "Error generating string.";

            switch (LinkType)
            {
                case LinkedObjectsForProductGroups.Dimension:
                    strRetVal = "WindowSet > Dimension";
                    break;
                case LinkedObjectsForProductGroups.DimensionAnswer:
                    strRetVal = "WindowSet > Dimension > Dimension Answer";
                    break;
                case LinkedObjectsForProductGroups.LayoutQuestion:
                    strRetVal = "WindowSet > Layout Question";
                    break;
                case LinkedObjectsForProductGroups.LayoutAnswer:
                    strRetVal = "WindowSet > Layout Question > Layout Answer";
                    break;
                case LinkedObjectsForProductGroups.WSIDtoWID:
                    strRetVal = "WindowSet > Window";
                    break;
                case LinkedObjectsForProductGroups.GrilleApp:
                    strRetVal = "WindowSet > Window > Grille App";
                    break;
                case LinkedObjectsForProductGroups.GrilleAppQuestion:
                    strRetVal = "WindowSet > Window > Grille App > Grille App Question";
                    break;
                case LinkedObjectsForProductGroups.GrilleAppAnswer:
                    strRetVal = "WindowSet > Window > Grille App > Grille App Question > Grille App Answer";
                    break;
                case LinkedObjectsForProductGroups.GrillePattern:
                    strRetVal = "WindowSet > Window > Grille Pattern";
                    break;
                case LinkedObjectsForProductGroups.GrillePatternQuestion:
                    strRetVal = "WindowSet > Window > Grille Pattern > Grille Pattern Question";
                    break;
                case LinkedObjectsForProductGroups.GrillePatternAnswer:
                    strRetVal = "WindowSet > Window > Grille Pattern > Grille Pattern Question > Grille Pattern Answer";
                    break;
                case LinkedObjectsForProductGroups.Question:
                    strRetVal = "WindowSet > Window > Question";
                    break;
                case LinkedObjectsForProductGroups.Answer:
                    strRetVal = "WindowSet > Window > Question > Answer";
                    break;
                case LinkedObjectsForProductGroups.WindowDimension:
                    strRetVal = "WindowSet > Window > Window Dimension";
                    break;
                case LinkedObjectsForProductGroups.WindowDimensionAnswer:
                    strRetVal = "WindowSet > Window > Window Dimension > Window Dimension Answer";
                    break;
                case LinkedObjectsForProductGroups.WSIDtoWIDtoWrapping:
                    strRetVal = "WindowSet > Window > Wrapping";
                    break;
                case LinkedObjectsForProductGroups.WrappingQuestion:
                    strRetVal = "WindowSet > Window > Wrapping > Wrapping Question";
                    break;
                case LinkedObjectsForProductGroups.WrappingAnswer:
                    strRetVal = "WindowSet > Window > Wrapping > Wrapping Question > Wrapping Answer";
                    break;
                case LinkedObjectsForProductGroups.WindowSet:
                    strRetVal = "WindowSet";
                    break;
                case LinkedObjectsForProductGroups.WSIDToMullH:
                    // The -> inside these captions splits nothing, because captions are never
                    // passed through AssembleNewChildren.
                    strRetVal = "WindowSet > Mull -> Horizontal";
                    break;
                case LinkedObjectsForProductGroups.WSIDToMullV:
                    strRetVal = "WindowSet > Mull -> Vertical";
                    break;
                case LinkedObjectsForProductGroups.MullOption:
                    strRetVal = "WindowSet > Mull Option";
                    break;
                default:
                    break;

            }

            return strRetVal;
        }

        #endregion

        /// <summary>
        /// Loads a category's existing links the first time it is expanded.
        /// </summary>
        private void tvwLinkedItems_AfterExpand(object sender, TreeViewEventArgs e)
        {
            ExpandLinkedItemsChildren(e.Node);
        }

        /// <summary>
        /// Loads a linked-tree node's existing links when it is flagged unloaded. Nodes missing
        /// from m_oHaveLoadedChildren, such as the label chains, give null from the Hashtable, so
        /// the unboxing cast throws and bHaveLoaded keeps its default true; only the unloaded
        /// categories made by LoadData trigger a load. The placeholder is cleared before loading.
        /// </summary>
        private void ExpandLinkedItemsChildren(TreeNode oNode)
        {
            bool bHaveLoaded = true;
            try
            {
                bHaveLoaded = (bool)(m_oHaveLoadedChildren[oNode]);
            }
            catch { }
            if (!bHaveLoaded)
            {
                MessageBox.Show("Please wait while the children nodes are loaded.", "Loading Child Nodes", MessageBoxButtons.OK, MessageBoxIcon.Information);
                if (oNode.Nodes.Count > 0) { oNode.Nodes.Clear(); }
                Cursor theCursor = this.Cursor;
                this.Cursor = Cursors.WaitCursor;
                // Categories reaching this point were made by LoadData and carry the enum as their
                // Tag, which chooses the query in LoadLinkedObjectChildNodes.
                LinkedObjectsForProductGroups oType = (LinkedObjectsForProductGroups) oNode.Tag;
                LoadLinkedObjectChildNodes(oNode, oType);
                this.Cursor = theCursor;
            }
        }
    }
}
