/*
 * Shows a parts catalogue from IDataAccess in an ImageTree and loads it lazily: each non-part node
 * gets an empty placeholder child so it can be expanded, and the first BeforeExpand replaces that
 * placeholder with the real children. Initialize must run first, because it stores the data access
 * and configuration, builds the root level and only then sets m_bInitialized; after that, changes
 * to CustomPart, ShowNonStockItems or ShowImages rebuild the tree. Selecting a part or custom node
 * raises PartSelected or CustomPartSelected. SelectPart and OpenTreeTo take a root-to-leaf path
 * from the data layer and expand it level by level through NavigateTo.
 */
#region Using directives
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using ZALDETIA.PartsConfigurator.Data;
using System.ComponentModel;
using System.Collections.Generic;
using System.Windows.Forms;
using System;
#endregion

namespace ZALDETIA.PartsConfigurator.UI 
{
    public class PartsTreeControl : UserControl 
    {
        /// <summary>
        /// The product group list passed here is the one AddChildren copied onto the part from its
        /// parent folder, so it can be null when product group filtering is off.
        /// </summary>
        public delegate void PartSelectedHandler (int PartID, int AdditionalDatabaseID, bool isStockPart, List<string> AssociatedProductGroups);
        public delegate void CustomPartSelectedHandler (Part part);
        public event PartSelectedHandler PartSelected;
        public event CustomPartSelectedHandler CustomPartSelected;
        /// <summary>
        /// When this has a non-empty value, AddChildren asks for child parts scoped to this client
        /// and to ShowNonStockItems; null or Guid.Empty uses the unscoped query, which does not
        /// take ShowNonStockItems.
        /// </summary>
        public Guid? ClientID { get; set; }

        private Part m_oCustomPart;
        public Part CustomPart
        {
            get { return m_oCustomPart; }
            set
            {
                // The casts to object make this a reference comparison, so assigning the same
                // instance again does not rebuild the tree.
                if ((object)m_oCustomPart != (object)value)
                {
                    m_oCustomPart = value;
                    if (m_bInitialized)
                    {
                        // Passing true selects the custom part node after the rebuild; before
                        // Initialize the value is only stored, and Initialize's LoadTree shows it
                        // without selecting it.
                        LoadTree(true);
                    }
                }
            }
        }

        private bool m_bShowNonStockItems;
        public bool ShowNonStockItems
        {
            get { return m_bShowNonStockItems;  }
            set 
            {
                if (m_bShowNonStockItems != value)
                {
                    m_bShowNonStockItems = value;
                    if(m_bInitialized) 
                    {
                        LoadTree();
                    }
                }
            }
        }

        private bool m_bShowImages;
        public bool ShowImages 
        {
            get { return m_bShowImages; }
            set
            {
                // There is no equality check here, so every assignment rebuilds an initialized
                // tree, even with an unchanged value.
                m_bShowImages = value;
                if(value)
                {
                    treeView1.ImageList = TreeIconImageList;
                }
                else
                {
                    // With no ImageList, ImageTree.OnDrawNode returns early, so the dotted
                    // connector lines for folders are not drawn either.
                    treeView1.ImageList = null;
                }

                if (m_bInitialized)
                {
                    LoadTree();
                }
            }
        }

        public PartsTreeControl ()
        {
            InitializeComponent();
            // A null ClientID makes AddChildren use the unscoped child part query until a caller
            // sets it.
            this.ClientID = null;
            //Set false to not cause an image reload twice in load time.
            ShowImages = false;

            // AfterSelect raises the selection events and BeforeExpand triggers the lazy child
            // loading.
            treeView1.AfterSelect += new TreeViewEventHandler(treeView1_AfterSelect);
            treeView1.BeforeExpand += new TreeViewCancelEventHandler(treeView1_BeforeExpand);
            m_oProductGroupName = new List<string>();
        }

