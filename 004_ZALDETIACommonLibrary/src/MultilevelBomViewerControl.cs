/*
 * Shows line-item bills of materials as a tree and, for the selected assembly, lists its
 * instructions, parts, per-part instructions and routing workstations. The tree runs from a root,
 * to one group node per wrapper, to Common and Windows branches, to nested assemblies.
 * Initialize(parameters) must run first: it copies the wrappers, decides whether the
 * CalnoVio-backed mode is on, preloads item-master and branch lookups through the retry wrapper,
 * builds the tree and applies editability. Selecting a node records it in m_SelNode and refills
 * the lists. Menu and toolbar handlers then edit the in-memory BOM objects, keep list rows
 * index-aligned with the collections behind them and regenerate the newXML snapshot after each
 * change. Assemblies travel through the system clipboard as serialized text, while a copied part
 * stays in a private buffer.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using System.Text;
using System.Data;
using System.Drawing;
using System.Collections;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.CommonLibrary.UI;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary;
using FENMERO.ParadigmSqlRetry;
using FENMERO.ParadigmSqlRetry.Policy;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.CommonLibrary
{
    public partial class MultilevelBomViewerControl : UserControl
    {

        /// <summary>
        /// Working list of line-level wrappers that the tree is built from. Initialize(parameters)
        /// fills it from the caller's wrappers, and pasting a whole line set at the root replaces
        /// it. Group and window nodes are mapped back into it by parsing the numbers in their text.
        /// </summary>
        private List<MultilevelBomWrapper> m_oWrappers;

        /// <summary>
        /// Raised when an open parts dialog asks for a part-name search. The host handles it and is
        /// expected to put its answer into SearchPartNamesResult before returning;
        /// formAdd_SearchPartNamesButtonClick then forwards that answer to the dialog.
        /// </summary>
        public event EventHandler SearchPartNamesButtonClick;
        public string SearchPartNamesResult;
        /// <summary>
        /// Node that the next menu command acts on. MouseDown sets it to whatever node lies under
        /// the cursor (null over empty space), and each selection refresh sets it as well. Most
        /// handlers copy it back into SelectedNode so the highlight matches the target.
        /// </summary>
        TreeNode m_SelNode;
        /// <summary>
        /// Backing field for newXML, the XML snapshot of all wrappers produced by
        /// BOMHelper.CreateNewXML. It is rebuilt after every edit, so a host reading newXML sees
        /// the current in-memory state.
        /// </summary>
        string m_newXML;
        /// <summary>
        /// Comma-separated IDs of the workstations already on the selected assembly's routing; for
        /// example, routing IDs 4 then 9 give "4,9". It is empty for structural nodes and is handed
        /// to the routing dialogs.
        /// </summary>
        string unAvailableWorkstation;
        /// <summary>
        /// One-shot flag set by the delete commands. The next selection refresh sees it, skips
        /// recomputing unAvailableWorkstation once, and clears it.
        /// </summary>
        bool isDeleted;
        private string m_sSchedulerConnString;
        private int PkBrandID { get; set; }
        /// <summary>
        /// Retry wrapper around the scheduler connection. Every database lookup in this control
        /// runs as a lambda that receives an open SqlConnection from it.
        /// </summary>
        SqlServerRetry m_Retry;

        /// <summary>
        /// Separates structural nodes (root, group, Common, Windows, Window N) from nodes that
        /// carry a MultilevelBom.
        /// </summary>
        protected enum BomNodeType { NonAssembly, Assembly };

        /// <summary>
        /// Stored in each tree node's Tag. Assembly nodes hold the BOM and use that same BOM as
        /// their history source. Structural nodes have Bom null and a History that may aggregate
        /// child histories, or may be null for window nodes added at run time.
        /// </summary>
        protected struct BomNodeStruct
        {
            public BomNodeType NodeType;
            public MultilevelBom Bom;
            public IPkScriptHistory History;

        }


        /// <summary>
        /// Editing flag taken from the parameters. It decides which context menus and toolbar
        /// buttons are offered, and it is read by the popup handlers and the selection refresh.
        /// </summary>
        bool b_isEditable;
        public bool isEditable
        {
            get { return b_isEditable; }
            set { b_isEditable = value; }
        }

        public string newXML
        {
            get { return m_newXML; }
            set { m_newXML = value; }
        }

        /// <summary>
        /// Builds only the designer controls. The tree, lookups and menu state are set up by one of
        /// the Initialize overloads, so the control needs one of them before use.
        /// </summary>
        public MultilevelBomViewerControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Shorthand overload that wraps the two values in MultiLevelBomViewerParameters. Every
        /// other setting (editability, connection string, brand, root node name) keeps whatever
        /// value the parameters object defaults to.
        /// </summary>
        public void Initiialize(List<MultilevelBomWrapper> wrappers, bool internalUser)
        {
            Initialize(new MultiLevelBomViewerParameters { Wrappers = wrappers, InternalUser = internalUser });
        }

        public void Initialize(MultiLevelBomViewerParameters parameters)
        {
            // Copies the wrappers into a new list, so adding to or replacing this list leaves the
            // caller's list unchanged. The wrapper objects themselves are shared and are edited in
            // place.
            this.m_oWrappers = new List<MultilevelBomWrapper>();
            foreach (var w in parameters.Wrappers)
            {
                this.m_oWrappers.Add(w);
            }
            // The toolbar copy and paste buttons are shown only in editable mode.
            b_isEditable = parameters.Editable;

            tsbCopy.Visible = b_isEditable;
            tsbPaste.Visible = b_isEditable;
            m_sSchedulerConnString = parameters.SchedulerConnectionString;
            PkBrandID = parameters.PkBrandID;
            // The retry wrapper is built even when the connection string is empty. It is only used
            // on paths guarded by m_bHasCalnoVioConnection, except for the routing dialogs.
            m_Retry = new SqlServerRetry(m_sSchedulerConnString, (Action<RetryError>)null);
            m_sRootNodeName = parameters.RootNodeName;
            m_bInternalUser = parameters.InternalUser;
            // Item-master and branch lookups, along with the routing panel, are enabled only for
            // internal users with a scheduler connection string that points at a CalnoVio
            // environment.
            m_bHasCalnoVioConnection = !string.IsNullOrEmpty(m_sSchedulerConnString)
                && m_bInternalUser
                && ApplicationDatabaseSchema.IsCalnovioEnvironment(m_sSchedulerConnString);

            // Must follow the connection check above. Without a CalnoVio connection it only strips
            // the item-master columns; with one, it batch-loads item-master data for every part
            // code in every wrapper.
            InitializeItemMasterData();

            if (m_bHasCalnoVioConnection)
            {
                // Branch-code-to-name map used by GetPartWarehouseDisplayString. Without a
                // connection it stays empty, so warehouse cells show the raw code.
                m_dLocationCodesToNames = GetLocationCodesAndNames();
            }
            else
            {
                m_dLocationCodesToNames = new Dictionary<string, string>();
            }

            // Builds the tree and clears the lists. The parameterless overload relies on
            // m_oWrappers, the connection flag and m_sRootNodeName already being set above.
            this.Initialize();

            // Applies editability to the menus once the tree exists. RefreshPasteMenuOptions then
            // sets the paste items' Enabled state from the private part buffer and the current
            // clipboard text.
            this.CheckTreeviewEditable();

            RefreshPasteMenuOptions();
        }

        /// <summary>
        /// Without a CalnoVio connection, the two item-master columns are removed from the parts
        /// list. The parts rows then have four columns instead of six, and every row builder
        /// branches on m_bHasCalnoVioConnection to match.
        /// </summary>
        private void InitializeItemMasterData()
        {
            // Cache keyed by part code. It is filled here in bulk and later topped up code by code
            // when parts are added or edited.
            m_oItemMasters = new Dictionary<string, ItemMaster>();
            if (!m_bHasCalnoVioConnection)
            {
                if (listViewParts.Columns.Contains(colPartsIMUOM))
                {
                    listViewParts.Columns.Remove(colPartsIMUOM);
                }
                if (listViewParts.Columns.Contains(colPartsIMDesc))
                {
                    listViewParts.Columns.Remove(colPartsIMDesc);
                }
                return;
            }

            // Codes from all wrappers are gathered into one set inside a single retried call, so a
            // part code shared by several assemblies is queried only once.
            m_Retry.ExecuteWithRetry(conn =>
            {
                var lItemMasterCodes = new HashSet<string>();
                for (int i = 0; i < m_oWrappers.Count; i++)
                {
                    MultilevelBomWrapper oWrapper = m_oWrappers[i];
                    foreach (MultilevelBom oCommonMultiLevelBom in oWrapper.CommonAssemblies)
                    {
                        lItemMasterCodes.UnionWith(GetItemMasterCodesFromBOM(oCommonMultiLevelBom));
                    }

                    for (int j = 0; j < oWrapper.WindowAssemblies.Count; j++)
                    {
                        MultilevelBomList oWindowMultiLevelBoms = oWrapper.WindowAssemblies[j];
                        // Window slots may be null; they are skipped here just as the tree builder
                        // skips them.
                        if (oWindowMultiLevelBoms != null)
                        {
                            foreach (MultilevelBom oWindowMultiLevelBom in oWindowMultiLevelBoms)
                            {
                                lItemMasterCodes.UnionWith(GetItemMasterCodesFromBOM(oWindowMultiLevelBom));
                            }
                        }
                    }
                }

                FillItemMasterInfo(lItemMasterCodes.ToList(), conn);
            });
        }

        /// <summary>
        /// Collects every non-empty part ID of the BOM and, recursing through its indexer, of all
        /// nested sub-assemblies. For example, a BOM with parts A and B plus a sub-assembly holding
        /// part A yields {A, B}.
        /// </summary>
        private HashSet<string> GetItemMasterCodesFromBOM(MultilevelBom bom)
        {
            var itemMasterCodes = new HashSet<string>();
            foreach (MultilevelBomPart oPart in bom.Parts)
            {
                if (!string.IsNullOrEmpty(oPart.ID)) itemMasterCodes.Add(oPart.ID);
            }
            for (int k = 0; k < bom.Count; k++)
            {
                MultilevelBom oExtraMultiLevelBom = bom[k];
                itemMasterCodes.UnionWith(GetItemMasterCodesFromBOM(oExtraMultiLevelBom));
            }

            return itemMasterCodes;
        }

        private void FillItemMasterInfo(IEnumerable<string> itemMasterCodes, SqlConnection connection)
        {
            // The {0} placeholder receives only generated parameter names such as @C0,@C1, never
            // the codes themselves. Rows flagged as deleted are excluded, while a NULL IsDeleted
            // counts as not deleted.
            const string sSQLCmdText = @"   SELECT Code, Description, UOM 
                                FROM ItemMasters WHERE Code IN ({0}) AND (IsDeleted = 0 OR IsDeleted IS NULL)";

            // SQL Server has a limit on the number of parameters
            // Batch the codes queries' parameter count to under 1000 to
            // avoid going past SQL's limit
            var codes = itemMasterCodes.Distinct().ToList();
            // Each pass takes up to 999 codes, numbers their parameters from @C0 again, runs the
            // query and then drops those codes. For example, 2,500 codes run as batches of 999,
            // 999 and 502.
            while (codes.Any())
            {
                var batch = codes.Take(999);
                var dicParameters = new Dictionary<string, string>();
                var i = 0;
                foreach (var code in batch)
                {
                    dicParameters.Add("@C" + i++, code);
                }
                var sSqlInString = string.Join(",", dicParameters.Select(d => d.Key));
                using (var oSQLCmd = new SqlCommand(string.Format(sSQLCmdText, sSqlInString), connection))
                {
                    foreach (var p in dicParameters)
                    {
                        oSQLCmd.Parameters.AddWithValue(p.Key, p.Value);
                    }

                    using (var oDataReader = oSQLCmd.ExecuteReader())
                    {
                        while (oDataReader.Read())
                        {
                            var oItemMaster = new ItemMaster();
                            if (oDataReader["Code"] != DBNull.Value) oItemMaster.Code = oDataReader["Code"].ToString();
                            if (oDataReader["Description"] != DBNull.Value) oItemMaster.Description = oDataReader["Description"].ToString();
                            if (oDataReader["UOM"] != DBNull.Value) oItemMaster.UOM = oDataReader["UOM"].ToString();

                            // A code that is already cached is kept as is, so a repeat across
                            // batches does not overwrite the first entry.
                            if (!m_oItemMasters.ContainsKey(oItemMaster.Code)) this.m_oItemMasters.Add(oItemMaster.Code, oItemMaster);
                        }
                    }
                }

                // Math.Min keeps the last, shorter batch from asking RemoveRange for more items
                // than remain.
                codes.RemoveRange(0, Math.Min(999, codes.Count));
            }
        }

        /// <summary>
        /// Per-code fallback used after a part is added or edited. It walks the BOM and its
        /// sub-assemblies and calls the stored procedure only for codes not yet cached. A code the
        /// database does not return is not cached, so it is queried again on the next call.
        /// </summary>
        private void FillItemMasterInfo(MultilevelBom oMultiLevelBom, SqlConnection oConn)
        {
            foreach (MultilevelBomPart oPart in oMultiLevelBom.Parts)
            {
                if (!(this.m_oItemMasters.ContainsKey(oPart.ID)))
                {
                    ItemMaster oPartItemMaster = GetItemMasterInfoByCode(oPart.ID, oConn);
                    if (oPartItemMaster != null) this.m_oItemMasters.Add(oPart.ID, oPartItemMaster);
                }
            }
            for (int k = 0; k < oMultiLevelBom.Count; k++)
            {
                MultilevelBom oExtraMultiLevelBom = oMultiLevelBom[k];
                FillItemMasterInfo(oExtraMultiLevelBom, oConn);
            }
        }

        /// <summary>
        /// Returns null when the stored procedure yields no row. Otherwise it returns an ItemMaster
        /// whose Code is the requested code, with Description and UOM taken from the first row
        /// only.
        /// </summary>
        private ItemMaster GetItemMasterInfoByCode(string sCode, SqlConnection oConn)
        {
            ItemMaster oItemMaster = new ItemMaster();
            SqlCommand oSQLCmd = new SqlCommand("dbo.GetItemMasterDescriptionUOMByCode", oConn) { CommandType = CommandType.StoredProcedure };
            oSQLCmd.Parameters.AddWithValue("@Code", sCode);

            using (var oDataReader = oSQLCmd.ExecuteReader())
            {

                if (oDataReader.Read())
                {
                    oItemMaster.Code = sCode;
                    if (oDataReader["Description"] != DBNull.Value) oItemMaster.Description = oDataReader["Description"].ToString();
                    if (oDataReader["UOM"] != DBNull.Value) oItemMaster.UOM = oDataReader["UOM"].ToString();
                }
                else
                {
                    return null;
                }
            }

            return oItemMaster;
        }

        /// <summary>
        /// In editable mode only the tree menu is attached here; the list menus are attached when
        /// an assembly is selected. In read-only mode every tree and parts menu item is hidden and
        /// only the history viewers come back. The instruction, part-instruction and routing lists
        /// then get no menu.
        /// </summary>
        public void CheckTreeviewEditable()
        {
            if (b_isEditable)
            {
                this.treeViewAssemblies.ContextMenu = MenuTreeview;
            }
            else
            {
                foreach (MenuItem menu in MenuTreeview.MenuItems)
                {
                    menu.Visible = false;
                }

                // These are the four history items at positions 5 to 8 of the tree menu.
                // CheckPopUp later narrows their visibility for the node that was clicked.
                this.miAssemblyViewAllHistory.Visible = true;
                this.miAssemblyViewHistoryLog.Visible = true;
                this.miAssemblyInstructionHistory.Visible = true;
                this.miAssemblyPartHistory.Visible = true;

                this.treeViewAssemblies.ContextMenu = MenuTreeview;

                foreach (MenuItem menu in MenuParts.MenuItems)
                {
                    menu.Visible = false;
                }

                this.miPartsViewHistory.Visible = true;
                this.listViewParts.ContextMenu = MenuParts;

                this.listViewInstructions.ContextMenu = null;
                this.listViewPartInstructions.ContextMenu = null;
                this.listViewRouting.ContextMenu = null;
            }
        }

        /// <summary>
        /// Rebuilds the whole tree from m_oWrappers: a root, then one "Mull Window Group N" per
        /// wrapper, each with a Common node and a Windows node holding "Window K" children with
        /// nested assemblies. Handlers later parse these exact texts to find list indexes, so the
        /// wording and numbering must stay in step with them.
        /// </summary>
        private void Initialize()
        {

            // BeginUpdate/EndUpdate hold off redrawing while all the nodes are added.
            this.treeViewAssemblies.BeginUpdate();

            this.treeViewAssemblies.Nodes.Clear();
            int i;

            //Overall nodes:
            TreeNode oRoot = new TreeNode("LineItemMaster(s)");
            // The root's history aggregates every wrapper's common and window lists through
            // CompositeHistory.
            oRoot.Tag = CreateNonAssemblyNodeStruct(new CompositeHistory(m_oWrappers));

            //Mull Window Group(s):
            for (int j = 0; j < m_oWrappers.Count; j++)
            {
                // Group numbers are 1-based, so "Mull Window Group 2" is wrapper index 1. miAdd,
                // miDelete and PasteAssembly recover that index from the text after its first 18
                // characters, which is the length of "Mull Window Group ".
                i = j + 1;
                MultilevelBomWrapper oWrapper = m_oWrappers[j];

                TreeNode oGroupNode = new TreeNode("Mull Window Group " + i.ToString());
                oGroupNode.Tag = CreateNonAssemblyNodeStruct(new CompositeHistory(oWrapper));

                //Common(s):
                TreeNode oCommonNode = new TreeNode("Common");
                oCommonNode.Tag = CreateNonAssemblyNodeStruct(oWrapper.CommonAssemblies);

                foreach (MultilevelBom oCommonMultiLevelBom in oWrapper.CommonAssemblies)
                {
                    this.AddAssemblyNode(oCommonNode, oCommonMultiLevelBom);
                }

                oGroupNode.Nodes.Add(oCommonNode);

                //Window(s):
                TreeNode oWinsNode = new TreeNode("Windows");
                oWinsNode.Tag = CreateNonAssemblyNodeStruct(new CompositeHistory(oWrapper.WindowAssemblies));

                for (int k = 0; k < oWrapper.WindowAssemblies.Count; k++)
                {
                    // Window numbers follow the list position, including null slots, which get no
                    // node. For slots [A, null, B] the nodes are "Window 1" and "Window 3", so the
                    // parsed number minus one still lands on the right list index.
                    int l = k + 1;
                    MultilevelBomList oWindowMultiLevelBoms = oWrapper.WindowAssemblies[k];
                    if (oWindowMultiLevelBoms != null)
                    {
                        TreeNode oWindowNode = new TreeNode("Window " + l.ToString());
                        oWindowNode.Tag = CreateNonAssemblyNodeStruct(oWindowMultiLevelBoms);

                        foreach (MultilevelBom oWindowMultiLevelBom in oWindowMultiLevelBoms)
                        {
                            this.AddAssemblyNode(oWindowNode, oWindowMultiLevelBom);
                        }

                        oWinsNode.Nodes.Add(oWindowNode);
                    }
                }

                oGroupNode.Nodes.Add(oWinsNode);
                oRoot.Nodes.Add(oGroupNode);
            }

            this.treeViewAssemblies.Nodes.Add(oRoot);

            this.treeViewAssemblies.EndUpdate();

            // The routing pane appears only with a CalnoVio connection; collapsing Panel2 gives
            // its space to the parts panes.
            listViewRouting.Visible = m_bHasCalnoVioConnection;
            splitContainer3.Panel2Collapsed = !m_bHasCalnoVioConnection;

            // Takes an XML snapshot of the freshly loaded data and empties the detail lists, since
            // no node is selected yet.
            this.newXML = BOMHelper.CreateNewXML(m_oWrappers, m_sRootNodeName);
            this.ClearLists();
        }

        /// <summary>
        /// Needs m_SelNode to be set. It reads that node's tag and rebuilds unAvailableWorkstation
        /// from the routing IDs in list order.
        /// </summary>
        private void GetUnAvailableWorkstation()
        {
            BomNodeStruct nodeData = (BomNodeStruct)m_SelNode.Tag;
            if (nodeData.NodeType == BomNodeType.NonAssembly)
            {
                unAvailableWorkstation = "";
                return;
            }

            MultilevelBom bom = nodeData.Bom;
            unAvailableWorkstation = "";
            for (int i = 0; i < bom.Routing.Count; i++)
            {
                Workstation temp = (Workstation)bom.Routing[i] ;
                if (unAvailableWorkstation == "")
                {
                    unAvailableWorkstation = temp.ID.ToString() ;
                }
                else
                {
                    unAvailableWorkstation = unAvailableWorkstation + "," +temp.ID.ToString() ;
                }
            }
        }


        //Adding tree node
        private void AddAssemblyNode(TreeNode parent, MultilevelBom bom)
        {
            // A null BOM gets no node.
            if (bom != null)
            {
                TreeNode oAssemblyNode;
                // The label is the name and assembly type, with the part number in a third pair of
                // parentheses only when one is set, for example "Name (Type) (PartNo)".
                if (bom.PartNumber != null && bom.PartNumber.Length > 0)
                    oAssemblyNode = new TreeNode(bom.Name + " (" + bom.BomAssemblyType.ToString() + ") (" + bom.PartNumber + ")");
                else
                    oAssemblyNode = new TreeNode(bom.Name + " (" + bom.BomAssemblyType.ToString() + ")");

                oAssemblyNode.Tag = CreateAssemblyNodeStruct(bom);

                // Children are attached to the new node before the node joins its parent,
                // recursing through every sub-assembly.
                for (int i = 0; i < bom.Count; i++)
                {
                    this.AddAssemblyNode(oAssemblyNode, bom[i]);
                }

                parent.Nodes.Add(oAssemblyNode);
            }
        }

        /// <summary>
        /// Structural node with neither BOM nor history. Window nodes created at run time use it,
        /// so CheckPopUp offers them no history items.
        /// </summary>
        private BomNodeStruct CreateNonAssemblyNodeStruct()
        {
            BomNodeStruct oBomNodeStruct = new BomNodeStruct();
            oBomNodeStruct.NodeType = BomNodeType.NonAssembly;
            oBomNodeStruct.Bom = null;

            return oBomNodeStruct;
        }

        private BomNodeStruct CreateNonAssemblyNodeStruct(IPkScriptHistory history)
        {
            var node = CreateNonAssemblyNodeStruct();
            node.History = history;
            return node;
        }

        /// <summary>
        /// The BOM doubles as the node's history source.
        /// </summary>
        private BomNodeStruct CreateAssemblyNodeStruct(MultilevelBom Bom)
        {
            BomNodeStruct oBomNodeStruct = new BomNodeStruct();
            oBomNodeStruct.NodeType = BomNodeType.Assembly;
            oBomNodeStruct.Bom = Bom;
            oBomNodeStruct.History = Bom;

            return oBomNodeStruct;
        }

        /// <summary>
        /// Refills all four detail lists for the chosen node and updates the breadcrumb heading. It
        /// also swaps the list context menus, recomputes the used workstation IDs and sets the copy
        /// and paste toolbar state.
        /// </summary>
        private void UpdateBOMInfoForSelectedTreeNode(TreeNode SelectedNode)
        {
            this.grpPartInstructions.Text = Strings.grpPartInstructionsText;
            this.listViewInstructions.BeginUpdate();
            this.listViewInstructions.Items.Clear();

            this.listViewParts.BeginUpdate();
            this.listViewParts.Items.Clear();

            this.listViewPartInstructions.BeginUpdate();
            this.listViewPartInstructions.Items.Clear();
            // The full-text store is reset together with the rows it mirrors.
            this.m_oFullPartInstructionData = new List<Dictionary<Int32, string>>();

            this.listViewRouting.BeginUpdate();
            this.listViewRouting.Items.Clear();

            BomNodeStruct NodeData = (BomNodeStruct)SelectedNode.Tag;

            StringBuilder tempText = new StringBuilder();
            TreeNode varnode = SelectedNode;
            // Makes the displayed node the command target, so selection changes made by keyboard
            // also retarget the menus.
            if (SelectedNode != null)
                m_SelNode = SelectedNode;

            // Builds the breadcrumb by prepending each ancestor, for example
            // "LineItemMaster(s)->Mull Window Group 1->Common->Frame (Type)".
            tempText.Insert(0, varnode.Text);
            while (varnode.Parent != null)
            {
                varnode = varnode.Parent;
                tempText.Insert(0, varnode.Text + "->");
            }
            this.labelHeading.Text = tempText.ToString();

            if (NodeData.NodeType == BomNodeType.Assembly)
            {
                for (int i = 0; i < NodeData.Bom.Instructions.Count; i++)
                {
                    MultilevelBomInstruction oInstruction = NodeData.Bom.Instructions[i];
                    this.listViewInstructions.Items.Add(new ListViewItem(new string[] { oInstruction.Name, oInstruction.Value, oInstruction.InstructionType.ToString() }));
                }

                // Rows are added in Parts order, so a row's Index equals the part's index in
                // Bom.Parts; edit, delete and copy depend on that.
                for (int i = 0; i < NodeData.Bom.Parts.Count; i++)
                {
                    MultilevelBomPart oPart = NodeData.Bom.Parts[i];
                    ListViewItem oListViewPart = null;
                    // With a connection each row has six cells (code, quantity, item-master UOM,
                    // part description, item-master description, warehouse), matching the columns
                    // InitializeItemMasterData keeps. Without one it has four.
                    if (m_bHasCalnoVioConnection)
                    {
                        ItemMaster m_oItemMaster = new ItemMaster();
                        // When the code is not cached, the freshly constructed ItemMaster stays in
                        // place, so the row is filled from its default UOM and Description.
                        if (m_oItemMasters.ContainsKey(oPart.ID))
                            this.m_oItemMasters.TryGetValue(oPart.ID, out m_oItemMaster);
                        if (m_oItemMaster != null)
                        {
                            oListViewPart = new ListViewItem(new string[]{oPart.ID, 
                                                                        oPart.Value.ToString(),
                                                                        m_oItemMaster.UOM,
                                                                        oPart.Description,
                                                                        m_oItemMaster.Description,
                                                                        GetPartWarehouseDisplayString(oPart.WarehouseLocation)});
                        }
                        else
                        {
                            oListViewPart = new ListViewItem(new string[]{oPart.ID, 
                                                                        oPart.Value.ToString(),
                                                                        string.Empty,
                                                                        oPart.Description,
                                                                        string.Empty,
                                                                        GetPartWarehouseDisplayString(oPart.WarehouseLocation)});
                        }
                    }
                    else
                    {
                        oListViewPart = new ListViewItem(new string[]{oPart.ID, 
                                                                        oPart.Value.ToString(),
                                                                        oPart.Description,
                                                                        GetPartWarehouseDisplayString(oPart.WarehouseLocation)});
                    }
                    // The part object is kept on the row so the part-instruction handlers can
                    // reach it through the selected row.
                    oListViewPart.Tag = oPart;

                    // Special order takes precedence over replacement, and the two colors match
                    // the legend swatches.
                    if (oPart.SpecialOrder) oListViewPart.BackColor = Color.DodgerBlue;
                    else if (oPart.IsReplacement) oListViewPart.BackColor = Color.LightGreen;
                    this.listViewParts.Items.Add(oListViewPart);
                }

                // Sequence numbers are 1-based positions in the routing list.
                for (int i = 0; i < NodeData.Bom.Routing.Count; i++)
                {
                    int seq = i + 1;
                    Workstation workstation = (Workstation)NodeData.Bom.Routing[i];
                    this.listViewRouting.Items.Add(new ListViewItem(new string[] { seq.ToString(), workstation.ID.ToString(), 
                                                                                    workstation.Name, workstation.CapacityUsed.ToString(),
                                                                                    workstation.Warehouse, workstation.Resource }));
                }

                // List menus are attached only while an assembly is shown; the routing menu also
                // needs a connection.
                if (this.b_isEditable)
                {
                    this.listViewInstructions.ContextMenu = MenuInstructions;
                    this.listViewParts.ContextMenu = MenuParts;
                    this.listViewPartInstructions.ContextMenu = MenuPartInstructions;
                    if (m_bHasCalnoVioConnection)
                    {
                        this.listViewRouting.ContextMenu = MenuRoutings;
                    }
                }
            }
            else if (this.b_isEditable)
            {
                // Selecting a structural node in editable mode detaches all list menus, since
                // there is no BOM to edit.
                this.listViewInstructions.ContextMenu = null;
                this.listViewParts.ContextMenu = null;
                this.listViewPartInstructions.ContextMenu = null;
                this.listViewRouting.ContextMenu = null;
            }

            this.listViewInstructions.EndUpdate();
            this.listViewParts.EndUpdate();
            this.listViewPartInstructions.EndUpdate();
            this.listViewRouting.EndUpdate();
            // After a delete, the refresh skips the workstation recomputation once and clears the
            // flag.
            if (isDeleted == false)
            {
                GetUnAvailableWorkstation();
            }
            else
            {
                isDeleted = false;
            }

            if (SelectedNode != null && this.b_isEditable == true)
            {
                // Toolbar rules: the root offers "Copy All" and paste of a whole line set, an
                // assembly offers copy and paste into itself, and among the other structural nodes
                // only "Window N" nodes accept a paste.
                if (SelectedNode.Text == "LineItemMaster(s)")
                {
                    this.tsbCopy.Text = "Copy All";
                    this.tsbCopy.Enabled = true;
                    this.tsbPaste.Enabled = true;
                }
                else if (this.TreeNodeIsAssembly(SelectedNode))
                {
                    this.tsbCopy.Text = "Copy";
                    this.tsbCopy.Enabled = true;
                    this.tsbPaste.Enabled = true;
                }
                else
                {
                    this.tsbCopy.Text = "Copy";
                    this.tsbCopy.Enabled = false;
                    // Texts that start with "window" but are not exactly "Windows" are the
                    // numbered window nodes. Group, Common and Windows nodes leave paste disabled.
                    this.tsbPaste.Enabled = m_SelNode.Text != "Windows" && m_SelNode.Text.Substring(0, 6).ToLower() == "window";
                }
            }
        }

        /// <summary>
        /// Empties all detail lists and resets the full-text store, which must stay aligned with
        /// the part-instruction rows.
        /// </summary>
        private void ClearLists()
        {
            listViewInstructions.BeginUpdate();
            listViewInstructions.Items.Clear();
            listViewInstructions.EndUpdate();

            listViewParts.BeginUpdate();
            listViewParts.Items.Clear();
            listViewParts.EndUpdate();

            listViewPartInstructions.BeginUpdate();
            listViewPartInstructions.Items.Clear();
            listViewPartInstructions.EndUpdate();
            this.m_oFullPartInstructionData = new List<Dictionary<Int32, string>>();

            listViewRouting.BeginUpdate();
            listViewRouting.Items.Clear();
            listViewRouting.EndUpdate();
        }

        /// <summary>
        /// Adds a display row with a possibly shortened value. At the same index, it stores the
        /// untrimmed name, value and type in m_oFullPartInstructionData, which the double-click
        /// viewer reads back.
        /// </summary>
        private void AddNewPartInstruction(MultilevelBomInstruction instruction)
        {
            //prepare display text
            string gridValue = this.GetTrimmedValueForPartInstructionListView(instruction.Value);

            this.listViewPartInstructions.Items.Add(new ListViewItem(new string[] { 
                instruction.Name, 
                gridValue, 
                instruction.InstructionType.ToString() 
            }));

            //Add full data to m_oFullPartInstructionData list
            Dictionary<Int32, string> data = new Dictionary<int, string> { 
                    { 0, instruction.Name }, 
                    { 1, instruction.Value }, 
                    { 2, instruction.InstructionType.ToString() } 
                };
            m_oFullPartInstructionData.Add(data);
        }

        /// <summary>
        /// Replaces both the row and the stored full text at the same index, so the two stay
        /// aligned.
        /// </summary>
        private void UpdatePartInstruction(Int32 index, MultilevelBomInstruction instruction)
        {
            string defaultValue = this.GetTrimmedValueForPartInstructionListView(instruction.Value);

            //If you don't create a new ListViewItem like this, the old value stays
            this.listViewPartInstructions.Items[index] = new ListViewItem(new string[] { 
                    instruction.Name, 
                    defaultValue, 
                    instruction.InstructionType.ToString() 
                });
            m_oFullPartInstructionData[index][0] = instruction.Name;
            m_oFullPartInstructionData[index][1] = instruction.Value;
            m_oFullPartInstructionData[index][2] = instruction.InstructionType.ToString();
        }

        /// <summary>
        /// A value longer than 259 characters gets the double-click hint put in front, and as many
        /// trailing characters as the hint has are dropped. For example, a 300-character value and
        /// a 40-character hint give the hint followed by the first 260 characters. Null, empty and
        /// shorter values pass through unchanged.
        /// </summary>
        private string GetTrimmedValueForPartInstructionListView(string input)
        {
            string value = input;
            if (!string.IsNullOrEmpty(value))
            {
                if (value.Length > (259))
                {
                    // limit is 259
                    value = Strings.DoubleClickMessageForPartInstructions
                        + value.Substring(0, value.Length - Strings.DoubleClickMessageForPartInstructions.Length);
                }
            }

            return value;
        }

        private void treeViewAssemblies_AfterSelect(object sender, TreeViewEventArgs e)
        {
            UpdateBOMInfoForSelectedTreeNode(e.Node);
        }

        /// <summary>
        /// Shows the instructions of the single selected part and adds its description to the group
        /// header. With no selection or several selected rows, the list stays empty under the plain
        /// header.
        /// </summary>
        private void listViewParts_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.listViewPartInstructions.BeginUpdate();
            this.listViewPartInstructions.Items.Clear();

            this.m_oFullPartInstructionData = new List<Dictionary<Int32, string>>();

            this.grpPartInstructions.Text = Strings.grpPartInstructionsText;

            if (this.listViewParts.SelectedItems.Count == 1)
            {
                MultilevelBomPart oPart = (MultilevelBomPart)this.listViewParts.SelectedItems[0].Tag;
                this.grpPartInstructions.Text = Strings.grpPartInstructionsText + " " + oPart.Description;

                if (oPart.Instructions.Count > 0)
                {
                    for (int i = 0; i < oPart.Instructions.Count; i++)
                    {
                        var instruction = oPart.Instructions[i];
                        AddNewPartInstruction(instruction);
                    }
                }
            }

            this.listViewPartInstructions.EndUpdate();
        }

        /// <summary>
        /// Shows the untrimmed data of the selected part instruction in a message box. Key 0 (the
        /// name) becomes the title, prefixed by its column header. Keys 1 and 2 become lines of the
        /// form "header: value" using the current column texts, followed by the copy hint. Empty
        /// fields are left out.
        /// </summary>
        private void listViewPartInstructions_DoubleClick(object sender, EventArgs e)
        {
            //Display full Part Instruction data
            if (this.listViewPartInstructions.SelectedItems.Count == 1)
            {
                string title = string.Empty;
                StringBuilder Message = new StringBuilder();

                // The parallel store is indexed by the row index, which is why every add, edit and
                // delete updates both together.
                Dictionary<Int32, string> data = this.m_oFullPartInstructionData[this.listViewPartInstructions.SelectedItems[0].Index];

                //Iterate through Dictionary records
                for (Int32 i = 0; i < data.Keys.Count; i++)
                {
                    //Pull data out of Dictionary
                    string sValue = data[i];
                    if (!string.IsNullOrEmpty(sValue))
                    {
                        string sHeader = this.listViewPartInstructions.Columns[i].Text.ToString();

                        //Update title
                        if (i == 0)
                        {
                            title = sHeader + ": " + sValue;
                        }
                        //Update Message
                        else
                        {
                            Message.AppendLine(sHeader + ": " + sValue);
                        }
                    }
                }

                Message.AppendLine(Strings.PressCtrlCToCopyMessageBoxText);

                MessageBox.Show(Message.ToString(), title);
            }
        }

        /// <summary>
        /// Shows the string form of the parent node, if there is one, and then of the selected
        /// node.
        /// </summary>
        private void treeViewAssemblies_DoubleClick(object sender, EventArgs e)
        {
            if (treeViewAssemblies.SelectedNode.Parent != null)
                MessageBox.Show(this, treeViewAssemblies.SelectedNode.Parent.ToString());
            MessageBox.Show(this, treeViewAssemblies.SelectedNode.ToString());
        }

        /// <summary>
        /// Marks the BOM as no longer existing instead of removing it from its parent collection.
        /// It then removes the node and regenerates the XML snapshot.
        /// </summary>
        private void DeleteTreeViewNode(TreeNode delNode)
        {
            ((BomNodeStruct)delNode.Tag).Bom.Exist = false;
            delNode.Remove();
            this.newXML = BOMHelper.CreateNewXML(m_oWrappers, m_sRootNodeName);
        }

        /// <summary>
        /// Adds either a window or an assembly, depending on the targeted node. Because of the
        /// parent checks below, nothing happens for the root, for group nodes, or for nodes sitting
        /// directly under a Common node.
        /// </summary>
        private void miAdd_Click(object sender, EventArgs e)
        {
            if (m_SelNode != null)
                treeViewAssemblies.SelectedNode = m_SelNode;
            else m_SelNode = treeViewAssemblies.SelectedNode;
            if (m_SelNode.Parent != null && m_SelNode.Parent.Text != "LineItemMaster(s)" && m_SelNode.Parent.Text.ToLower() != "common")
            {
                //Check if we want to add a new window instead of a new assembly
                if (m_SelNode.Text.ToLower() == "windows" && ((BomNodeStruct)m_SelNode.Tag).NodeType == BomNodeType.NonAssembly)
                {
                    // Group index from the parent's text: "Mull Window Group 3" yields 3, minus
                    // one, so index 2.
                    int iLine = Int32.Parse(m_SelNode.Parent.Text.Substring(18, (m_SelNode.Parent.Text.Length - 18))) - 1;
                    MultilevelBomWrapper line = this.m_oWrappers[iLine];

                    MultilevelBomList tempMBList = new MultilevelBomList();
                    // Each new window slot gets a fresh GUID as its windowValue.
                    tempMBList.windowValue = Guid.NewGuid().ToString();
                    line.WindowAssemblies.Add(tempMBList);

                    // The new node is numbered by the list count, so adding to a list of two
                    // creates "Window 3".
                    TreeNode newNode = new TreeNode("Window " + line.WindowAssemblies.Count.ToString());
                    newNode.Tag = CreateNonAssemblyNodeStruct();
                    m_SelNode.Nodes.Add(newNode);

                    newXML = BOMHelper.CreateNewXML(m_oWrappers, m_sRootNodeName);
                }
                else if (m_SelNode.Text.ToLower() == "common" && ((BomNodeStruct)m_SelNode.Tag).NodeType == BomNodeType.NonAssembly)
                {
                    FormAddEditAssembly formaddassembly = null; 

                    // The dialog receives the scheduler connection string only when a connection
                    // is available.
                    if (m_bHasCalnoVioConnection)
                    {
                        formaddassembly = new FormAddEditAssembly(new FormAddEditAssemblyParameters { 
                            Mode = "Add", 
                            SchedulerConnString = m_sSchedulerConnString, 
                            PkBrandID = this.PkBrandID 
                        });
                    }
                    else
                    {
                        formaddassembly = new FormAddEditAssembly(new FormAddEditAssemblyParameters {
                            Mode = "Add",
                            PkBrandID = this.PkBrandID 
                        });
                    }
                    if (formaddassembly.ShowDialog(this) == DialogResult.OK)
                    {
                        // The new assembly is appended to the group's common list, through an
                        // ArrayList cast, and then to the tree, so both keep the same order.
                        int iLine = Int32.Parse(m_SelNode.Parent.Text.Substring(18, (m_SelNode.Parent.Text.Length - 18))) - 1;
                        ((ArrayList)m_oWrappers[iLine].CommonAssemblies).Add(formaddassembly.newBOM);

                        AddAssemblyNode(m_SelNode, formaddassembly.newBOM);

                        newXML = BOMHelper.CreateNewXML(m_oWrappers, m_sRootNodeName);
                    }
                }
                else if (m_SelNode.Text.Length > 6 && m_SelNode.Text.Substring(0, 6).ToLower() == "window" && ((BomNodeStruct)m_SelNode.Tag).NodeType == BomNodeType.NonAssembly)
                {
                    FormAddEditAssembly formaddassembly = null;
                    if (m_bHasCalnoVioConnection)
                    {
                        formaddassembly = new FormAddEditAssembly(new FormAddEditAssemblyParameters { 
                            Mode = "Add", 
                            SchedulerConnString = m_sSchedulerConnString, 
                            PkBrandID = this.PkBrandID 
                        });
                    }
                    else
                    {
                        formaddassembly = new FormAddEditAssembly(new FormAddEditAssemblyParameters { 
                            Mode = "Add", 
                            PkBrandID = this.PkBrandID 
                        });
                    }
                    if (formaddassembly.ShowDialog(this) == DialogResult.OK)
                    {
                        // The group index comes from the grandparent's text and the window index
                        // from the text after "Window "; for example, "Window 2" addresses
                        // WindowAssemblies[1].
                        int iLine = Int32.Parse(m_SelNode.Parent.Parent.Text.Substring(18, (m_SelNode.Parent.Parent.Text.Length - 18))) - 1;
                        MultilevelBomList line = this.m_oWrappers[iLine].WindowAssemblies[Int32.Parse(m_SelNode.Text.Substring(7, (m_SelNode.Text.Length - 7))) - 1];
                        ((ArrayList)line).Add(formaddassembly.newBOM);

                        AddAssemblyNode(m_SelNode, formaddassembly.newBOM);

                        newXML = BOMHelper.CreateNewXML(m_oWrappers, m_sRootNodeName);
                    }
                }
                else
                {
                    FormAddEditAssembly formaddassembly = null;
                    if (m_bHasCalnoVioConnection)
                    {
                        formaddassembly = new FormAddEditAssembly(new FormAddEditAssemblyParameters { 
                            Mode = "Add", 
                            SchedulerConnString = m_sSchedulerConnString, 
                            PkBrandID = this.PkBrandID 
                        });
                    }
                    else
                    {
                        formaddassembly = new FormAddEditAssembly(new FormAddEditAssemblyParameters { 
                            Mode = "Add", 
                            PkBrandID = this.PkBrandID 
                        });
                    }
                    if (formaddassembly.ShowDialog(this) == DialogResult.OK)
                    {
                        // Any other target is an assembly. The new BOM becomes its sub-assembly,
                        // since MultilevelBom is used here as an ArrayList of its children.
                        BomNodeStruct nodeData = (BomNodeStruct)m_SelNode.Tag;
                        ((ArrayList)nodeData.Bom).Add(formaddassembly.newBOM);

                        AddAssemblyNode(m_SelNode, formaddassembly.newBOM);

                        newXML = BOMHelper.CreateNewXML(m_oWrappers, m_sRootNodeName);
                    }
                }
            }
        }

        /// <summary>
        /// Edits the targeted assembly in place through the dialog. Setting LabelEdit also lets the
        /// user rename tree nodes directly from then on.
        /// </summary>
        private void miEdit_Click(object sender, EventArgs e)
        {
            treeViewAssemblies.LabelEdit = true;
            if (m_SelNode != null)
                treeViewAssemblies.SelectedNode = m_SelNode;
            else m_SelNode = treeViewAssemblies.SelectedNode;
            if (TreeNodeIsAssembly(m_SelNode)) 
            {
                BomNodeStruct nodeData = (BomNodeStruct)m_SelNode.Tag;

                FormAddEditAssembly formeditassembly = null;
                if (this.m_bHasCalnoVioConnection)
                {
                    formeditassembly = new FormAddEditAssembly(new FormAddEditAssemblyParameters { 
                        Mode = "Edit", 
                        BOM = nodeData.Bom, 
                        SchedulerConnString = m_sSchedulerConnString, 
                        PkBrandID = this.PkBrandID 
                    });
                }
                else
                {
                    formeditassembly = new FormAddEditAssembly(new FormAddEditAssemblyParameters { 
                        Mode = "Edit", 
                        BOM = nodeData.Bom, 
                        PkBrandID = this.PkBrandID 
                    });
                }
                if (formeditassembly.ShowDialog(this) == DialogResult.OK)
                {
                    // Fields are copied one by one onto the existing BOM, so the tree tag, the
                    // parent collection and the history keep pointing at the same object.
                    // Instructions and parts are not touched.
                    nodeData.Bom.Name = formeditassembly.newBOM.Name;
                    nodeData.Bom.Value = formeditassembly.newBOM.Value;
                    nodeData.Bom.PartNumber = formeditassembly.newBOM.PartNumber;
                    nodeData.Bom.WarehouseLocation = formeditassembly.newBOM.WarehouseLocation;
                    nodeData.Bom.Description = formeditassembly.newBOM.Description;
                    nodeData.Bom.RouteCode = formeditassembly.newBOM.RouteCode;
                    nodeData.Bom.Purchased = formeditassembly.newBOM.Purchased;
                    nodeData.Bom.SpecialOrder = formeditassembly.newBOM.SpecialOrder;
                    nodeData.Bom.Rush = formeditassembly.newBOM.Rush;
                    nodeData.Bom.BomAssemblyType = formeditassembly.newBOM.BomAssemblyType;
                    // The routing is replaced only when the dialog reports that it was edited.
                    if (formeditassembly.isEditRouting)
                    {
                        nodeData.Bom.Routing = formeditassembly.newBOM.Routing;
                    }
                    // This label always includes the part-number parentheses, even when the part
                    // number is empty.
                    m_SelNode.Text = nodeData.Bom.Name + " (" + nodeData.Bom.BomAssemblyType.ToString() + ") (" + nodeData.Bom.PartNumber + ")";

                    // The routing pane and the used-workstation list are refreshed because the
                    // dialog may have changed the routing.
                    this.listViewRouting.BeginUpdate();
                    this.listViewRouting.Items.Clear();
                    for (int i = 0; i < nodeData.Bom.Routing.Count; i++)
                    {
                        int seq = i + 1;
                        Workstation workstation = (Workstation)nodeData.Bom.Routing[i];
                        this.listViewRouting.Items.Add(new ListViewItem(new string[] { seq.ToString(), workstation.ID.ToString(), 
                                                                                        workstation.Name, workstation.CapacityUsed.ToString(),
                                                                                        workstation.Warehouse, workstation.Resource }));
                    }
                    this.listViewRouting.EndUpdate();
                    GetUnAvailableWorkstation();
                    newXML = BOMHelper.CreateNewXML(m_oWrappers, m_sRootNodeName);
                }
            }
        }

        /// <summary>
        /// Yes/No prompt that names the object, for example "Do you want to delete the selected
        /// Part?"; it returns true only for Yes.
        /// </summary>
        private bool UserGivesPermissionToDelete(string objectBeingDeleted)
        {
            return MessageBox.Show(
                    string.Format("Do you want to delete the selected {0}?", objectBeingDeleted),
                    string.Format("Delete {0}", objectBeingDeleted),
                    MessageBoxButtons.YesNo) == DialogResult.Yes;
        }

        /// <summary>
        /// Deletes a window slot or an assembly. The root's children and Common nodes are excluded,
        /// and selecting the Windows node shows the prompt but deletes nothing.
        /// </summary>
        private void miDelete_Click(object sender, EventArgs e)
        {

            if (m_SelNode != null)
                treeViewAssemblies.SelectedNode = m_SelNode;
            else m_SelNode = treeViewAssemblies.SelectedNode;

            if (m_SelNode.Parent != null && m_SelNode.Parent.Text != "LineItemMaster(s)" && m_SelNode.Text.ToLower() != "common")
            {
                if (m_SelNode.Text.ToLower() == "windows" || m_SelNode.Text.Substring(0, 6).ToLower() == "window")
                {
                    if (UserGivesPermissionToDelete("Window") && m_SelNode.Text.ToLower() != "windows")
                    {
                        int iLine = Int32.Parse(m_SelNode.Parent.Parent.Text.Substring(18, (m_SelNode.Parent.Parent.Text.Length - 18))) - 1;
                        MultilevelBomWrapper line = this.m_oWrappers[iLine];

                        iLine = Int32.Parse(m_SelNode.Text.Substring(7, (m_SelNode.Text.Length - 7))) - 1;
                        // Removing the slot shifts later windows down by one, which is why the
                        // remaining nodes are renumbered below so that "Window N" still matches
                        // index N-1.
                        line.WindowAssemblies.RemoveAt(Int32.Parse(m_SelNode.Text.Substring(7, (m_SelNode.Text.Length - 7))) - 1);

                        // Set before removal so that the refresh caused by the selection change
                        // skips the workstation recomputation.
                        isDeleted = true;
                        TreeNode oParentNode = m_SelNode.Parent;
                        m_SelNode.Remove();
                        if (m_SelNode.Text != "Windows")
                        {
                            treeViewAssemblies.SelectedNode = oParentNode;
                        }

                        // Renumbers the siblings from 1; for example, after deleting "Window 2" of
                        // three, the old "Window 3" becomes "Window 2".
                        iLine = 1;
                        //update nodes names
                        foreach (TreeNode oRepeatNode in oParentNode.Nodes)
                        {
                            oRepeatNode.Text = "Window " + iLine.ToString();
                            iLine++;
                        }

                        newXML = BOMHelper.CreateNewXML(m_oWrappers, m_sRootNodeName);
                    }
                }

                else
                {
                    if (UserGivesPermissionToDelete("Assembly"))
                    {
                        this.DeleteTreeViewNode(m_SelNode);
                        isDeleted = true;
                    }
                }
            }

        }

        /// <summary>
        /// Appends an assembly instruction to the targeted assembly and to the end of the
        /// instruction list. Nothing is added when a structural node is targeted.
        /// </summary>
        private void miAddInstructions_Click(object sender, EventArgs e)
        {
            FormAddEditInstruction formaddinstruction = new FormAddEditInstruction(new FormAddEditInstructionParameters {
                Mode = FormAddEditInstructionMode.AddAssemblyInstruction,
                PkBrandID = this.PkBrandID
            });
            if (formaddinstruction.ShowDialog(this) == DialogResult.OK)
            {
                BomNodeStruct nodeData = (BomNodeStruct)m_SelNode.Tag;
                if (nodeData.NodeType == BomNodeType.Assembly)
                {
                    ((ArrayList)nodeData.Bom.Instructions).Add(formaddinstruction.newInstructions);
                    listViewInstructions.BeginUpdate();
                    listViewInstructions.Items.Add(new ListViewItem(new string[] { formaddinstruction.newInstructions.Name, formaddinstruction.newInstructions.Value, formaddinstruction.newInstructions.InstructionType.ToString() }));
                    listViewInstructions.EndUpdate();
                    newXML = BOMHelper.CreateNewXML(m_oWrappers, m_sRootNodeName);
                }
            }
        }

        private void miEditInstructions_Click(object sender, EventArgs e)
        {
            if (listViewInstructions.SelectedItems.Count != 0)
            {
                BomNodeStruct nodeData = (BomNodeStruct)m_SelNode.Tag;
                // The row index doubles as the index into Bom.Instructions, because the rows were
                // filled in that order.
                MultilevelBomInstruction oExistingInstruction = nodeData.Bom.Instructions[listViewInstructions.SelectedItems[0].Index];

                FormAddEditInstruction formeditinstruction = new FormAddEditInstruction(new FormAddEditInstructionParameters { 
                    Mode = FormAddEditInstructionMode.EditAssemblyInstruction, 
                    Instruction = oExistingInstruction,
                    PkBrandID = this.PkBrandID 
                });
                if (formeditinstruction.ShowDialog(this) == DialogResult.OK)
                {
                    if (nodeData.NodeType == BomNodeType.Assembly)
                    {
                        oExistingInstruction.Name = formeditinstruction.newInstructions.Name;
                        oExistingInstruction.Value = formeditinstruction.newInstructions.Value;
                        oExistingInstruction.InstructionType = formeditinstruction.newInstructions.InstructionType;
                        listViewInstructions.BeginUpdate();
                        // A new ListViewItem replaces the row so that all three cells show the new
                        // values.
                        listViewInstructions.Items[listViewInstructions.SelectedItems[0].Index] = new ListViewItem(new string[] { formeditinstruction.newInstructions.Name, formeditinstruction.newInstructions.Value, formeditinstruction.newInstructions.InstructionType.ToString() });
                        listViewInstructions.EndUpdate();
                        newXML = BOMHelper.CreateNewXML(m_oWrappers, m_sRootNodeName);
                    }
                }
            }
        }

        private void miDeleteInstructions_Click(object sender, EventArgs e)
        {
            if (listViewInstructions.SelectedItems.Count != 0)
            {
                if (UserGivesPermissionToDelete("Assembly Instruction"))
                {
                    // The instruction and its row are removed at the same index, so the BOM
                    // collection and the list stay aligned.
                    BomNodeStruct nodeData = (BomNodeStruct)m_SelNode.Tag;
                    ((ArrayList)nodeData.Bom.Instructions).RemoveAt(listViewInstructions.SelectedItems[0].Index);
                    listViewInstructions.BeginUpdate();
                    listViewInstructions.Items[listViewInstructions.SelectedItems[0].Index].Remove();
                    listViewInstructions.EndUpdate();
                    newXML = BOMHelper.CreateNewXML(m_oWrappers, m_sRootNodeName);
                }
            }
        }
        /// <summary>
        /// The parts dialog that is currently open, held only while it is shown so a search request
        /// from it can be answered. It is set back to null when the dialog closes.
        /// </summary>
        private FormAddEditParts m_oFormAddEditParts = null;

        /// <summary>
        /// Opens the add dialog and, on OK, hands the new part to AddPartToSelectedAssembly.
        /// </summary>
        private void miAddParts_Click(object sender, EventArgs e)
        {
            m_oFormAddEditParts = new FormAddEditParts(new FormAddEditPartsParameters { 
                Mode = "Add", 
                PkBrandID = this.PkBrandID, 
                HasCalnoVioConnection = m_bHasCalnoVioConnection
            });

            m_oFormAddEditParts.SearchPartNamesButtonClick += formAdd_SearchPartNamesButtonClick;

            if (m_oFormAddEditParts.ShowDialog(this) == DialogResult.OK)
            {
                MultilevelBomPart newPart = m_oFormAddEditParts.newPart;
                AddPartToSelectedAssembly(newPart);
            }

            m_oFormAddEditParts = null;
        }

        /// <summary>
        /// Appends the part to the targeted assembly and builds its row the same way the selection
        /// refresh does, looking the code up first when connected, then refreshes the XML.
        /// Structural targets are ignored, and only the special-order color is applied here.
        /// </summary>
        void AddPartToSelectedAssembly(MultilevelBomPart newPart)
        {
            BomNodeStruct nodeData = (BomNodeStruct)m_SelNode.Tag;
            if (nodeData.NodeType == BomNodeType.Assembly)
            {
                ((ArrayList)nodeData.Bom.Parts).Add(newPart);
                ListViewItem newLvi = null;
                if (m_bHasCalnoVioConnection)
                {
                    // The whole BOM is passed so that the new part's code, already in Bom.Parts,
                    // is looked up if it is not cached. The row is rebuilt on each retry attempt.
                    m_Retry.ExecuteWithRetry((conn) =>
                    {
                        FillItemMasterInfo(nodeData.Bom, conn);
                        ItemMaster m_oItemMaster = new ItemMaster();
                        if (m_oItemMasters.ContainsKey(newPart.ID))
                            this.m_oItemMasters.TryGetValue(newPart.ID, out m_oItemMaster);
                        if (m_oItemMaster != null)
                        {
                            newLvi = new ListViewItem(new string[]{newPart.ID, 
                                                                    newPart.Value.ToString(),
                                                                    m_oItemMaster.UOM,
                                                                    newPart.Description,
                                                                    m_oItemMaster.Description,
                                                                    GetPartWarehouseDisplayString(newPart.WarehouseLocation)});
                        }
                        else
                        {
                            newLvi = new ListViewItem(new string[]{newPart.ID, 
                                                                    newPart.Value.ToString(),
                                                                    string.Empty,
                                                                    newPart.Description,
                                                                    string.Empty,
                                                                    GetPartWarehouseDisplayString(newPart.WarehouseLocation)});
                        }
                    });
                }
                else
                {
                    newLvi = new ListViewItem(new string[]{newPart.ID, 
                                                            newPart.Value.ToString(),
                                                            newPart.Description,
                                                            GetPartWarehouseDisplayString(newPart.WarehouseLocation)});
                }
                newLvi.Tag = newPart;

                if (newPart.SpecialOrder) newLvi.BackColor = Color.DodgerBlue;

                listViewParts.BeginUpdate();
                listViewParts.Items.Add(newLvi);
                listViewParts.EndUpdate();
                newXML = BOMHelper.CreateNewXML(m_oWrappers, m_sRootNodeName);
            }
        }

        private void miEditParts_Click(object sender, EventArgs e)
        {
            if (listViewParts.SelectedItems.Count != 0)
            {
                BomNodeStruct nodeData = (BomNodeStruct)m_SelNode.Tag;
                // The row index equals the part's index in Bom.Parts.
                MultilevelBomPart oExistingPart = nodeData.Bom.Parts[listViewParts.SelectedItems[0].Index];

                m_oFormAddEditParts = new FormAddEditParts(new FormAddEditPartsParameters { 
                    Mode = "Edit", 
                    Part = oExistingPart, 
                    PkBrandID = this.PkBrandID, 
                    HasCalnoVioConnection = m_bHasCalnoVioConnection
                });

                m_oFormAddEditParts.SearchPartNamesButtonClick += formAdd_SearchPartNamesButtonClick;

                if (m_oFormAddEditParts.ShowDialog(this) == DialogResult.OK)
                {
                    if (nodeData.NodeType == BomNodeType.Assembly)
                    {
                        // Only these fields are copied onto the existing part, which keeps its
                        // instructions and any other state.
                        oExistingPart.ID = m_oFormAddEditParts.newPart.ID;
                        oExistingPart.Value = m_oFormAddEditParts.newPart.Value;
                        oExistingPart.Description = m_oFormAddEditParts.newPart.Description;
                        oExistingPart.WarehouseLocation = m_oFormAddEditParts.newPart.WarehouseLocation;
                        oExistingPart.SpecialOrder = m_oFormAddEditParts.newPart.SpecialOrder;
                        oExistingPart.Purchased = m_oFormAddEditParts.newPart.Purchased;
                        oExistingPart.Machine = m_oFormAddEditParts.newPart.Machine;
                        ListViewItem newLvi = null;
                        if (m_bHasCalnoVioConnection)
                        {
                            m_Retry.ExecuteWithRetry((conn) =>
                            {
                                FillItemMasterInfo(nodeData.Bom, conn);
                                ItemMaster m_oItemMaster = new ItemMaster();
                                if (m_oItemMasters.ContainsKey(m_oFormAddEditParts.newPart.ID))
                                    this.m_oItemMasters.TryGetValue(m_oFormAddEditParts.newPart.ID, out m_oItemMaster);
                                if (m_oItemMaster != null)
                                {
                                    // In this rebuilt row the warehouse cell holds the raw
                                    // location code, not the branch-name form produced by
                                    // GetPartWarehouseDisplayString.
                                    newLvi = new ListViewItem(new string[]{m_oFormAddEditParts.newPart.ID, 
                                                        m_oFormAddEditParts.newPart.Value.ToString(),
                                                        m_oItemMaster.UOM,
                                                        m_oFormAddEditParts.newPart.Description,
                                                        m_oItemMaster.Description,
                                                        m_oFormAddEditParts.newPart.WarehouseLocation});
                                }
                                else
                                {
                                    newLvi = new ListViewItem(new string[]{m_oFormAddEditParts.newPart.ID, 
                                                        m_oFormAddEditParts.newPart.Value.ToString(),
                                                        string.Empty,
                                                        m_oFormAddEditParts.newPart.Description,
                                                        string.Empty,
                                                        m_oFormAddEditParts.newPart.WarehouseLocation});
                                }
                            });
                        }
                        else
                        {
                            newLvi = new ListViewItem(new string[]{m_oFormAddEditParts.newPart.ID, 
                                                        m_oFormAddEditParts.newPart.Value.ToString(),
                                                        m_oFormAddEditParts.newPart.Description,
                                                        m_oFormAddEditParts.newPart.WarehouseLocation});
                        }
                        // The row tag stays the existing part object, which the part-instruction
                        // handlers read.
                        newLvi.Tag = oExistingPart;

                        if (m_oFormAddEditParts.newPart.SpecialOrder) newLvi.BackColor = Color.DodgerBlue;

                        listViewParts.BeginUpdate();
                        listViewParts.Items[listViewParts.SelectedItems[0].Index] = newLvi;
                        listViewParts.EndUpdate();
                        newXML = BOMHelper.CreateNewXML(m_oWrappers, m_sRootNodeName);
                    }
                }

                m_oFormAddEditParts = null;
            }
        }

        /// <summary>
        /// Bridges a search request from the open parts dialog to the host. It raises
        /// SearchPartNamesButtonClick; if the host left a non-empty result, it passes that to the
        /// dialog and clears it so it is not reused.
        /// </summary>
        private void formAdd_SearchPartNamesButtonClick(object sender, EventArgs e)
        {
            if (this.SearchPartNamesButtonClick != null && m_oFormAddEditParts != null)
            {
                this.SearchPartNamesButtonClick(sender, e);
                if (!string.IsNullOrEmpty(this.SearchPartNamesResult))
                {
                    m_oFormAddEditParts.SearchPartNamesResult = this.SearchPartNamesResult;
                    this.SearchPartNamesResult = string.Empty;
                }
            }
        }

        private void miDeleteParts_Click(object sender, EventArgs e)
        {
            if (listViewParts.SelectedItems.Count != 0)
            {
                if (UserGivesPermissionToDelete("Part"))
                {
                    // The part and its row are removed at the same index, keeping Bom.Parts and
                    // the list aligned.
                    BomNodeStruct nodeData = (BomNodeStruct)m_SelNode.Tag;
                    ((ArrayList)nodeData.Bom.Parts).RemoveAt(listViewParts.SelectedItems[0].Index);
                    listViewParts.BeginUpdate();
                    listViewParts.Items[listViewParts.SelectedItems[0].Index].Remove();
                    listViewParts.EndUpdate();
                    newXML = BOMHelper.CreateNewXML(m_oWrappers, m_sRootNodeName);
                }
            }
        }

        /// <summary>
        /// Requires a selected part. The new instruction goes onto that part, reached through the
        /// row's tag, and into the list together with its parallel full-text entry.
        /// </summary>
        private void miAddPartInstructions_Click(object sender, EventArgs e)
        {
            if (listViewParts.SelectedItems.Count != 0)
            {
                FormAddEditInstruction formaddinstruction = new FormAddEditInstruction(new FormAddEditInstructionParameters { 
                    Mode = FormAddEditInstructionMode.AddPartInstruction, 
                    PkBrandID = this.PkBrandID 
                });
                if (formaddinstruction.ShowDialog(this) == DialogResult.OK)
                {
                    ((ArrayList)((MultilevelBomPart)listViewParts.SelectedItems[0].Tag).Instructions).Add(formaddinstruction.newInstructions);
                    listViewPartInstructions.BeginUpdate();
                    AddNewPartInstruction(formaddinstruction.newInstructions);
                    listViewPartInstructions.EndUpdate();
                    newXML = BOMHelper.CreateNewXML(m_oWrappers, m_sRootNodeName);
                }
            }
        }

        private void miEditPartInstructions_Click(object sender, EventArgs e)
        {
            // Both a part and one of its instructions must be selected; the instruction row's
            // index is its index in the part's Instructions.
            if (listViewParts.SelectedItems.Count != 0 && listViewPartInstructions.SelectedItems.Count != 0)
            {
                MultilevelBomInstruction oExistingInstruction = ((MultilevelBomPart)listViewParts.SelectedItems[0].Tag).Instructions[listViewPartInstructions.SelectedItems[0].Index];

                FormAddEditInstruction formeditinstruction = new FormAddEditInstruction(new FormAddEditInstructionParameters { 
                    Mode = FormAddEditInstructionMode.EditPartInstruction, 
                    Instruction = oExistingInstruction, 
                    PkBrandID = this.PkBrandID 
                });
                if (formeditinstruction.ShowDialog(this) == DialogResult.OK)
                {
                    oExistingInstruction.Name = formeditinstruction.newInstructions.Name;
                    oExistingInstruction.Value = formeditinstruction.newInstructions.Value;
                    oExistingInstruction.InstructionType = formeditinstruction.newInstructions.InstructionType;
                    listViewPartInstructions.BeginUpdate();

                    this.UpdatePartInstruction(listViewPartInstructions.SelectedItems[0].Index, formeditinstruction.newInstructions);

                    listViewPartInstructions.EndUpdate();

                    newXML = BOMHelper.CreateNewXML(m_oWrappers, m_sRootNodeName);
                }
            }
        }

        private void miDeletePartInstructions_Click(object sender, EventArgs e)
        {
            // CheckPartInstructionPopup hides this item unless a part is selected, which the
            // lookup through listViewParts.SelectedItems[0] below depends on.
            if (listViewPartInstructions.SelectedItems.Count != 0)
            {
                if (UserGivesPermissionToDelete("Part Instruction"))
                {
                    ((ArrayList)((MultilevelBomPart)listViewParts.SelectedItems[0].Tag).Instructions).RemoveAt(listViewPartInstructions.SelectedItems[0].Index);
                    listViewPartInstructions.BeginUpdate();
                    // The parallel full-text entry is removed before the row, both at the same
                    // index.
                    this.m_oFullPartInstructionData.RemoveAt(listViewPartInstructions.SelectedItems[0].Index);
                    listViewPartInstructions.Items[listViewPartInstructions.SelectedItems[0].Index].Remove();
                    listViewPartInstructions.EndUpdate();
                    newXML = BOMHelper.CreateNewXML(m_oWrappers, m_sRootNodeName);
                }
            }
        }

        //Adding routing:
        private void miAddRoutings_Click(object sender, EventArgs e)
        {
            // The dialog receives the IDs already on the routing, and the workstation it returns
            // is appended to the end.
            FormAddEditRouting formaddrouting = new FormAddEditRouting("Add", unAvailableWorkstation, m_sSchedulerConnString);
            if (formaddrouting.ShowDialog(this) == DialogResult.OK)
            {
                BomNodeStruct nodeData = (BomNodeStruct)m_SelNode.Tag;

                nodeData.Bom.Routing.Add(formaddrouting.newWorkstation);
                // Any routing change resets RouteCode to "Undefined"; edit and delete do the same.
                nodeData.Bom.RouteCode = "Undefined";

                this.listViewRouting.BeginUpdate();
                this.listViewRouting.Items.Clear();
                int seq;

                for (int i = 0; i < nodeData.Bom.Routing.Count; i++)
                {
                    seq = i + 1;
                    var workstation = (Workstation)nodeData.Bom.Routing[i];
                    // Null entries and IDs below 0 get no row, although the sequence number still
                    // counts them.
                    if (workstation != null && workstation.ID > -1)
                    {
                        this.listViewRouting.Items.Add(new ListViewItem(new string[] { seq.ToString(), workstation.ID.ToString(), 
                                                                                    workstation.Name, workstation.CapacityUsed.ToString(),
                                                                                    workstation.Warehouse, workstation.Resource }));
                    }
                }

                this.listViewRouting.EndUpdate();
                GetUnAvailableWorkstation();
                newXML = BOMHelper.CreateNewXML(m_oWrappers, m_sRootNodeName);
            }
        }

        private void miEditRoutings_Click(object sender, EventArgs e)
        {
            if (listViewRouting.SelectedItems.Count != 0)
            {
                BomNodeStruct nodeData = (BomNodeStruct)m_SelNode.Tag;
                // The dialog's isContinue flag, set while it is constructed, decides whether it is
                // shown at all.
                FormAddEditRouting formeditrouting = new FormAddEditRouting("Edit", unAvailableWorkstation, (Workstation)nodeData.Bom.Routing[listViewRouting.SelectedItems[0].Index], m_sSchedulerConnString);
                if (formeditrouting.isContinue && formeditrouting.ShowDialog(this) == DialogResult.OK)
                {
                    // Choosing the same workstation again changes nothing. Otherwise the existing
                    // Workstation object is updated field by field rather than replaced.
                    if (formeditrouting.oldWorkstation.ID != formeditrouting.newWorkstation.ID)
                    {
                        Workstation workstation = (Workstation)nodeData.Bom.Routing[listViewRouting.SelectedItems[0].Index];
                        nodeData.Bom.RouteCode = "Undefined";

                        workstation.ID = formeditrouting.newWorkstation.ID;
                        workstation.Name = formeditrouting.newWorkstation.Name;
                        workstation.CapacityUsed = formeditrouting.newWorkstation.CapacityUsed;
                        workstation.Description = formeditrouting.newWorkstation.Description;
                        workstation.UseAssemblyCount = formeditrouting.newWorkstation.UseAssemblyCount;
                        workstation.Dept = formeditrouting.newWorkstation.Dept;
                        workstation.Center = formeditrouting.newWorkstation.Center;
                        workstation.Machine = formeditrouting.newWorkstation.Machine;

                        this.listViewRouting.BeginUpdate();
                        this.listViewRouting.Items.Clear();
                        int seq;
                        for (int i = 0; i < nodeData.Bom.Routing.Count; i++)
                        {
                            seq = i + 1;
                            workstation = (Workstation)nodeData.Bom.Routing[i];
                            this.listViewRouting.Items.Add(new ListViewItem(new string[] { seq.ToString(), workstation.ID.ToString(), 
                                                                                    workstation.Name, workstation.CapacityUsed.ToString(),
                                                                                    workstation.Warehouse, workstation.Resource }));
                        }
                        this.listViewRouting.EndUpdate();
                        GetUnAvailableWorkstation();
                        newXML = BOMHelper.CreateNewXML(m_oWrappers, m_sRootNodeName);
                    }
                }
            }
        }

        private void miDeleteRoutings_Click(object sender, EventArgs e)
        {
            if (listViewRouting.SelectedItems.Count != 0)
            {
                if (UserGivesPermissionToDelete("Routing"))
                {
                    BomNodeStruct nodeData = (BomNodeStruct)m_SelNode.Tag;
                    Workstation workstation = (Workstation)nodeData.Bom.Routing[listViewRouting.SelectedItems[0].Index];
                    // A second, routing-specific confirmation naming the workstation follows the
                    // generic prompt, and both must be answered Yes.
                    if (ZALDETIABox.Show(string.Format(Strings.ConfirmDeleteFromRouting, workstation.Name), Strings.DeleteWorkcenter, MessageBoxButtons.YesNo) == DialogResult.Yes)
                    {
                        nodeData.Bom.Routing.RemoveAt(listViewRouting.SelectedItems[0].Index);
                        nodeData.Bom.RouteCode = "Undefined";
                        this.listViewRouting.BeginUpdate();
                        this.listViewRouting.Items.Clear();
                        int seq;
                        for (int i = 0; i < nodeData.Bom.Routing.Count; i++)
                        {
                            seq = i + 1;
                            workstation = (Workstation)nodeData.Bom.Routing[i];
                            this.listViewRouting.Items.Add(new ListViewItem(new string[] { seq.ToString(), workstation.ID.ToString(), 
                                                                                    workstation.Name, workstation.CapacityUsed.ToString(),
                                                                                    workstation.Warehouse, workstation.Resource }));
                        }
                        this.listViewRouting.EndUpdate();
                        newXML = BOMHelper.CreateNewXML(m_oWrappers, m_sRootNodeName);
                        GetUnAvailableWorkstation();
                    }
                }
            }
        }

        /// <summary>
        /// Runs just before the tree menu opens. It makes the clicked node the selection, then
        /// shows history items only where the node carries a BOM or a history, enabling each only
        /// when that history has entries. In editable mode it then sets items by position: 0 Add, 1
        /// Edit, 2 Delete, 3 Copy, 4 Paste, as indexed in the designer.
        /// </summary>
        private void CheckPopUp(object sender, System.EventArgs e)
        {
            if (m_SelNode != null)
                treeViewAssemblies.SelectedNode = m_SelNode;
            else m_SelNode = treeViewAssemblies.SelectedNode;

            miAssemblyInstructionHistory.Visible = false;
            miAssemblyPartHistory.Visible = false;
            miAssemblyViewHistoryLog.Visible = false;
            miAssemblyViewAllHistory.Visible = false;
            if ((m_SelNode != null) && m_SelNode.Tag is BomNodeStruct)
            {
                var node = (BomNodeStruct)m_SelNode.Tag;

                // For assembly nodes History is the BOM itself, so both flags are true together;
                // for structural nodes only the history flag can be true.
                var has_bom = node.Bom != null;
                var has_history = node.History != null;

                this.miAssemblyInstructionHistory.Visible = has_bom;
                this.miAssemblyInstructionHistory.Enabled = has_bom && node.Bom.Instructions.ScriptHistory.Count > 0;

                this.miAssemblyPartHistory.Visible = has_bom;
                this.miAssemblyPartHistory.Enabled = has_bom && node.Bom.Parts.ScriptHistory.Count > 0;

                this.miAssemblyViewHistoryLog.Visible = has_bom | has_history;
                this.miAssemblyViewHistoryLog.Enabled = (has_bom | has_history) && node.History.ScriptHistory.Count > 0;

                this.miAssemblyViewAllHistory.Visible = has_bom | has_history;
            }

            // Items 0 to 4 are set per node type, and item 0's text switches between adding a
            // window and adding an assembly.
            if (this.b_isEditable)
            {
                // Root and group nodes get none of the edit items; only history items may remain.
                if (m_SelNode.Parent == null || m_SelNode.Parent.Text.ToLower() == "lineitemmaster(s)")
                {
                    MenuTreeview.MenuItems[0].Visible = false;
                    MenuTreeview.MenuItems[1].Visible = false;
                    MenuTreeview.MenuItems[2].Visible = false;
                    MenuTreeview.MenuItems[3].Visible = false;
                    MenuTreeview.MenuItems[4].Visible = false;
                }
                else if (m_SelNode.Text.ToLower() == "windows")
                {
                    MenuTreeview.MenuItems[0].Text = Strings.AddWindow;
                    MenuTreeview.MenuItems[0].Visible = true;
                    MenuTreeview.MenuItems[1].Visible = false;
                    MenuTreeview.MenuItems[2].Visible = false;
                    MenuTreeview.MenuItems[3].Visible = false;
                    MenuTreeview.MenuItems[4].Visible = false;
                }
                else if (m_SelNode.Text.Length > 7 && m_SelNode.Text.Substring(0, 7).ToLower() == "window ")
                {
                    MenuTreeview.MenuItems[0].Text = string.Format(Strings.AddAssemblyTo, m_SelNode.Text);
                    MenuTreeview.MenuItems[0].Visible = true;
                    MenuTreeview.MenuItems[1].Visible = false;
                    MenuTreeview.MenuItems[2].Visible = true;
                    MenuTreeview.MenuItems[2].Text = string.Format(Strings.DeleteNode, m_SelNode.Text);
                    MenuTreeview.MenuItems[3].Visible = false;
                    MenuTreeview.MenuItems[4].Visible = true;
                }
                else if (m_SelNode.Text.ToLower() == "common")
                {
                    MenuTreeview.MenuItems[0].Text = Strings.AddAssemblyTreeOption;
                    MenuTreeview.MenuItems[0].Visible = true;
                    MenuTreeview.MenuItems[1].Visible = false;
                    MenuTreeview.MenuItems[2].Visible = false;
                    MenuTreeview.MenuItems[3].Visible = false;
                    MenuTreeview.MenuItems[4].Visible = true;
                }
                else
                {
                    MenuTreeview.MenuItems[0].Text = Strings.AddAssemblyTreeOption;
                    MenuTreeview.MenuItems[1].Text = Strings.EditAssemblyTreeOption;
                    MenuTreeview.MenuItems[2].Text = Strings.DeleteAssemblyTreeOption;
                    MenuTreeview.MenuItems[0].Visible = true;
                    MenuTreeview.MenuItems[1].Visible = true;
                    MenuTreeview.MenuItems[2].Visible = true;
                    MenuTreeview.MenuItems[3].Visible = true;
                    MenuTreeview.MenuItems[4].Visible = true;
                }
            }
        }

        /// <summary>
        /// In editable mode Add is always offered, while edit and delete appear only when an
        /// instruction row is selected.
        /// </summary>
        private void CheckInstructionPopup(object sender, System.EventArgs e)
        {
            if (this.b_isEditable)
            {
                if (this.listViewInstructions.SelectedItems.Count > 0)
                {
                    MenuInstructions.MenuItems[0].Visible = true;
                    MenuInstructions.MenuItems[1].Visible = true;
                    MenuInstructions.MenuItems[2].Visible = true;
                }
                else
                {
                    MenuInstructions.MenuItems[0].Visible = true;
                    MenuInstructions.MenuItems[1].Visible = false;
                    MenuInstructions.MenuItems[2].Visible = false;
                }
            }
        }

        /// <summary>
        /// The part history item appears only when the selected part's instructions have history.
        /// In editable mode items 0 Add, 1 Edit, 2 Copy and 4 Delete follow the selection, while
        /// item 3 Paste keeps the Enabled state set by RefreshPasteMenuOptions.
        /// </summary>
        private void CheckPartPopup(object sender, System.EventArgs e)
        {
            this.miPartsViewHistory.Visible = false;
            if (listViewParts.SelectedItems.Count > 0)
            {
                var part = listViewParts.SelectedItems[0].Tag as MultilevelBomPart;
                if (part != null && part.Instructions.ScriptHistory.Count > 0)
                {
                    this.miPartsViewHistory.Visible = true;
                }
            }

            if (b_isEditable)
            {
                if (listViewParts.SelectedItems.Count > 0)
                {
                    MenuParts.MenuItems[0].Visible = true;
                    MenuParts.MenuItems[1].Visible = true;
                    MenuParts.MenuItems[2].Visible = true;
                    MenuParts.MenuItems[4].Visible = true;
                }
                else
                {
                    MenuParts.MenuItems[0].Visible = true;
                    MenuParts.MenuItems[1].Visible = false;
                    MenuParts.MenuItems[2].Visible = false;
                    MenuParts.MenuItems[4].Visible = false;
                }
            }
        }

        /// <summary>
        /// With no part selected every item is hidden, since a part instruction needs a part to
        /// belong to.
        /// </summary>
        private void CheckPartInstructionPopup(object sender, System.EventArgs e)
        {
            if (b_isEditable)
            {
                if (listViewParts.SelectedItems.Count > 0)
                {
                    if (listViewPartInstructions.SelectedItems.Count > 0)
                    {
                        MenuPartInstructions.MenuItems[0].Visible = true;
                        MenuPartInstructions.MenuItems[1].Visible = true;
                        MenuPartInstructions.MenuItems[2].Visible = true;
                    }
                    else
                    {
                        MenuPartInstructions.MenuItems[0].Visible = true;
                        MenuPartInstructions.MenuItems[1].Visible = false;
                        MenuPartInstructions.MenuItems[2].Visible = false;
                    }
                }
                else
                {
                    MenuPartInstructions.MenuItems[0].Visible = false;
                    MenuPartInstructions.MenuItems[1].Visible = false;
                    MenuPartInstructions.MenuItems[2].Visible = false;
                }
            }
        }

        /// <summary>
        /// Add is always offered; edit and delete appear only when a routing row is selected.
        /// </summary>
        private void CheckRoutingPopup(object sender, System.EventArgs e)
        {
            if (b_isEditable)
            {
                if (listViewRouting.SelectedItems.Count > 0)
                {
                    MenuRoutings.MenuItems[0].Visible = true;
                    MenuRoutings.MenuItems[1].Visible = true;
                    MenuRoutings.MenuItems[2].Visible = true;
                }
                else
                {
                    MenuRoutings.MenuItems[0].Visible = true;
                    MenuRoutings.MenuItems[1].Visible = false;
                    MenuRoutings.MenuItems[2].Visible = false;
                }
            }
        }

        /// <summary>
        /// Records the node under the cursor for every mouse button, so a right-click retargets
        /// commands to that node even when the click does not change the selection.
        /// </summary>
        private void treeViewAssemblies_MouseDown(object sender, MouseEventArgs e)
        {
            m_SelNode = treeViewAssemblies.GetNodeAt(e.X, e.Y);
        }

        /// <summary>
        /// Shows the node's own script history; the handler below shows GetMergedScriptHistory
        /// instead. Both read SelectedNode, which CheckPopUp has already synced with m_SelNode.
        /// </summary>
        private void miViewHistoryLog_Click(object sender, System.EventArgs e)
        {
            if ((treeViewAssemblies.SelectedNode != null) && treeViewAssemblies.SelectedNode.Tag is BomNodeStruct)
            {
                var node = (BomNodeStruct)treeViewAssemblies.SelectedNode.Tag;
                if (node.History != null)
                {
                    var viewer = new PkScriptHistoryViewer(this.ParentForm.Icon);
                    viewer.Initialize(node.History.ScriptHistory);
                    viewer.ShowDialog(this.ParentForm);
                }
            }
        }

        private void miViewAllHistory_Click(object sender, System.EventArgs e)
        {
            if ((treeViewAssemblies.SelectedNode != null) && treeViewAssemblies.SelectedNode.Tag is BomNodeStruct)
            {
                var node = (BomNodeStruct)treeViewAssemblies.SelectedNode.Tag;

                if (node.History != null)
                {
                    var viewer = new PkScriptHistoryViewer(this.ParentForm.Icon);
                    viewer.Initialize(node.History.GetMergedScriptHistory());
                    viewer.ShowDialog(this.ParentForm);
                }
            }
        }

        /// <summary>
        /// For a part, history means the history of its instruction list.
        /// </summary>
        private void miPartsViewHistory_Click(object sender, System.EventArgs e)
        {
            if (listViewParts.SelectedItems.Count > 0)
            {
                var part = listViewParts.SelectedItems[0].Tag as MultilevelBomPart;
                if (part != null)
                {
                    var viewer = new PkScriptHistoryViewer(this.ParentForm.Icon);
                    viewer.Initialize(part.Instructions.ScriptHistory);
                    viewer.ShowDialog(this.ParentForm);
                }
            }
        }

        private void miAssemblyInstructionHistory_Click(object sender, System.EventArgs e)
        {
            if ((treeViewAssemblies.SelectedNode != null) && treeViewAssemblies.SelectedNode.Tag is BomNodeStruct)
            {
                var node = (BomNodeStruct)treeViewAssemblies.SelectedNode.Tag;
                if (node.Bom != null)
                {
                    var viewer = new PkScriptHistoryViewer(this.ParentForm.Icon);
                    viewer.Initialize(node.Bom.Instructions.ScriptHistory);
                    viewer.ShowDialog(this.ParentForm);
                }
            }
        }

        private void miAssemblyPartHistory_Click(object sender, System.EventArgs e)
        {
            if ((treeViewAssemblies.SelectedNode != null) && treeViewAssemblies.SelectedNode.Tag is BomNodeStruct)
            {
                var node = (BomNodeStruct)treeViewAssemblies.SelectedNode.Tag;
                if (node.Bom != null)
                {
                    var viewer = new PkScriptHistoryViewer(this.ParentForm.Icon);
                    viewer.Initialize(node.Bom.Parts.ScriptHistory);
                    viewer.ShowDialog(this.ParentForm);
                }
            }
        }

        /// <summary>
        /// Presents a set of histories as one IPkScriptHistory for structural nodes. Adding a
        /// wrapper flattens it into its common list plus each window list that implements the
        /// interface. Reading ScriptHistory concatenates the children's entries in insertion order,
        /// and the merged variant does the same with each child's merged history. Setting the
        /// history or adding an entry throws.
        /// </summary>
        private class CompositeHistory : List<IPkScriptHistory>, IPkScriptHistory
        {
            public CompositeHistory() { }

            public CompositeHistory(List<MultilevelBomList> assemblies)
                : this()
            {
                foreach (var m in assemblies)
                {
                    var h = m as IPkScriptHistory;
                    if (m != null)
                    {
                        this.Add(h);
                    }
                }

            }

            /// <summary>
            /// Each wrapper goes through the Add(MultilevelBomWrapper) overload, which is more
            /// specific than the list's own Add, so wrappers are flattened rather than stored
            /// whole.
            /// </summary>
            public CompositeHistory(List<MultilevelBomWrapper> wrappers)
                : this()
            {
                foreach (var w in wrappers)
                {
                    this.Add(w);
                }
            }

            public CompositeHistory(MultilevelBomWrapper wrapper)
                : this()
            {
                this.Add(wrapper);
            }

            public void Add(MultilevelBomWrapper wrap)
            {
                this.Add(wrap.CommonAssemblies);
                foreach (var ass in wrap.WindowAssemblies)
                {
                    var h = ass as IPkScriptHistory;
                    if (h != null)
                    {
                        this.Add(h);
                    }
                }
            }

            #region IPkScriptHistory Members

            public PkScriptHistoryList ScriptHistory
            {
                get
                {
                    // A new list is built on every read, so callers get a snapshot; for children A
                    // then B, A's entries come first.
                    var lst = new PkScriptHistoryList();
                    foreach (var h in this)
                    {
                        lst.AddRange(h.ScriptHistory);
                    }
                    return lst;
                }
                set { throw new NotImplementedException("Cannot set ScriptHistory on composite class"); }
            }

            public PkScriptHistoryList GetMergedScriptHistory()
            {
                var lst = new PkScriptHistoryList();
                foreach (var h in this)
                {
                    lst.AddRange(h.GetMergedScriptHistory());
                }
                return lst;
            }

            public void AddHistoryEntry(IPkScriptHistoryEntry entry)
            {
                throw new NotImplementedException("Cannot add ScriptHistoryEntry to composite class");
            }

            #endregion
        }
        #region Private Fields

        /// <summary>
        /// Starts true; Initialize(parameters) recomputes it from the connection string, the
        /// internal-user flag and the environment check.
        /// </summary>
        private bool m_bHasCalnoVioConnection = true;
        private string m_sRootNodeName;
        private bool m_bInternalUser;
        private Dictionary<string, ItemMaster> m_oItemMasters;
        /// <summary>
        /// Serialized text of the last copied part. It is kept privately rather than on the
        /// clipboard, which is used for assemblies.
        /// </summary>
        private string m_sCopyBuffer;
        /// <summary>
        /// Map from upper-cased branch code to branch name.
        /// </summary>
        private Dictionary<string, string> m_dLocationCodesToNames;
        /// <summary>
        /// Untrimmed name, value and type (keys 0 to 2) for each part-instruction row, kept at the
        /// row's index.
        /// </summary>
        private List<Dictionary<Int32, string>> m_oFullPartInstructionData;

        #endregion

        /// <summary>
        /// If collapsing leaves a different node selected, the detail panes are refreshed for that
        /// node.
        /// </summary>
        private void tsbtnCollapseAllAssemblies_Click(object sender, System.EventArgs e)
        {
            var oldSelection = this.treeViewAssemblies.SelectedNode;

            this.treeViewAssemblies.CollapseAll();

            if (oldSelection != null && this.treeViewAssemblies.SelectedNode != null
                && oldSelection != this.treeViewAssemblies.SelectedNode)
            {
                this.UpdateBOMInfoForSelectedTreeNode(this.treeViewAssemblies.SelectedNode);
            }
        }

        private void tsbtnExpandAllAssemblies_Click(object sender, System.EventArgs e)
        {
            var oldSelection = this.treeViewAssemblies.SelectedNode;
            
            this.treeViewAssemblies.ExpandAll();
            
            if (oldSelection != null && this.treeViewAssemblies.SelectedNode != null 
                && oldSelection != this.treeViewAssemblies.SelectedNode)
            {
                this.UpdateBOMInfoForSelectedTreeNode(this.treeViewAssemblies.SelectedNode);
            }
        }

        /// <summary>
        /// Classifies m_SelNode, not its argument, by text. The root, group nodes, Windows, Common
        /// and any node whose text starts with "window" count as non-assembly, and everything else
        /// as an assembly, so callers set m_SelNode first.
        /// </summary>
        private bool TreeNodeIsAssembly(TreeNode nodeToCheck)
        {
            if (m_SelNode.Parent == null ||
                    m_SelNode.Parent.Text == "LineItemMaster(s)" ||
                    m_SelNode.Text.ToLower() == "windows" ||
                    m_SelNode.Text.ToLower() == "common" ||
                    m_SelNode.Text.Substring(0, 6).ToLower() == "window")
            {
                //  this is not an assembly
                return false;
            }
            else return true;
        }

        private void ClearCopyBuffer()
        {
            m_sCopyBuffer = null;
        }

        /// <summary>
        /// Part paste depends on the private buffer, while assembly paste is enabled only when the
        /// current clipboard text parses as a MultilevelBom.
        /// </summary>
        private void RefreshPasteMenuOptions()
        {
            this.miPastePart.Enabled = !string.IsNullOrEmpty(this.m_sCopyBuffer);

            MultilevelBom oTestBom;
            this.miPasteAssembly.Enabled = ClipboardContainsAssembly(out oTestBom);
        }

        private void miCopyAssembly_Click(object sender, EventArgs e)
        {
            this.CopySelectedAssembly();
        }

        private void miPasteAssembly_Click(object sender, EventArgs e)
        {
            this.PasteAssembly();
        }

        /// <summary>
        /// At the root, clipboard text holding a full line set replaces m_oWrappers and rebuilds
        /// the tree. Elsewhere a clipboard assembly is appended to the targeted Common list, window
        /// slot or assembly, the same targets that miAdd uses. Any exception shows one generic
        /// error message.
        /// </summary>
        private void PasteAssembly()
        {
            try
            {
                if (m_SelNode != null)
                    treeViewAssemblies.SelectedNode = m_SelNode;
                else m_SelNode = treeViewAssemblies.SelectedNode;

                MultilevelBom oPastedBom;
                List<MultilevelBomWrapper> pastedWrappers;
                if (m_SelNode.Parent == null && m_SelNode.Text == "LineItemMaster(s)"
                    && MultilevelBomViewerControl.ClipboardContainsMultiLevelBom(out pastedWrappers))
                {
                    //update the line ids to be what they already are. This will preserve the bundle statuses...  This won't
                    //handle if the user pastes something more than what is already there, but we're just working on a copy,
                    //and if they save, things are handled ok anyway.
                    for (int j = 0; j < m_oWrappers.Count && j < pastedWrappers.Count; j++)
                    {
                        pastedWrappers[j].LineItemID = m_oWrappers[j].LineItemID;
                    }
                    //this will 'create' new ids for any additional lines...
                    for (int j = m_oWrappers.Count; j < pastedWrappers.Count; j++)
                    {
                        pastedWrappers[j].LineItemID = new Guid().ToString();
                    }

                    // Replacing the list and calling Initialize() rebuilds the tree and the XML;
                    // the item-master and branch lookups are not reloaded.
                    m_oWrappers = pastedWrappers;
                    Initialize();
                }
                else if (m_SelNode.Parent != null && MultilevelBomViewerControl.ClipboardContainsAssembly(out oPastedBom))
                {
                    if (m_SelNode.Text.ToLower() == "common" && ((BomNodeStruct)m_SelNode.Tag).NodeType == BomNodeType.NonAssembly)
                    {
                        int iLine = Int32.Parse(m_SelNode.Parent.Text.Substring(18, (m_SelNode.Parent.Text.Length - 18))) - 1;
                        ((ArrayList)m_oWrappers[iLine].CommonAssemblies).Add(oPastedBom);
                    }
                    else if (m_SelNode.Text.Length > 6 && m_SelNode.Text.Substring(0, 6).ToLower() == "window" && ((BomNodeStruct)m_SelNode.Tag).NodeType == BomNodeType.NonAssembly)
                    {
                        int iLine = Int32.Parse(m_SelNode.Parent.Parent.Text.Substring(18, (m_SelNode.Parent.Parent.Text.Length - 18))) - 1;
                        MultilevelBomList line = this.m_oWrappers[iLine].WindowAssemblies[Int32.Parse(m_SelNode.Text.Substring(7, (m_SelNode.Text.Length - 7))) - 1];
                        ((ArrayList)line).Add(oPastedBom);
                    }
                    else
                    {
                        BomNodeStruct nodeData = (BomNodeStruct)m_SelNode.Tag;
                        ((ArrayList)nodeData.Bom).Add(oPastedBom);
                    }

                    // The node is added after the model change for every target, as miAdd does.
                    AddAssemblyNode(m_SelNode, oPastedBom);

                    newXML = BOMHelper.CreateNewXML(m_oWrappers, m_sRootNodeName);
                }
            }
            catch 
            {
                MessageBox.Show("There was a problem while pasting the assembly.  Please try copying and pasting the assembly again.",
                    "Error Pasting Assembly");
            }
        }

        /// <summary>
        /// Stores the selected part's serialization in the private buffer, or leaves the buffer
        /// empty when no row is selected, then updates paste availability.
        /// </summary>
        private void miCopyPart_Click(object sender, EventArgs e)
        {
            this.ClearCopyBuffer();
            
            if (listViewParts.SelectedItems.Count != 0)
            {
                BomNodeStruct nodeData = (BomNodeStruct)m_SelNode.Tag;
                MultilevelBomPart oExistingPart = nodeData.Bom.Parts[listViewParts.SelectedItems[0].Index];

                m_sCopyBuffer = oExistingPart.GetSerialization();
            }

            this.RefreshPasteMenuOptions();
        }

        /// <summary>
        /// Rebuilds a part from the buffer, prefixes its ID (for example "A100" becomes "Copy of
        /// A100") and adds it through AddPartToSelectedAssembly. An empty buffer, or any exception
        /// such as a failed deserialization, shows the error message.
        /// </summary>
        private void miPastePart_Click(object sender, EventArgs e)
        {
            bool blError = false;

            try
            {
                if (!string.IsNullOrEmpty(m_sCopyBuffer))
                {
                    MultilevelBomPart part = new MultilevelBomPart();
                    part.LoadSerialization(this.m_sCopyBuffer);

                    part.ID = "Copy of " + part.ID;
                    
                    this.AddPartToSelectedAssembly(part);

                    newXML = BOMHelper.CreateNewXML(m_oWrappers, m_sRootNodeName);
                }
                else
                {
                    blError = true;
                }
            }
            catch
            {
                blError = true;
            }
            
            if (blError)
            {
                MessageBox.Show("There was a problem while pasting the part.  Please try copying and pasting the part again.",
                    "Error Pasting Part");
            }
        }

        /// <summary>
        /// Reads all branches through the retry wrapper. Rows with a null name or code are skipped,
        /// codes are upper-cased, and the first name seen for a code is kept.
        /// </summary>
        public Dictionary<string, string> GetLocationCodesAndNames()
        {
            return m_Retry.ExecuteWithRetry(conn =>
            {
                Dictionary<string, string> dLocations = new Dictionary<string, string>();
                using (SqlCommand command = new SqlCommand("SELECT Name, BranchCode FROM Branches", conn))
                {
                    command.CommandType = CommandType.Text;
                    command.CommandTimeout = 540; // 9 minutes

                    using (SqlDataReader oDataReader = command.ExecuteReader())
                    {
                        while (oDataReader.Read())
                        {
                            if (oDataReader["Name"] != DBNull.Value && oDataReader["BranchCode"] != DBNull.Value)
                            {
                                string sLocationCode = oDataReader["BranchCode"].ToString().ToUpper();
                                string sLocationName = oDataReader["Name"].ToString();

                                if (!dLocations.ContainsKey(sLocationCode))
                                {
                                    dLocations.Add(sLocationCode, sLocationName);
                                }
                            }
                        }
                    }
                }
                return dLocations;
            });
        }

        /// <summary>
        /// Turns a location code into "Name (code)" when the upper-cased code is a known branch;
        /// for example, "ab" with a map entry AB to North gives "North (ab)". Unknown codes are
        /// returned unchanged.
        /// </summary>
        private string GetPartWarehouseDisplayString(string locationCode)
        {
            string sLocationCodeUpper = locationCode.ToUpper();

            string sDisplayString;
            if (m_dLocationCodesToNames != null && m_dLocationCodesToNames.ContainsKey(sLocationCodeUpper))
            {
                sDisplayString = string.Format("{0} ({1})", m_dLocationCodesToNames[sLocationCodeUpper], locationCode);
            }
            else
            {
                sDisplayString = locationCode;
            }

            return sDisplayString;
        }

        private void tsbCopy_Click(object sender, EventArgs e)
        {
            this.CopySelectedAssembly();
        }

        /// <summary>
        /// An assembly node puts its BOM serialization on the clipboard, and the root puts the
        /// freshly regenerated full XML there, which PasteAssembly at the root reads back as a line
        /// set. Other nodes copy nothing.
        /// </summary>
        private void CopySelectedAssembly()
        {
            if (m_SelNode != null)
                treeViewAssemblies.SelectedNode = m_SelNode;
            else m_SelNode = treeViewAssemblies.SelectedNode;

            if (TreeNodeIsAssembly(m_SelNode))
            {
                BomNodeStruct nodeData = (BomNodeStruct)m_SelNode.Tag;
                MultilevelBom oExistingAssembly = nodeData.Bom;

                Clipboard.SetText(oExistingAssembly.GetSerialization());
            }
            else if (m_SelNode.Parent == null && m_SelNode.Text == "LineItemMaster(s)")
            {
                newXML = BOMHelper.CreateNewXML(m_oWrappers, m_sRootNodeName);

                Clipboard.SetText(newXML);
            }

            this.RefreshPasteMenuOptions();
        }

        private void tsbPaste_Click(object sender, EventArgs e)
        {
            this.PasteAssembly();
        }
        
        /// <summary>
        /// Returns true when the clipboard text deserializes as a MultilevelBom without throwing.
        /// Empty text or any exception returns false with a null result.
        /// </summary>
        private static bool ClipboardContainsAssembly(out MultilevelBom oAssembly)
        {
            bool blResult = false;
            oAssembly = null;

            try
            {
                string sClipboardText = Clipboard.GetText();
                if (!string.IsNullOrEmpty(sClipboardText))
                {
                    MultilevelBom oTestAssembly = new MultilevelBom();
                    oTestAssembly.LoadSerialization(sClipboardText);

                    oAssembly = oTestAssembly;
                    blResult = true;
                }
            }
            catch
            {
                return false;
            }

            return blResult;
        }
        
        /// <summary>
        /// Returns true only when the clipboard text parses into at least one line wrapper; any
        /// exception returns false.
        /// </summary>
        private static bool ClipboardContainsMultiLevelBom(out List<MultilevelBomWrapper> oWrappers)
        {
            bool blResult = false;
            oWrappers = null;

            try
            {
                string sClipboardText = Clipboard.GetText();
                if (!string.IsNullOrEmpty(sClipboardText))
                {
                    oWrappers = MultilevelBom.GetMultilevelBillOfMaterialsForLine(sClipboardText);
                    if (oWrappers.Count > 0)
                    {
                        blResult = true;
                    }
                }
            }
            catch
            {
                return false;
            }

            return blResult;
        }
    }
}
