/*
 * A WinForms control that shows a window group's pricing modifiers as a tree, with the total list
 * price in a label. Initialize stores the configuration and app object and decides whether hidden
 * modifiers are shown. RefreshData calls LoadPriceMods, which passes
 * LoadPriceModsDisplayProcessing as a callback to BusinessLogicDEC.ComputePricingForDisplayLogic,
 * along with a PricingTabTotalListPrice accumulator as state. The callback sends each line's
 * common object to AddCommonToTree, which adds nodes and adds to the running total. Expansion and
 * selection are saved before the tree is cleared and restored by position and node name
 * afterwards.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary.NameValue;
using WeltaRia.BusinessLogic;
using ZALDETIA.User;
using ZALDETIA.CommonLibrary.ConfiguratorAndEditor;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.DECGraphic
{
	public class PriceControl : System.Windows.Forms.UserControl
	{
        private DecGraphicConfiguration m_oDECConfiguration;
        /// <summary>
        /// Stays false unless Initialize finds a user whose security grants "viewallmodifiers";
        /// when true, modifiers whose Visible flag is false are listed too.
        /// </summary>
        private bool m_bViewAllModifiers;
        private ConfiguratorAppObject m_oConfigApp;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel panelListPrice;
        private System.Windows.Forms.Label labelListPrice;
        private System.Windows.Forms.Panel panelPriceMods;
        private System.Windows.Forms.TreeView treeViewPriceMods;
        private System.Windows.Forms.Label labelListPriceDisplay;

        public PriceControl()
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
        }

        public void Initialize(DecGraphicConfiguration DECConfiguration, ConfiguratorAppObject oConfigApp)
        {
            m_oDECConfiguration = DECConfiguration;
            m_oConfigApp = oConfigApp;

            // With no user, the flag keeps whatever value it already had.
            if (m_oDECConfiguration.User != null)
            {
                m_bViewAllModifiers = ZALDETIA.User.UserSecurityParser.ValidateSecurity(m_oDECConfiguration.User.SecurityXML, "viewallmodifiers");
            }
        }

        public void RefreshData()
        {
            try
            {
                LoadPriceMods();
            }
            catch (Exception Exc)
            {
                // Failures are shown as a node in the tree instead of being thrown. The tree may
                // already be cleared or partly filled, and the total label keeps its old text
                // because LoadPriceMods stopped before updating it.
                treeViewPriceMods.Nodes.Add(string.Format(DecGraphicResources.Strings.PricingTabErrorCalculatingPrice,
                    ConfiguratorUtilities.FindMessageIgnoringTargetInvocations(Exc)));
            }
        }

        private void LoadPriceModsDisplayProcessing(AWindowGroup WindowGroup, ConfiguratorAppObject ConfiguratorAppObject, object State)
        {
            // The state is the accumulator that LoadPriceMods created, so every call adds to the
            // same total.
            BusinessLogicDEC.PricingTabTotalListPrice TotalListPrice = (BusinessLogicDEC.PricingTabTotalListPrice)State;

            // One mull group and no additional lines puts the modifiers at top level with no line
            // header. Otherwise each entry gets a numbered line node: two mull groups plus one
            // additional line give L1, L2, L3.
            if ((WindowGroup.mullWindowGroups.Count == 1) && (WindowGroup.AdditionalLines.Count == 0))
            {
                AddCommonToTree(WindowGroup.mullWindowGroups[0].CommonDLL, 1, true, TotalListPrice);
            }
            else
            {
                int LineNumber = 1;

                foreach (AMullWindowGroup MullWindows in WindowGroup.mullWindowGroups)
                {
                    AddCommonToTree(MullWindows.CommonDLL, LineNumber, false, TotalListPrice);

                    LineNumber++;
                }

                // Additional lines continue the numbering after the mull groups.
                foreach (MIREVELCommon Common in WindowGroup.AdditionalLines)
                {
                    AddCommonToTree(Common, LineNumber, false, TotalListPrice);

                    LineNumber++;
                }
            }
        }

        private void LoadPriceMods()
        {
            //keep track of which top level nodes we just loaded
            //are supposed to be displayed expanded
            bool[] ExpandedNodes = new bool[treeViewPriceMods.Nodes.Count];
            for (int i = 0; i < treeViewPriceMods.Nodes.Count; i++)
            {
                TreeNode nd = treeViewPriceMods.Nodes[i];
                // A childless node counts as expanded, so if a later rebuild puts a line node at
                // that position, it opens.
                ExpandedNodes[i] = nd.IsExpanded || (nd.Nodes.Count == 0);
            }

            //build the treeview
            string SelectedNodeName = null, SelectedParentNodeName = null;
            // The selection is remembered by node Name, with the parent's name as a fallback in
            // case the exact node no longer exists.
            if (treeViewPriceMods.SelectedNode != null)
            {
                SelectedNodeName = treeViewPriceMods.SelectedNode.Name;
                if (treeViewPriceMods.SelectedNode.Parent != null)
                {
                    SelectedParentNodeName = treeViewPriceMods.SelectedNode.Parent.Name;
                }
            }

            BusinessLogicDEC.PricingTabTotalListPrice TotalListPrice = new WeltaRia.BusinessLogic.BusinessLogicDEC.PricingTabTotalListPrice();
            // BeginUpdate suppresses repainting while the tree is rebuilt, and the finally block
            // makes sure EndUpdate runs even if pricing throws.
            treeViewPriceMods.BeginUpdate();
            try
            {
            treeViewPriceMods.Nodes.Clear();

            // The callback fills both the tree and TotalListPrice. The label below reads the total
            // only after this returns.
            BusinessLogicDEC.ComputePricingForDisplayLogic(m_oDECConfiguration.WindowGroup, m_oDECConfiguration.AppConfig, m_oConfigApp, false, LoadPriceModsDisplayProcessing, TotalListPrice);
            
            //expand the nodes that were previously expanded
            for (int i = 0; i < treeViewPriceMods.Nodes.Count; i++)
            {
                TreeNode nd = treeViewPriceMods.Nodes[i];

                if (nd.Nodes.Count > 0)
                {
                    // Old and new nodes are matched by index. If the old tree had 2 top-level
                    // nodes and the new one has 3, the third gets ExpandAll.
                    if (i < ExpandedNodes.Length)
                    {
                        if (ExpandedNodes[i])
                        {
                            nd.Expand();
                        }
                    }
                    else
                    {
                        //node wasn't in the old tree, just expand it
                        nd.ExpandAll();
                    }
                }
            }

            TreeNode[] Nodes;
            TreeNode SelectedNode = null;
            if (SelectedNodeName != null)
            {
                // Find searches all levels by Name. Names are "L<n>" or "L<n>PM<display name>", so
                // a selection survives when the line number and display name are unchanged;
                // otherwise its line node is selected.
                Nodes = treeViewPriceMods.Nodes.Find(SelectedNodeName, true);
                if (Nodes != null && Nodes.Length > 0)
                {
                    SelectedNode = Nodes[0];
                }
                else if (SelectedParentNodeName != null)
                {
                    Nodes = treeViewPriceMods.Nodes.Find(SelectedParentNodeName, true);
                    if (Nodes != null && Nodes.Length > 0)
                    {
                        SelectedNode = Nodes[0];
                    }
                }
            }

            // With nothing to reselect, the tree scrolls to its first node.
            if (SelectedNode == null)
            {
                //make the first node visible
                if (treeViewPriceMods.Nodes.Count != 0)
                {
                    ((TreeNode)treeViewPriceMods.Nodes[0]).EnsureVisible();
                }
            }
            else
            {
                SelectedNode.EnsureVisible();
                treeViewPriceMods.SelectedNode = SelectedNode;
            }

            }
            finally
            {
                treeViewPriceMods.EndUpdate();
            }

            // The "c" format uses the current culture's currency symbol and decimals.
            labelListPriceDisplay.Text = TotalListPrice.TotalListPrice.ToString("c");
        }

        private void AddCommonToTree(MIREVELCommon common, int lineNumber, bool OnlyLine, BusinessLogicDEC.PricingTabTotalListPrice TotalListPrice)
        {
            string strLineNumber = lineNumber.ToString();
            TreeNodeCollection NodesForModifiers;

            // When OnlyLine is true, modifiers are added straight to the root collection and no
            // line node is created.
            if (OnlyLine)
            {
                NodesForModifiers = treeViewPriceMods.Nodes;
            }
            else
            {
                TreeNode nodeLine =
                    new TreeNode(string.Format(BusinessLogic.Resources.Strings.LineItemNumber, strLineNumber));
                // This Name is what LoadPriceMods uses to find the node again after a rebuild.
                nodeLine.Name = "L" + strLineNumber;
                treeViewPriceMods.Nodes.Add(nodeLine);
                NodesForModifiers = nodeLine.Nodes;
            }

            // The total is taken from the whole modifier list before the visibility filter, so
            // hidden modifiers still count toward the displayed price.
            TotalListPrice.TotalListPrice += Pricing.TotalValue(common.PricingModifiers);

            foreach (clsNameValueVisible PriceMod in common.PricingModifiers)
            {
                if (PriceMod.Visible || m_bViewAllModifiers)
                {
                    TreeNode nodePriceMod =
                        new TreeNode(string.Format(BusinessLogic.Resources.Strings.PricingTabPriceModDisplay,
                        PriceMod.DisplayName, PriceMod.ValueD.ToString("c")));
                    // Two modifiers with the same display name on one line share a Name, and Find
                    // then returns the first one.
                    nodePriceMod.Name = "L" + strLineNumber + "PM" + PriceMod.DisplayName;
                    NodesForModifiers.Add(nodePriceMod);
                }
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
		{
			// Child components are disposed only on an explicit Dispose call, not from the
			// finalizer path.
			if( disposing )
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PriceControl));
            this.panelListPrice = new System.Windows.Forms.Panel();
            this.labelListPriceDisplay = new System.Windows.Forms.Label();
            this.labelListPrice = new System.Windows.Forms.Label();
            this.panelPriceMods = new System.Windows.Forms.Panel();
            this.treeViewPriceMods = new System.Windows.Forms.TreeView();
            this.panelListPrice.SuspendLayout();
            this.panelPriceMods.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelListPrice
            // 
            this.panelListPrice.Controls.Add(this.labelListPriceDisplay);
            this.panelListPrice.Controls.Add(this.labelListPrice);
            resources.ApplyResources(this.panelListPrice, "panelListPrice");
            this.panelListPrice.Name = "panelListPrice";
            // 
            // labelListPriceDisplay
            // 
            resources.ApplyResources(this.labelListPriceDisplay, "labelListPriceDisplay");
            this.labelListPriceDisplay.Name = "labelListPriceDisplay";
            // 
            // labelListPrice
            // 
            resources.ApplyResources(this.labelListPrice, "labelListPrice");
            this.labelListPrice.Name = "labelListPrice";
            // 
            // panelPriceMods
            // 
            this.panelPriceMods.Controls.Add(this.treeViewPriceMods);
            resources.ApplyResources(this.panelPriceMods, "panelPriceMods");
            this.panelPriceMods.Name = "panelPriceMods";
            // 
            // treeViewPriceMods
            // 
            resources.ApplyResources(this.treeViewPriceMods, "treeViewPriceMods");
            this.treeViewPriceMods.Name = "treeViewPriceMods";
            // 
            // PriceControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panelPriceMods);
            this.Controls.Add(this.panelListPrice);
            this.Name = "PriceControl";
            this.panelListPrice.ResumeLayout(false);
            this.panelListPrice.PerformLayout();
            this.panelPriceMods.ResumeLayout(false);
            this.ResumeLayout(false);

		}
		#endregion
	}
}