        public void Initialize (IDataAccess oDA, bool IsStockUnitMode, bool ShowPartsBrowser,
                                List<string> productGroupNames, PartsAppConfig appConfig,
                                AProgrammingPoints programmingPoints, clsQuotation quote, clsApplicationObject appObject) 
        {
            m_oDA = oDA;
            m_StockUnitMode = IsStockUnitMode;
            m_ShowPartsBrowser = ShowPartsBrowser;
            m_oProductGroupName = productGroupNames;
            m_AppConfig = appConfig;
            m_oProgrammingPoints = programmingPoints;
            m_oAppObject = appObject;
            m_oQuote = quote;
            // LoadTree runs before the flag is set because the property setters check
            // m_bInitialized before calling LoadTree, which needs m_oDA and m_AppConfig.
            this.LoadTree();
            m_bInitialized = true;
        }

        public void SelectPart(Part part) 
        {
            if ((object)part == null) 
                return;
            // The result is the chain of folder positions leading to the part, ordered from the
            // root down.
            List<ListTreeParent> results = m_oDA.GetPartTreePosition (part.PartID, part.AdditionalDatabaseID);
            if (results == null || results.Count == 0) 
                return;

            TreeNode parentNode = NavigateTo(results);
            if (parentNode != null)
            {
                // Only the direct children of the deepest folder reached are searched, and only
                // for part nodes; if the part is not there, nothing is selected and no error is
                // raised.
                parentNode = this.FindNodeByID(part.PartID, part.AdditionalDatabaseID, true, parentNode.Nodes);
                if (parentNode != null)
                {
                    this.treeView1.SelectedNode = parentNode;
                    return;
                }
            }
        }

        /// <summary>
        /// Finds a node within Nodes whose tag matches the TreeID and AdditionalDatabaseID and is (or is not) a part
        /// </summary>
        /// <param name="TreeID">ID of the tree entry or part</param>
        /// <param name="AdditionalDatabaseID">Additional database the entry belongs to</param>
        /// <param name="IsPart">True to look for a part node, false for a non-part node</param>
        /// <param name="Nodes">Nodes to search</param>
        /// <returns>The matching node, or null</returns>
        private TreeNode FindNodeByID(int TreeID, int AdditionalDatabaseID, bool IsPart, TreeNodeCollection Nodes)
        {
            // Only this collection is scanned, not its descendants, and the first match wins;
            // placeholder nodes have a null Tag and are skipped, and every other Tag is cast to
            // PartTreeNode.
            foreach (TreeNode child in Nodes)
            {
                if (child.Tag != null)
                {
                    PartTreeNode childNode = (PartTreeNode)child.Tag;
                    if (childNode.ID == TreeID &&
                        childNode.AdditionalDatabaseID == AdditionalDatabaseID)
                    {
                        // A folder and a part can share an ID, so the node type decides between
                        // them; for example, with folder 5 and part 5 among siblings, IsPart picks
                        // the part and !IsPart picks the folder.
                        if (IsPart && childNode.Type == PartTreeNodeType.Part)
                        {
                            return child;
                        }
                        else if (!IsPart && childNode.Type != PartTreeNodeType.Part)
                        {
                            return child;
                        }
                    }
                }
            }
            return null;
        }

        public void OpenTreeTo (string WindowTreeID, string WindowSetID)
        {
            List<ListTreeParent> results = m_oDA.GetMappedTreePosition(WindowTreeID, WindowSetID, 0, true);
            if (results == null || results.Count == 0) 
                return;

            // Unlike SelectPart, this stops at the deepest folder found and selects that folder
            // itself.
            TreeNode parentNode = NavigateTo(results);
            if (parentNode != null)
                this.treeView1.SelectedNode = parentNode;
        }

        private TreeNode NavigateTo(List<ListTreeParent> treeSequence)
        {
            TreeNode parentNode = null;
            TreeNodeCollection parentNodes = this.treeView1.Nodes;
            // A path entry that is not found is skipped and the next entry is searched in the same
            // collection; for the path A, B, C with B missing, A is expanded and C is then looked
            // for among A's children.
            foreach (ListTreeParent result in treeSequence)
            {
                TreeNode foundNode = this.FindNodeByID(result.TreeID, result.AdditionalDatabaseID, false, parentNodes);
                if (foundNode != null)
                {
                    foundNode.Expand();
                    // The direct call loads the children even if Expand did not run BeforeExpand;
                    // ChildrenLoaded keeps them from being loaded twice.
                    this.ExpandTreeNode(foundNode);
                    parentNode = foundNode;
                    parentNodes = foundNode.Nodes;
                }
            }
            return parentNode;
        }

