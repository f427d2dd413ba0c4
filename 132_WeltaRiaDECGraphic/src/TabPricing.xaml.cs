/*
 * Builds a tree of price modifiers for each line item on a configurator tab and shows the summed
 * list price. Refresh calls LoadPriceMods, which saves which top-level nodes are expanded and
 * which node is selected, then clears the tree. It then asks
 * BusinessLogicDEC.ComputePricingForDisplayLogic to run pricing, with LoadPriceModsDisplayLogic as
 * the callback and a PricingTabTotalListPrice as shared state. The callback calls AddCommonToTree
 * for each line; that method adds the visible modifiers as nodes and adds every modifier to the
 * running total. LoadPriceMods then restores expansion and selection and writes the total, and any
 * exception adds an error node instead.
 */
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows;
using System.Windows.Controls;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ConfiguratorAndEditor;
using ZALDETIA.CommonLibrary.NameValue;
using WeltaRia.Data;
using WeltaRia.DEC;
using ZALDETIA.User;
using WeltaRia.UI;
using System.Windows.Media.Media3D;
using WeltaRia.BusinessLogic;
using WeltaRia.DECGraphic.DecGraphicResources;
 
namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Interaction logic for TabPricing.xaml
    /// </summary>
    public partial class TabPricing : System.Windows.Controls.UserControl, IUXConfiguratorTab
    {
        #region Public Properties

        public AWindowGroup WindowGroup { get; set; }        
        public IAppDataAccess AppDataAccess { get; set; }
        /// <summary>
        /// Passed into the pricing computation on each refresh.
        /// </summary>
        private ConfiguratorAppObject ConfigurationApplicationObject { get; set; }
        private ParadigmPlusAppConfig ConfiguratorConfiguration { get; set; }

        #region IToExtend Members
        #endregion
   
      #endregion

        #region Private Fields

        /// <summary>
        /// Set once in the constructor from the user's security XML; when true, modifiers that are
        /// not marked visible are also shown. It stays false when no user is given.
        /// </summary>
        private Boolean m_bViewAllModifiers;

      #endregion

        #region Constructor
        /// <summary>
        /// constructor
        /// </summary>
        /// <param name="WindowGroup">window group</param>
      public TabPricing(AWindowGroup WindowGroup,
                        IAppDataAccess AppDataAccess,
                        ConfiguratorAppObject ConfiguratorApplicationObject,
                        ParadigmPlusAppConfig ConfiguratorConfiguration,
                        clsUser User)
        {
            InitializeComponent();
            this.WindowGroup = WindowGroup;
            this.AppDataAccess = AppDataAccess;
            this.ConfigurationApplicationObject = ConfiguratorApplicationObject;
            this.ConfiguratorConfiguration = ConfiguratorConfiguration;

        if (User != null)
        {
          m_bViewAllModifiers = UserSecurityParser.ValidateSecurity(User.SecurityXML, "viewallmodifiers");
        }
        
      }

      #endregion

      #region IUxConfiguratorTab implementation

      public void Destroy()
      {  }


      public void Refresh()
      {
         try
         {
            LoadPriceMods();
         }
         catch (Exception ex)
         {
            // The error node is added to whatever the tree holds when the exception was thrown,
            // which may already be cleared or partly rebuilt.
            TreeViewItem noStats = new TreeViewItem();
            noStats.Header = string.Format(WeltaRia.DECGraphic.DecGraphicResources.Strings.PricingTabErrorCalculatingPrice,
                                                                            ConfiguratorUtilities.FindMessageIgnoringTargetInvocations (ex));
            treeViewPriceMods.BaseTreeViewControl.Items.Add(noStats);
         }

      }

      #endregion


      /// <summary>
      /// Calculate line items
      /// </summary>
      private void LoadPriceModsDisplayLogic(AWindowGroup WindowGroup, ConfiguratorAppObject ConfiguratorAppObject, object State)
      {
        // State is the total object that LoadPriceMods passed to the pricing call, so every line
        // adds into the total that LoadPriceMods later displays.
        BusinessLogicDEC.PricingTabTotalListPrice oTotalListPrice = (BusinessLogicDEC.PricingTabTotalListPrice)State;
        // One window group with no additional lines is shown flat at the tree root; any other mix
        // gets one numbered node for each line.
        if (this.WindowGroup.mullWindowGroups.Count == 1 && this.WindowGroup.AdditionalLines.Count == 0)
        {
          AddCommonToTree(this.WindowGroup.mullWindowGroups[0].CommonDLL, 1, true, oTotalListPrice);
        }
        else 
        {
          int nLine = 1;
          foreach (AMullWindowGroup oMWG in this.WindowGroup.mullWindowGroups)
          {
            AddCommonToTree(oMWG.CommonDLL, nLine, false, oTotalListPrice);

            ++nLine;
          }
           foreach (MIREVELCommon oVSA in this.WindowGroup.AdditionalLines)
          {
            AddCommonToTree(oVSA, nLine, false, oTotalListPrice);
            
            ++nLine;
          }
        }
      }

      private void LoadPriceMods()
      {
         // Expansion is saved by position because every node is rebuilt below; old index i is
         // applied to new index i.
         bool[] vbExpanded = new bool[treeViewPriceMods.BaseTreeViewControl.Items.Count];
         for (int i = 0; i < treeViewPriceMods.BaseTreeViewControl.Items.Count; ++i)
         {
            TreeViewItem item = (TreeViewItem)treeViewPriceMods.BaseTreeViewControl.Items[i];
            vbExpanded[i] = item.IsExpanded || item.Items.Count == 0; //Expand always if no children
         }

         // The selection is remembered by header text, and by its parent's header text as a
         // fallback, because the node objects themselves are thrown away.
         string szSelectedName = null;
         string szSelectedParentName = null;

         if (treeViewPriceMods.BaseTreeViewControl.SelectedItem != null)
         {
            TreeViewItem item = (TreeViewItem)treeViewPriceMods.BaseTreeViewControl.SelectedItem;
            szSelectedName = item.Header.ToString();
            if (item.Parent != null && item.Parent is TreeViewItem)
               szSelectedParentName = ((TreeViewItem)item.Parent).Header.ToString();
         }

         //Clear tree
         treeViewPriceMods.BaseTreeViewControl.Items.Clear();

         //sumup the prices
         BusinessLogicDEC.PricingTabTotalListPrice oTotalListPrice = new BusinessLogicDEC.PricingTabTotalListPrice();

         //reroute pricing calculation to generic model for DEC calc to use DLL standard
         BusinessLogicDEC.ComputePricingForDisplayLogic(this.WindowGroup, this.ConfiguratorConfiguration, this.ConfigurationApplicationObject, true,
                 new BusinessLogicDEC.ComputePricingForDisplayDisplayLogic(this.LoadPriceModsDisplayLogic), oTotalListPrice);

         //Expand goups with information
         for (int i = 0; i < treeViewPriceMods.BaseTreeViewControl.Items.Count; ++i)
         {
            TreeViewItem item = (TreeViewItem)treeViewPriceMods.BaseTreeViewControl.Items[i];
            if (item.Items.Count != 0)
            {
               // Nodes past the old count, such as a newly added line, are expanded together with
               // their children; with two old nodes and three new ones, the third is fully
               // expanded.
               if (i < vbExpanded.Length)
                  item.IsExpanded = vbExpanded[i];
               else
               {
                  item.IsExpanded = true;
                  foreach (var it in item.Items)
                  {
                     ((TreeViewItem)it).IsExpanded = true;
                  }
               }
            }
         }

         TreeViewItem newTargetItem = null;

         //Restore selected item
         if (szSelectedName != null)
         {
            // A modifier header includes its price, so a changed price means the old name is not
            // found; the selection then moves to the parent line node.
            newTargetItem = FindNodeByName(szSelectedName);
            if (newTargetItem == null && !string.IsNullOrEmpty(szSelectedParentName))
               newTargetItem = FindNodeByName(szSelectedParentName);
         }

         //Select or scroll into something
         if (newTargetItem == null)
         {
            // With no match, the first node is scrolled into view but nothing is selected.
            if (treeViewPriceMods.BaseTreeViewControl.Items.Count != 0)
               ((TreeViewItem)treeViewPriceMods.BaseTreeViewControl.Items[0]).BringIntoView();
         }
         else
         {
            newTargetItem.BringIntoView();
            newTargetItem.IsSelected = true;
         }

         //update list
         tbListPrice.Text = string.Format(WeltaRia.DECGraphic.DecGraphicResources.Strings.PricingTabListPrice,
                                                                             oTotalListPrice.TotalListPrice.ToString("c"));
      }

      /// <summary>
      /// Searches only the root nodes and their direct children, in tree order, and returns the
      /// first node whose header text matches, or null if none does.
      /// </summary>
      TreeViewItem FindNodeByName(string Name)
      {
         TreeViewItem ret = null;

         foreach (TreeViewItem item in treeViewPriceMods.BaseTreeViewControl.Items)
         {
            if (item.Header.ToString() == (Name))
            {
               ret = item; break;
            }
            else
            {
               foreach (TreeViewItem item2 in item.Items)
               {
                  if (item2.Header.ToString() == (Name))
                  {
                     ret = item2;
                     break;
                  }
               }
            }

            if (ret != null)
               break;
         }
         return ret;
      }

      /// <summary>
      /// Adds common to list of modifiers
      /// </summary>
      /// <param name="common">Current common</param>
        private void AddCommonToTree(MIREVELCommon common, int lineNumber, bool OnlyLine, BusinessLogicDEC.PricingTabTotalListPrice TotalListPrice)
        {
            string szLine = lineNumber.ToString();
            ItemCollection treeNode;

            // When OnlyLine is true, modifiers go straight under the tree root; otherwise they go
            // under a new "line N" node.
            if (OnlyLine == true)
                treeNode = treeViewPriceMods.BaseTreeViewControl.Items;
            else
            {
                TreeViewItem treeLine = new TreeViewItem();
                treeLine.Header = string.Format(WeltaRia.BusinessLogic.Resources.Strings.LineItemNumber, szLine);
                treeViewPriceMods.BaseTreeViewControl.Items.Add(treeLine);
                treeNode = treeLine.Items;
            }

            // The total counts every modifier, including those hidden from the tree, so the
            // displayed price does not depend on m_bViewAllModifiers.
            TotalListPrice.TotalListPrice += ZALDETIA.CommonLibrary.Pricing.TotalValue(common.PricingModifiers);

            foreach (clsNameValueVisible modifier in common.PricingModifiers)
            {
                // Hidden modifiers appear only for users whose security grants viewallmodifiers.
                if (modifier.Visible || m_bViewAllModifiers)
                {
                    TreeViewItem treeMod = new TreeViewItem();
                    treeMod.Header = string.Format(WeltaRia.BusinessLogic.Resources.Strings.PricingTabPriceModDisplay, modifier.DisplayName, modifier.ValueD.ToString("c"));
                    treeNode.Add(treeMod);
                }
            }
        }

      private void tbListPrice_ToolTipOpening(object sender,
                                    ToolTipEventArgs eventArgs)
      {
          UIHelper.TextBlock_ToolTipOpening(sender as TextBlock, eventArgs);
      }

      /// <summary>
      /// No styles are applied on this tab, so SetStyles and ClearStyles do nothing.
      /// </summary>
      public void SetStyles(ResourceDictionary Styles)
      {

      }

      public void ClearStyles()
      {
      }
   }

}
