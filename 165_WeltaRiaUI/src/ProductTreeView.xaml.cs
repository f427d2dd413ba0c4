/*
 * Shows a product tree in a WPF tree control and reports what the user selects in it. Each
 * Initialize variant builds an ItemBusinessLogic, fetches a TreeNodeList by its own query, and has
 * LoadTree turn it into TreeViewItems whose Tag is a TreeNodeData holding ID, brand, node type,
 * icon and siblings. Selection changes go out through HandleSelectedItem and are remembered, so
 * RestoreLastSelected can find the same node again through FindTreeNode. Pressing Return raises
 * EnterSelectedItem, and pressing the left button on a window-set item starts a WinForms drag
 * through DragDropControl. The file also holds a height converter and an argument holder for
 * loading a quick-code image.
 */
using ZALDETIA.CommonLibrary;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using DragDropEffects = System.Windows.Forms.DragDropEffects;
using DragEventArgs = System.Windows.DragEventArgs;
using DataObject = System.Windows.DataObject;
using DragDrop = System.Windows.DragDrop;
using ListBox = System.Windows.Controls.ListBox;
using ListBoxItem = System.Windows.Controls.ListBoxItem;
using Point = System.Windows.Point;

namespace WeltaRia.UI
{
    /// <summary>
    /// Carries a QuickCode and the data access used to load its image; ResultImage is a public
    /// field the constructor leaves null.
    /// </summary>
    public class QuickCodeImageLoadingArguments
    {
        public QuickCodeImageLoadingArguments(QuickCode QuickCode,Data.IDataAccess DataAccess)
        {
            this.QuickCode = QuickCode;
            this.DataAccess = DataAccess;
        }

        public QuickCode QuickCode { get; set; }
        public Data.IDataAccess DataAccess { get; set; }
        public System.Windows.Media.Imaging.BitmapImage ResultImage;
    }
    /// <summary>
    /// The bound value must be the Grid itself, not a number: a Grid with ActualHeight 500 gives
    /// 460, one of 30 gives -10, and a value that is not a Grid throws InvalidCastException.
    /// </summary>
    public class ProductTreeAndImageHeightConverter : System.Windows.Data.IValueConverter
    {
        public object Convert(object value, System.Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            var ActualHeight = ((Grid)value).ActualHeight-40; // -40 to deal with the horizsontal scroll bar that sometimes appears
            
            return ActualHeight;
        }