        protected override void Dispose(bool disposing) 
        {
            if (disposing && (components != null)) 
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        public void LoadTree()
        {
            this.LoadTree(false);
        }

        private void LoadTree(bool setSelectionToCustomPart)
        {
            this.treeView1.BeginUpdate();
            // Every node is removed, so expansion state and lazily loaded children are lost and
            // the root entries are requested again from the data layer.
            treeView1.Nodes.Clear();
            if ((object)this.CustomPart != null)
            {
                // The custom parts folder goes first and has no Tag, so selecting it raises no
                // event and path lookups never match it.
                TreeNode customPartParent = treeView1.Nodes.Insert(0, Strings.CustomParts);
                // Count + 1 lies past the end of the image list, for example 3 with two images,
                // which ImageTree.OnDrawNode treats as its cue to draw dotted connector lines
                // instead of an icon.
                customPartParent.ImageIndex = this.TreeIconImageList.Images.Count + 1;//Parent Folder image.
                customPartParent.SelectedImageIndex = customPartParent.ImageIndex;//Parent Open Folder image.
                // This child gets no placeholder node, so the custom part shows as a leaf.
                customPartParent.Nodes.Add(CustomPart2TreeNode(this.CustomPart));
                customPartParent.Expand();
                if (setSelectionToCustomPart)
                {
                    this.treeView1.SelectedNode = customPartParent.Nodes[0];
                }
            }

            List<PartTreeNode> rootNodes = m_oDA.GetTreeRootNodes();
            // Each root gets its product groups and is then filtered against the names passed to
            // Initialize; lower levels are filtered against their parent's groups in AddChildren.
            if (m_AppConfig.UseProductGroupDates == true)
            {
                PartTreeNode parentTreeGroup; 
                foreach (PartTreeNode thisTreeNode in rootNodes)
                {
                    parentTreeGroup = thisTreeNode;
                    parentTreeGroup.AssociatedProductGroups = m_oDA.GetProductGroups(parentTreeGroup.ID);
                }
                PartTreeNode.FilteringTreeNodesOnProductGroups(rootNodes, m_oProductGroupName, false);
            }
            // The browser root is added after filtering, so product groups never remove it.
            if (m_ShowPartsBrowser)
            {
                PartTreeNode browserNode = new PartTreeNode(PartTreeNodeType.PartBrowserRoot, 0);
                browserNode.Label = Strings.PartBrowser;
                rootNodes.Add(browserNode);
            }

            for (int index = 0; index < rootNodes.Count; index++)
            {
                treeView1.Nodes.Add(PartTreeNode2TreeNode(rootNodes[index]));
            }

            // This count covers the data roots and any browser node, but not the custom parts
            // folder.
            if (rootNodes.Count == 1)
            {
                treeView1.Nodes[0].Expand();
            }
            this.treeView1.EndUpdate();
        }

        private TreeNode CustomPart2TreeNode(Part partNode)
        {
            return new TreeNode()
            {
                Text = partNode.PartNumber,
                ToolTipText = partNode.Description,
                Tag = new PartTreeNode(partNode),
            };
        }

        private TreeNode PartTreeNode2TreeNode (PartTreeNode partNode)
        {
            TreeNode treeNode = new TreeNode();
            switch(partNode.Type)
            {
                case PartTreeNodeType.Part:
                    if(partNode.StockItem) 
                    {
                        // Stock parts use image 0 and non-stock parts use image 1; all non-part
                        // nodes use the Count + 1 index described above.
                        treeNode.ImageIndex = 0;
                        treeNode.SelectedImageIndex = treeNode.ImageIndex;
                    }
                    else 
                    {
                        treeNode.ImageIndex = 1;
                        treeNode.SelectedImageIndex = treeNode.ImageIndex;
                    }
                    break;
                case PartTreeNodeType.PartBrowserRoot:
                    treeNode.ImageIndex = this.TreeIconImageList.Images.Count + 1;
                    treeNode.SelectedImageIndex = treeNode.ImageIndex;
                    break;
                default:
                    //Parent Folder image.
                    treeNode.ImageIndex = this.TreeIconImageList.Images.Count + 1;
                    //Parent Open Folder image.
                    treeNode.SelectedImageIndex = treeNode.ImageIndex;
                    break;
            }
            treeNode.Text = partNode.Label;
            treeNode.ToolTipText = partNode.ToolTip;
            treeNode.Tag = partNode;
            if(partNode.Type != PartTreeNodeType.Part) 
            {
                // The empty placeholder has a null Tag, which makes the node expandable;
                // AddChildren clears it when the real children are loaded.
                treeNode.Nodes.Add (new TreeNode());
            }
            return treeNode;
        }

        private void AddChildren (TreeNode treeNode, PartTreeNode partNode)
        {
            List<PartTreeNode> treeNodeChildren = m_oDA.GetTreeChildren(partNode);
            // Folder children are deduplicated and filtered by product group, while the parts are
            // appended afterwards unfiltered, so parts always follow the folders.
            treeNodeChildren = PartTreeNode.HideDuplicates(treeNodeChildren);

            //product group filtering
            if (m_AppConfig.UseProductGroupDates == true)  
            {
                foreach (PartTreeNode thisTreeNode in treeNodeChildren)
                {
                    thisTreeNode.AssociatedProductGroups = m_oDA.GetProductGroups(thisTreeNode.ID);
                }
                PartTreeNode.FilteringTreeNodesOnProductGroups(treeNodeChildren, partNode.AssociatedProductGroups, false);
            }

            List<PartTreeNode> partNodeChildren;
            // Guid.Empty is treated like no client at all.
            if (this.ClientID.HasValue && this.ClientID.Value != Guid.Empty)
            {
                partNodeChildren = m_oDA.GetChildParts(partNode, ClientID.Value, this.ShowNonStockItems);
            }
            else
            {
                partNodeChildren = m_oDA.GetChildParts(partNode);
            }

            treeNodeChildren.AddRange(partNodeChildren);

            // The flag is set on the shared PartTreeNode before the nodes are built, so
            // ExpandTreeNode will not load this node again until LoadTree creates new root
            // entries.
            partNode.ChildrenLoaded = true;

            this.treeView1.BeginUpdate();
            // This removes the placeholder added by PartTreeNode2TreeNode before the real children
            // are added.
            treeNode.Nodes.Clear();                                 // remove dummy node
            foreach (PartTreeNode child in treeNodeChildren)
            {
                if (m_StockUnitMode)
                {
                    TreeNode childNode = PartTreeNode2TreeNode(child);
                    childNode.Expand();
                    treeNode.Nodes.Add(childNode);
                }
                else
                {
                    treeNode.Nodes.Add(PartTreeNode2TreeNode(child));
                }
                if (child.Type == PartTreeNodeType.Part)
                {
                    // The Tag holds this same object, so the parent's product groups reach
                    // PartSelected when the part is selected later.
                    child.AssociatedProductGroups = partNode.AssociatedProductGroups;
                }
            }
            this.treeView1.EndUpdate();
        }

        private void AddSpacersAsSiblings(PartTreeNode partNode)
        {
            // Runs only in stock unit mode, before AddChildren, and replaces any earlier list with
            // the IDs of the deduplicated spacer children.
            List<PartTreeNode> spacerChildren = PartTreeNode.HideDuplicates(m_oDA.GetSpacerChildren(partNode));
            partNode.HiddenSiblings = new List<int>();
            foreach (PartTreeNode child in spacerChildren)
            {
                partNode.HiddenSiblings.Add(child.ID);
            }
        }

        /// <summary>
        /// The designer assigns the image list to the tree, but the constructor then sets
        /// ShowImages to false, so no images are shown until a caller sets ShowImages to true.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof (PartsTreeControl) );
            this.TreeIconImageList = new ImageList( components );
            this.treeView1 = new ImageTree();
            this.SuspendLayout();
            // 
            // TreeIconImageList
            // 
            this.TreeIconImageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject( "TreeIconImageList.ImageStream" )));
            this.TreeIconImageList.TransparentColor = System.Drawing.Color.Transparent;
            this.TreeIconImageList.Images.SetKeyName( 0, "XPRun_Yes.ico" );
            this.TreeIconImageList.Images.SetKeyName( 1, "XPRun_No.ico" );
            // 
            // treeView1
            // 
            this.treeView1.BorderStyle = System.Windows.Forms.BorderStyle.None;
            resources.ApplyResources( this.treeView1, "treeView1" );
            this.treeView1.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawAll;
            this.treeView1.HideSelection = false;
            this.treeView1.ImageList = TreeIconImageList;
            this.treeView1.LineColor = System.Drawing.Color.FromArgb(((int)(((byte)(109)))), ((int)(((byte)(109)))), ((int)(((byte)(109)))));
            this.treeView1.Name = "treeView1";
            this.treeView1.ShowNodeToolTips = true;
            // 
            // PartsTreeControl
            // 
            this.Controls.Add(this.treeView1);
            this.Name = "PartsTreeControl";
            resources.ApplyResources( this, "$this" );
            this.ResumeLayout( false );
        }

        private void OnCustomPartSelected(Part customPart)
        {
            if (this.CustomPartSelected != null)
            {
                this.CustomPartSelected(customPart);
            }
        }

        private void treeView1_AfterSelect(object sender, System.Windows.Forms.TreeViewEventArgs e)
        {
            TreeNode treeNode = e.Node;
            // Placeholders and the custom parts folder have no Tag and are ignored; folders and
            // the browser root have a Tag but match no case here, so they raise nothing.
            if(treeNode != null && treeNode.Tag != null) 
            {
                PartTreeNode partNode = (PartTreeNode)treeNode.Tag;
                switch (partNode.Type)
                {
                    case PartTreeNodeType.Part:
                        if (PartSelected != null)
                        {
                            PartSelected(partNode.ID, partNode.AdditionalDatabaseID,partNode.StockItem, partNode.AssociatedProductGroups);
                        }
                        break;
                    case PartTreeNodeType.Custom:
                        OnCustomPartSelected(partNode.CustomPart);
                        break;
                }
            }
        }

        private void treeView1_BeforeExpand(object sender, TreeViewCancelEventArgs e)
        {
            TreeNode treeNode = e.Node;
            ExpandTreeNode(treeNode);
        }

        private void ExpandTreeNode(TreeNode treeNode)
        {
            // Part nodes are never loaded, and any other node loads its children only once,
            // guarded by ChildrenLoaded.
            if(treeNode != null && treeNode.Tag != null) 
            {
                PartTreeNode partNode = (PartTreeNode)treeNode.Tag;
                if(partNode.Type != PartTreeNodeType.Part) 
                {
                    if(!partNode.ChildrenLoaded) 
                    {
                        if (m_StockUnitMode)
                        {
                            AddSpacersAsSiblings(partNode);
                        }
                        AddChildren(treeNode, partNode);
                    }
                }
            }
        }

        private ZALDETIA.PartsConfigurator.Data.IDataAccess m_oDA;

        private bool m_StockUnitMode;
        /// <summary>
        /// Holds the product group names used to filter the root level; the constructor gives it an
        /// empty list, which Initialize replaces.
        /// </summary>
        private List<string> m_oProductGroupName;
        private PartsAppConfig m_AppConfig;
        private AProgrammingPoints m_oProgrammingPoints;
        private clsQuotation m_oQuote;
        private clsApplicationObject m_oAppObject;
        private bool m_bInitialized;
        /// <summary>
        /// The default of true is always overwritten by Initialize before the tree is first built.
        /// </summary>
        private bool m_ShowPartsBrowser = true;
        private ImageTree treeView1;
        private ImageList TreeIconImageList;
        private System.ComponentModel.IContainer components;
    }
}