        /// <summary>
        /// Works only one way; a binding that tries to convert back gets an exception.
        /// </summary>
        public object ConvertBack(object value, System.Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
    /// <summary>
    /// Adds product-tree loading, selection tracking, Return-key and drag handling to the
    /// BaseTreeViewControl that TreeViewExtendedWPF provides.
    /// </summary>
    public class ProductTreeViewControl : TreeViewExtendedWPF
    {
        #region Constructors

        /// <summary>
        /// The three handlers are attached once, for the life of the control.
        /// </summary>
        public ProductTreeViewControl() : base()
        {
            this.BaseTreeViewControl.KeyDown += this.ItemWindowTreeView_KeyDown;
            this.BaseTreeViewControl.SelectedItemChanged += this.ItemWindowTreeView_SelectedItemChanged;
            this.BaseTreeViewControl.PreviewMouseLeftButtonDown += this.ItemWindowTreeView_MouseLeftButtonDown;
        }

        #endregion

        #region Public Events

        /// <summary>
        /// Receives (null, null) when SetNoTreeNodeAsSelected clears the selection, so handlers
        /// must accept nulls.
        /// </summary>
        public delegate void OnSelectedItemHandler(TreeNodeData oTreeNodeData, TreeViewItem TreeNode);
        public event OnSelectedItemHandler HandleSelectedItem;
        
        /// <summary>
        /// Raised with this control, not the inner tree, as the sender.
        /// </summary>
        public event KeyEventHandler EnterSelectedItem;

        #endregion

        #region Public Properties

        /// <summary>
        /// Holds the list from the last initializer whose query ran; LoadTree reads it, and it can
        /// be null if the query returned null.
        /// </summary>
        internal TreeNodeList TreeNodes { get; private set; }

        #endregion

        #region Event Handlers

        /// <summary>
        /// Every item's Tag must be a TreeNodeData or the cast throws. Window sets are not passed
        /// to HandleSelectedItem but are still remembered below. When the selection becomes null
        /// nothing changes, so the last real selection survives for RestoreLastSelected.
        /// </summary>
        private void ItemWindowTreeView_SelectedItemChanged(object sender,RoutedPropertyChangedEventArgs<object> e)
        {
            TreeViewItem oTreeViewItem = (TreeViewItem)this.BaseTreeViewControl.SelectedItem;
            if(oTreeViewItem != null)
            {
                TreeNodeData oTreeNodeData = (TreeNodeData)oTreeViewItem.Tag;
                if(oTreeNodeData.TreeNodeDataType != TreeNodeDataTypes.WindowSet
                   && this.HandleSelectedItem != null)
                {
                    this.HandleSelectedItem(oTreeNodeData,oTreeViewItem);
                }
                // These three values together are the key that RestoreLastSelected hands back to
                // FindTreeNode.
                this.m_iLastSelectedTreeID = oTreeNodeData.ID;
                this.m_iLastSelectedBrandID = oTreeNodeData.BrandID;
                this.m_eLastSelectedDataType = oTreeNodeData.TreeNodeDataType;
            }
        }

        private void ItemWindowTreeView_KeyDown(object sender,KeyEventArgs e)
        {
            if(e.Key == Key.Return && this.EnterSelectedItem != null)
            {
                this.EnterSelectedItem(this,e);
            }
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// The only initializer that stores AppConfig in m_oAppConfig. The trailing arguments to
        /// GetProductTree are fixed. If the query returns null, LoadTree is skipped, so whatever
        /// items were shown before stay in the tree.
        /// </summary>
        public void Initialize(WeltaRia.BusinessLogic.MultiBrandDataAccess dctDataAccess, ParadigmPlusAppConfig AppConfig, bool LoadWindowsetsIntoTree, String sToken, bool PruneTreeNodesWithoutWindowsets)
        {
            this.m_oAppConfig = AppConfig;
            this.m_oItemBusinessLogic = new ItemBusinessLogic(dctDataAccess,this.m_oAppConfig,null);
            this.TreeNodes = this.m_oItemBusinessLogic.GetProductTree(sToken, LoadWindowsetsIntoTree, PruneTreeNodesWithoutWindowsets, false, null, false, false, 0);

            if(this.TreeNodes != null)
            {
                this.LoadTree();
                // This path expands on ExpandProductTree, while the other initializers expand
                // unless CompressTreeOnCustomItems is set.
                if(this.m_oAppConfig.ExpandProductTree)
                {
                    ExpandAll();
                }
            }
        }

        /// <summary>
        /// Expands every top-level item and, through the overload below, every level beneath it.
        /// </summary>
        private void ExpandAll()
        {
            foreach (TreeViewItem treeViewItem in this.BaseTreeViewControl.Items)
                ExpandAll(treeViewItem);
        }

        private void ExpandAll(TreeViewItem TreeNode)
        {
            TreeNode.IsExpanded = true;
            foreach (TreeViewItem treeViewItem in TreeNode.Items)
                ExpandAll(treeViewItem);
        }

        /// <summary>
        /// Turns the token ID into its node name and wraps the data access for the main overload;
        /// oIDA must also implement Data.IDataAccess or the cast throws.
        /// </summary>
        public void Initialize(Data.IAppDataAccess oIDA,ParadigmPlusAppConfig AppConfig,bool LoadWindowsetsIntoTree, Int32 TokenID, bool PruneTreeNodesWithoutWindowsets)
        {
            Initialize(new BusinessLogic.MultiBrandDataAccess(oIDA),AppConfig,LoadWindowsetsIntoTree,((Data.IDataAccess)oIDA).GetTokenNodeName(TokenID), PruneTreeNodesWithoutWindowsets);
        }

        /// <summary>
        /// A nLowerWSID of -1 gives an empty list, so LoadTree still runs and clears any existing
        /// items, leaving an empty tree. This method does not update m_oAppConfig.
        /// </summary>
        public void InitializeCustom(Data.IAppDataAccess oIDA, int nLowerWSID, ParadigmPlusAppConfig AppConfig, bool LoadWindowsetsIntoTree, CustomLocation location, bool Opp, Int32 TokenID)
        {
            this.m_oItemBusinessLogic = new ItemBusinessLogic(new BusinessLogic.MultiBrandDataAccess(oIDA), AppConfig, null);

            if (nLowerWSID == -1)
                this.TreeNodes = new TreeNodeList(); // Empty tree
            else
            {
                this.TreeNodes = m_oItemBusinessLogic.GetProductTreeForCustomMullingGrid(oIDA, nLowerWSID, LoadWindowsetsIntoTree, location, Opp, TokenID);
            }

            if (this.TreeNodes != null)
            {
                this.LoadTree();
                if (!AppConfig.CompressTreeOnCustomItems)
                    ExpandAll();
            }
        }

        /// <summary>
        /// Builds the tree from the lower window-set ID; like InitializeCustom, it leaves
        /// m_oAppConfig unchanged.
        /// </summary>
        public void InitializeFromLowerWSID(Data.IAppDataAccess oIDA, Int32 nLowerWSID, ParadigmPlusAppConfig AppConfig,bool LoadWindowsetsIntoTree,Int32 TokenID)
        {
            this.m_oItemBusinessLogic = new ItemBusinessLogic(new BusinessLogic.MultiBrandDataAccess(oIDA),AppConfig,null);

            this.TreeNodes = m_oItemBusinessLogic.GetProductTreeInitializeFromLowerWSID(oIDA,nLowerWSID,LoadWindowsetsIntoTree,TokenID);

            if(this.TreeNodes != null)
            {
                this.LoadTree();
                if(!AppConfig.CompressTreeOnCustomItems)
                    ExpandAll();
            }
        }
        /// <summary>
        /// The tree comes from a static call on ItemBusinessLogic driven by the stacking inclusion
        /// filters.
        /// </summary>
        public void InitializeFromInclusionFilters(Data.IAppDataAccess oIDA, StackingInclusionFilterList Filters, ParadigmPlusAppConfig AppConfig, bool LoadWindowsetsIntoTree, int TokenID)
        {
            this.m_oItemBusinessLogic = new ItemBusinessLogic(new BusinessLogic.MultiBrandDataAccess(oIDA), AppConfig, null);
            // Passes null as the last argument of the static query.
            this.TreeNodes = ItemBusinessLogic.GetProductTreeFromInclusionFilters(oIDA, Filters, LoadWindowsetsIntoTree, TokenID, null);

            if (this.TreeNodes != null)
            {
                this.LoadTree();
                if (!AppConfig.CompressTreeOnCustomItems)
                    ExpandAll();
            }
        }
        /// <summary>
        /// Rebuilds the whole tree: clears it first, then adds one root per top-level node. The
        /// foreach casts each entry to NormalTreeNode, so a top-level window-set node would throw
        /// here.
        /// </summary>
        private void LoadTree()
        {
            this.BaseTreeViewControl.Items.Clear();
            TreeViewItem oTreeNode;
            foreach(NormalTreeNode oNormalTreeNodeLoop in this.TreeNodes)
            {
                oTreeNode = new TreeViewItem();
                oTreeNode.Header = oNormalTreeNodeLoop.DisplayName;
                TreeNodeData oTreeNodeData = new TreeNodeData();
                oTreeNodeData.ID = oNormalTreeNodeLoop.ID;
                // Brand nodes keep the Brand type and every other normal node becomes Tree, which
                // is what SelectTreeNode callers must pass to match them.
                oTreeNodeData.TreeNodeDataType = oNormalTreeNodeLoop.NodeType == TreeNodeType.Brand
                    ? TreeNodeDataTypes.Brand
                    : TreeNodeDataTypes.Tree;
                oTreeNodeData.ImageRelativePath = oNormalTreeNodeLoop.ImageRelativePath;
                oTreeNodeData.BrandID = oNormalTreeNodeLoop.BrandID;
                oTreeNodeData.TreeIcon = oNormalTreeNodeLoop.TreeIcon;
                // Siblings are stored as Tree type whatever the parent's type, which affects
                // which types FindTreeNode can match through a sibling.
                oTreeNodeData.AddSiblings(oNormalTreeNodeLoop.Siblings,TreeNodeDataTypes.Tree);
                oTreeNode.Tag = oTreeNodeData;
                this.BaseTreeViewControl.Items.Add(oTreeNode);
                // A node with null Children is added as a leaf.
                if (oNormalTreeNodeLoop.Children != null)
                {
                    this.LoadTreeChildren(oNormalTreeNodeLoop, oTreeNode);
                }
            }
        }

        /// <summary>
        /// Recurses depth-first; children that are neither NormalTreeNode nor WindowSetTreeNode are
        /// skipped without an item.
        /// </summary>
        private void LoadTreeChildren(NormalTreeNode oParent, TreeViewItem ParentNode)
        {
            TreeViewItem oTreeNode;
            NormalTreeNode oNormalTreeNode;
            WindowSetTreeNode oWindowSetTreeNode;
            foreach (TreeNode oLoopTreeNode in oParent.Children)
            {
                if(oLoopTreeNode is NormalTreeNode)
                {
                    oNormalTreeNode = (NormalTreeNode)oLoopTreeNode;
                    oTreeNode = new TreeViewItem();
                    oTreeNode.Header = oNormalTreeNode.DisplayName;
                    TreeNodeData oTreeNodeData = new TreeNodeData();
                    oTreeNodeData.ID = oNormalTreeNode.ID;
                    oTreeNodeData.TreeNodeDataType = oNormalTreeNode.NodeType == TreeNodeType.Brand
                        ? TreeNodeDataTypes.Brand
                        : TreeNodeDataTypes.Tree;
                    oTreeNodeData.BrandID = oNormalTreeNode.BrandID;
                    oTreeNodeData.ImageRelativePath = oNormalTreeNode.ImageRelativePath;
                    oTreeNodeData.TreeIcon = oNormalTreeNode.TreeIcon;
                    oTreeNodeData.AddSiblings(oNormalTreeNode.Siblings,TreeNodeDataTypes.Tree);
                    oTreeNode.Tag = oTreeNodeData;
                    ParentNode.Items.Add(oTreeNode);
                    if (oNormalTreeNode.Children != null)
                    {
                        this.LoadTreeChildren(oNormalTreeNode, oTreeNode);
                    }
                }
                else if(oLoopTreeNode is WindowSetTreeNode)
                {
                    oWindowSetTreeNode = (WindowSetTreeNode)oLoopTreeNode;
                    oTreeNode = new TreeViewItem();
                    oTreeNode.Header = oWindowSetTreeNode.DisplayName;
                    TreeNodeData oTreeNodeData = new TreeNodeData();
                    // A window set's ID is its WindowSetID, so a search with type WindowSet
                    // compares against window-set IDs. No ImageRelativePath is copied for window
                    // sets.
                    oTreeNodeData.ID = oWindowSetTreeNode.WindowSetID;
                    oTreeNodeData.TreeNodeDataType = TreeNodeDataTypes.WindowSet;
                    oTreeNodeData.BrandID = oWindowSetTreeNode.BrandID;
                    oTreeNodeData.TreeIcon = oWindowSetTreeNode.TreeIcon;
                    oTreeNodeData.AddSiblings(oWindowSetTreeNode.Siblings,TreeNodeDataTypes.Tree);
                    oTreeNode.Tag = oTreeNodeData;
                    // Invisible window sets get a TreeNodeData but are never added, so
                    // FindTreeNode cannot find them and the user cannot select them.
                    if(oWindowSetTreeNode.FilterType != ProductGroups.FilteringTypes.Invisible) // Give this choice to the choosing grid
                        ParentNode.Items.Add(oTreeNode);
                }
            }
        }

        /// <summary>
        /// Returns the live top-level collection; changing it changes the displayed tree.
        /// </summary>
        public System.Windows.Controls.ItemCollection BaseLevelTreeNodes()
        {
            return this.BaseTreeViewControl.Items;
        }

        /// <summary>
        /// Returns false and leaves the selection alone when no visible item matches. Setting
        /// IsSelected on a newly chosen item raises SelectedItemChanged, so HandleSelectedItem
        /// fires and the remembered selection updates.
        /// </summary>
        public Boolean SelectTreeNode(Int32 TreeID,Int32 BrandID,TreeNodeDataTypes NodeType)
        {
            TreeViewItem oTreeViewItem = FindTreeNode(TreeID,BrandID,NodeType,this.BaseTreeViewControl.Items);
            if(oTreeViewItem != null)
            {
                oTreeViewItem.BringIntoView();
                oTreeViewItem.IsSelected = true;
                return true;
            }
            else
                return false;
        }

        /// <summary>
        /// Pre-order depth-first search in which the first match wins. Each item is checked first
        /// on its own data, then on its siblings, and only then on its children. For example,
        /// searching for (5, 2, Tree) returns an item with ID 3 if one of its siblings is (5, 2,
        /// Tree). Because LoadTree stores siblings as Tree, a WindowSet search can only match an
        /// item's own data.
        /// </summary>
        private TreeViewItem FindTreeNode(Int32 TreeID,Int32 BrandID,TreeNodeDataTypes NodeType,ItemCollection Nodes)
        {
            TreeViewItem oTreeViewItem = null;
            foreach(TreeViewItem oTreeViewItemLoop in Nodes)
            {
                TreeNodeData oTreeNodeData = (TreeNodeData)oTreeViewItemLoop.Tag;
                if(oTreeNodeData.ID == TreeID
                   && oTreeNodeData.BrandID == BrandID
                   && oTreeNodeData.TreeNodeDataType == NodeType)
                {
                    oTreeViewItem = oTreeViewItemLoop;
                    break;
                }
                else
                {
                    if(oTreeNodeData.Siblings != null)
                    {
                        foreach(TreeNodeData oSiblingData in oTreeNodeData.Siblings)
                        {
                            if(oSiblingData.ID == TreeID
                               && oSiblingData.BrandID == BrandID
                               && oSiblingData.TreeNodeDataType == NodeType)
                            {
                                oTreeViewItem = oTreeViewItemLoop;
                                // Leaves only the sibling loop; the check below then stops the
                                // outer loop.
                                break;
                            }
                        }
                    }
                    if(oTreeViewItem != null)
                        break;
                    else
                    {
                        // Recursion returns null for an item without children, so the search
                        // simply moves to the next item.
                        oTreeViewItem = FindTreeNode(TreeID,BrandID,NodeType,oTreeViewItemLoop.Items);
                        if(oTreeViewItem != null)
                            break;
                    }
                }
            }
            return oTreeViewItem;
        }

        /// <summary>
        /// With ForceSelectNothing false, listeners hear nothing when the tree had no selection;
        /// with true, they always get (null, null). The remembered last selection is kept.
        /// </summary>
        public void SetNoTreeNodeAsSelected(Boolean ForceSelectNothing)
        {
            if(ForceSelectNothing
               || this.BaseTreeViewControl.SelectedItem != null)
            {
                this.ClearSelectedTreeNode();
                if(this.HandleSelectedItem != null)
                    this.HandleSelectedItem(null,null);
            }
        }

        private void ClearSelectedTreeNode()
        {
            foreach(TreeViewItem oTreeViewItem in this.BaseTreeViewControl.Items)
            {
                this.ClearSelectedTreeNode(oTreeViewItem);
            }
        }

        /// <summary>
        /// Walks every item, collapsed or not, so a selected item deep in a closed branch is
        /// cleared too.
        /// </summary>
        private void ClearSelectedTreeNode(TreeViewItem TreeNode)
        {
            if(TreeNode.IsSelected)
            {
                TreeNode.IsSelected = false;
            }
            foreach(TreeViewItem oTreeViewItemLoop in TreeNode.Items)
            {
                this.ClearSelectedTreeNode(oTreeViewItemLoop);
            }
        }

        /// <summary>
        /// Counts only top-level items.
        /// </summary>
        public Boolean TreeIsEmpty
        {
            get
            {
                return this.BaseTreeViewControl.Items.Count == 0;
            }
        }

        /// <summary>
        /// Before any selection it searches for ID -1, brand -1 and the enum's default type, and
        /// finds a node only if one carries exactly those values.
        /// </summary>
        public Boolean RestoreLastSelected()
        {
            if(this.SelectTreeNode(m_iLastSelectedTreeID,this.m_iLastSelectedBrandID,this.m_eLastSelectedDataType) == true)
            {
                return true;
            }
            return false;
        }
        #endregion

        #region Private Data
        ItemBusinessLogic m_oItemBusinessLogic;
        ParadigmPlusAppConfig m_oAppConfig;
        /// <summary>
        /// The -1 starting values mark that nothing has been selected yet.
        /// </summary>
        private Int32 m_iLastSelectedTreeID = -1;
        private Int32 m_iLastSelectedBrandID = -1;
        /// <summary>
        /// Starts at the enum's default value until the first selection.
        /// </summary>
        TreeNodeDataTypes m_eLastSelectedDataType;

        /// <summary>
        /// WinForms control that starts drags; while it is null, pressing on an item never starts a
        /// drag.
        /// </summary>
        public System.Windows.Forms.Control DragDropControl { get; set; }

        /// <summary>
        /// Runs on the preview event, before the tree handles the press. It walks up the visual
        /// tree from the element actually hit to its containing TreeViewItem, so a press on the
        /// header text still finds the item. Only window sets start a drag, and their TreeNodeData
        /// is the drag payload.
        /// </summary>
        private void ItemWindowTreeView_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            if (this.DragDropControl != null)
            {
                var ParentItem = e.OriginalSource as DependencyObject;
                while (ParentItem != null && !(ParentItem is TreeViewItem))
                {
                    ParentItem = VisualTreeHelper.GetParent(ParentItem);
                }

                if (ParentItem != null && ParentItem is TreeViewItem item)
                {
                    TreeNodeData oTreeNodeData = (TreeNodeData)item.Tag;
                    if (oTreeNodeData.TreeNodeDataType == TreeNodeDataTypes.WindowSet)
                    {
                        // WinForms DoDragDrop does not return until the drag ends.
                        this.DragDropControl.DoDragDrop(oTreeNodeData, DragDropEffects.All);
                    }
                }
            }
        }
        /// <summary>
        /// Does nothing on an empty tree. Selecting the first root raises SelectedItemChanged, and
        /// Focus moves keyboard focus there so Return can then raise EnterSelectedItem.
        /// </summary>
        public void SelectFirstNodeAndFocus()
        {
            if(BaseTreeViewControl.Items.Count > 0)
            {
                TreeViewItem item = (TreeViewItem)BaseTreeViewControl.Items[0];
                item.IsSelected = true;
                item.Focus();
            }
        }
        #endregion
    }
}
