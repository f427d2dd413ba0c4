/*
 * Shows a window group's units, wrapping lines and mulls as a tree, with performance, pricing,
 * customer pricing and description tabs added by Initialize according to the user's rights and the
 * settings. Initialize has to run first, since WindowGroup and every selection path read the
 * configuration stored there. Selections from the tree, the performance tab and outside callers
 * all go through SelectWindows, SelectAll, SelectWrappingLine or SelectMulls. Each of these moves
 * the tree highlight under the m_bSelecting guard, passes the selection on to the performance tab
 * unless that tab started it, and raises the matching public event unless NoEvents is set. The
 * buttons only raise events for the host to handle.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.DECGraphic.DecGraphicResources;

namespace WeltaRia.DECGraphic
{
    using TreeNode = System.Windows.Forms.TreeNode;

    /// <summary>
    /// The graphic DEC screen's unit tree (the group's units, its wrapping lines and its mulls, with the add, change,
    /// delete, grilles and select all buttons) beside the performance, pricing, customer pricing and description tabs.
    /// A selection, made here or set from outside, is reported through SelectUnit, SelectWrapping and SelectMull.
    /// </summary>
    public partial class UnitAndPricingControl : UserControl
    {
        /// <summary>
        /// WindowSets are the windowsets involved and WindowIDs the selected windows.
        /// InitiatingControl is UnitTree for tree clicks, Performance for the performance tab, and
        /// None for calls from outside.
        /// </summary>
        public delegate void SelectUnitHandler(List<AWindowset> WindowSets, List<Guid> WindowIDs, UnitAndPricingInitiatingControls InitiatingControl);
        public event SelectUnitHandler SelectUnit;

        /// <summary>
        /// Carries the ID of one wrapping line.
        /// </summary>
        public delegate void SelectWrappingHandler(Guid MullWindowGroupID, UnitAndPricingInitiatingControls InitiatingControl);
        public event SelectWrappingHandler SelectWrapping;

        /// <summary>
        /// May carry several mull IDs when the drawing or the performance tab picks more than one.
        /// </summary>
        public delegate void SelectMullHandler(List<Guid> MullIDs, UnitAndPricingInitiatingControls InitiatingControl);
        public event SelectMullHandler SelectMull;

        public delegate void RefreshDataHandler();
        public event RefreshDataHandler RefreshControls;

        /// <summary>
        /// Raised only for F6, F7 or F8 pressed in the unit tree.
        /// </summary>
        public delegate void KeyDownHandler(Keys key);
        public event KeyDownHandler UserKeyDown;

        /// <summary>
        /// These five events are raised by the buttons through Raise. The Change button raises
        /// ChooseUnit.
        /// </summary>
        public event EventHandler AddUnit;
        public event EventHandler DeleteUnit;
        public event EventHandler ChooseUnit;
        public event EventHandler GrillesUnit;
        public event EventHandler SelectAllUnits;

        /// <summary>
        /// Set by Initialize and read on every access to WindowGroup, so nothing that builds or
        /// selects can run before Initialize.
        /// </summary>
        private DecGraphicConfiguration m_oDECConfiguration;
        /// <summary>
        /// Read only by SetSelectedImages, to choose between the whole drawing selection and its
        /// latest pick.
        /// </summary>
        private bool m_bMultiSelect;
        /// <summary>
        /// True while this code sets SelectedNode itself, so AfterSelect ignores those changes
        /// instead of raising the selection a second time. Callers save and restore it rather than
        /// resetting it to false, so a nested call keeps an outer guard in place.
        /// </summary>
        private bool m_bSelecting;
        /// <summary>
        /// Set in Initialize. Each flag decides whether its tab is added and whether its child
        /// control is initialized, refreshed or, for performance, told about selections.
        /// </summary>
        private bool m_bShowPerformance, m_bShowPricing, m_bShowCustomerPricing, m_bShowDescription;
        /// <summary>The tag of the tree's "Units" node, which selects every unit.</summary>
        private static readonly object AllUnits = new object();

        /// <summary>
        /// Button and tab captions come from the resources. Grilles and Select All keep the
        /// designer text, and the customer pricing tab gets its caption through
        /// CustomerPricingTabName.
        /// </summary>
        public UnitAndPricingControl()
        {
            this.InitializeComponent();
            this.btnAdd.Text = Strings.AddUnit;
            this.btnChange.Text = Strings.ChangeUnit;
            this.btnDelete.Text = Strings.DeleteUnit;
            this.tabPageUnits.Text = Strings.Units;
            this.tabPagePerformance.Text = Strings.PerformanceTabName;
            this.tabPagePricing.Text = Strings.PricingTabName;
            this.tabPageDescription.Text = Strings.DescriptionTabName;
        }

        /// <summary>While true, no selection or button event is raised.</summary>
        public bool NoEvents { get; set; }

        /// <summary>
        /// Initialize replaces this with the configured name when that name is not empty.
        /// </summary>
        public string CustomerPricingTabName
        {
            get { return this.tabPageCustomerPricing.Text; }
            set { this.tabPageCustomerPricing.Text = value; }
        }

        /// <summary>
        /// MultiSelect: the drawing's whole selection is taken (the question property list shows several units);
        /// otherwise only its latest pick (the question tree shows one). The tabs shown follow the user's rights and
        /// the settings, as on the other configurator screens.
        /// </summary>
        public void Initialize(DecGraphicConfiguration DECConfiguration, bool MultiSelect, ConfiguratorAppObject oConfigApp, ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote)
        {
            this.m_oDECConfiguration = DECConfiguration;
            this.m_bMultiSelect = MultiSelect;

            // With no user, pricing and description stay hidden. Customer pricing then depends
            // only on what IsCustomerPricingEnabled returns.
            ZALDETIA.User.clsUser oUser = DECConfiguration.User;
            this.m_bShowPerformance = DECConfiguration.AppConfig.UsePerformanceTabInGraphicDEC;
            // Pricing is shown unless the user holds the hide right, while description needs its
            // own right.
            this.m_bShowPricing = oUser != null && !oUser.ValidateSecurity("HidePricingInWindowConfigurator");
            this.m_bShowCustomerPricing = BusinessLogicDEC.IsCustomerPricingEnabled(oUser, DECConfiguration.AppConfig);
            this.m_bShowDescription = oUser != null && oUser.ValidateSecurity("ShowDescriptionInWindowConfigurator");

            // Clearing and re-adding the tabs lets a second Initialize reflect new rights. The
            // order is always units, performance, pricing, customer pricing, description.
            this.tabControlUnitAndPricing.TabPages.Clear();
            this.tabControlUnitAndPricing.TabPages.Add(this.tabPageUnits);
            if (this.m_bShowPerformance)
            {
                this.performanceControl1.Initialize(DECConfiguration, oConfigApp);
                this.tabControlUnitAndPricing.TabPages.Add(this.tabPagePerformance);
            }
            if (this.m_bShowPricing)
            {
                this.priceControl1.Initialize(DECConfiguration, oConfigApp);
                this.tabControlUnitAndPricing.TabPages.Add(this.tabPagePricing);
            }
            if (this.m_bShowCustomerPricing)
            {
                // With an empty configured name, the current caption is kept.
                if (!String.IsNullOrEmpty(DECConfiguration.AppConfig.CustomerPricingTabName))
                {
                    this.CustomerPricingTabName = DECConfiguration.AppConfig.CustomerPricingTabName;
                }
                this.customerPriceControl1.Initialize(DECConfiguration, oConfigApp, Quote, false);
                this.tabControlUnitAndPricing.TabPages.Add(this.tabPageCustomerPricing);
            }
            if (this.m_bShowDescription)
            {
                this.descriptionControl1.Initialize(DECConfiguration, oConfigApp, false);
                this.tabControlUnitAndPricing.TabPages.Add(this.tabPageDescription);
            }
        }

        /// <summary>
        /// The unit tree is built again when the units may have changed (RefreshUnits or BuildUnitTree); the tabs
        /// are refreshed each time.
        /// </summary>
        public void RefreshData(bool RefreshUnits, bool BuildUnitTree)
        {
            // The tree is also built while it has no nodes, so the first RefreshData fills it even
            // when both flags are false.
            if (RefreshUnits || BuildUnitTree || this.treeViewUnits.Nodes.Count == 0)
            {
                this.BuildTree();
            }
            if (this.m_bShowPerformance) this.performanceControl1.RefreshData();
            if (this.m_bShowPricing) this.priceControl1.RefreshData();
            if (this.m_bShowCustomerPricing) this.customerPriceControl1.BeginLoadCustomerPricing(true);
            if (this.m_bShowDescription) this.descriptionControl1.RefreshData();
        }

        #region Buttons

        public void EnableAddButton(bool Enable) { this.btnAdd.Enabled = Enable; }
        public void EnableChangeButton(bool Enable) { this.btnChange.Enabled = Enable; }
        public void EnableDeleteButton(bool Enable) { this.btnDelete.Enabled = Enable; }
        public void EnableDeleteGrillesButton(bool Enable) { this.btnGrilles.Enabled = Enable; }
        public void ShowGrillesButton(bool Show) { this.btnGrilles.Visible = Show; }

        /// <summary>
        /// Only the Add button has a tooltip that can be set from outside.
        /// </summary>
        public void SetAddButtonToolTip(string ToolTip)
        {
            this.toolTip1.SetToolTip(this.btnAdd, ToolTip);
        }

        /// <summary>
        /// Shared by the buttons: nothing happens when there are no subscribers or while NoEvents
        /// is true.
        /// </summary>
        private void Raise(EventHandler Handler)
        {
            if (Handler != null && !this.NoEvents)
            {
                Handler(this, EventArgs.Empty);
            }
        }

        private void btnAdd_Click(object sender, EventArgs e) { this.Raise(this.AddUnit); }
        private void btnChange_Click(object sender, EventArgs e) { this.Raise(this.ChooseUnit); }
        private void btnDelete_Click(object sender, EventArgs e) { this.Raise(this.DeleteUnit); }
        private void btnGrilles_Click(object sender, EventArgs e) { this.Raise(this.GrillesUnit); }
        private void btnSelectAll_Click(object sender, EventArgs e) { this.Raise(this.SelectAllUnits); }

        #endregion

        #region Unit tree

        /// <summary>
        /// Throws before Initialize, because the configuration is still null then.
        /// </summary>
        private AWindowGroup WindowGroup
        {
            get { return this.m_oDECConfiguration.WindowGroup; }
        }

        /// <summary>
        /// The group's units under "Units" (a windowset's windows under it when it has more than one), its wrapping
        /// lines under "Wrapping", and its mulls by orientation. The selected node is chosen again by its object.
        /// </summary>
        private void BuildTree()
        {
            // The nodes are rebuilt from scratch, so the previous selection is remembered by its
            // Tag object and found again with FindNode, which compares through Equals.
            object oSelected = this.treeViewUnits.SelectedNode != null ? this.treeViewUnits.SelectedNode.Tag : null;
            bool bSelecting = this.m_bSelecting;
            // Guarding here keeps the Clear and the reselection below from raising selection
            // events, even when the old object is gone and nothing ends up selected.
            this.m_bSelecting = true;
            this.treeViewUnits.BeginUpdate();
            try
            {
                this.treeViewUnits.Nodes.Clear();
                TreeNode oUnits = this.treeViewUnits.Nodes.Add(Strings.Units);
                // The shared AllUnits object marks the root node so AfterSelect can tell it apart
                // from every data node.
                oUnits.Tag = AllUnits;
                // The counter advances for every windowset, named or not, so unnamed sets keep
                // their position number. For sets named "", "Front", "" the labels are Unit 1,
                // Front, Unit 3.
                int iUnit = 1;
                foreach (AWindowset oWindowSet in this.WindowGroup.WindowSets)
                {
                    TreeNode oSetNode = oUnits.Nodes.Add(String.IsNullOrEmpty(oWindowSet.Name) ? BusinessLogic.Resources.Strings.Unit + " " + iUnit : oWindowSet.Name);
                    oSetNode.Tag = oWindowSet;
                    List<AWindow> oWindows = GetSelectableWindows(oWindowSet);
                    // Child nodes appear only with two or more selectable windows. Otherwise the
                    // windowset node stands for its single window.
                    if (oWindows.Count > 1)
                    {
                        for (int i = 0; i < oWindows.Count; i++)
                        {
                            // Subunits shown separately use their display name; other windows use
                            // their position in the selectable list. For [window, subunit], the
                            // labels are Unit 1 and the subunit's display name.
                            string sName = oWindows[i].IsSubUnit ? oWindows[i].SubUnitDisplayName : BusinessLogic.Resources.Strings.Unit + " " + (i + 1);
                            oSetNode.Nodes.Add(sName).Tag = oWindows[i];
                        }
                    }
                    iUnit++;
                }

                MullWindowGroupList oLines = this.WindowGroup.mullWindowGroups;
                // The mull sections sit inside this check too, so without wrapping lines no mull
                // nodes are built.
                if (oLines != null && oLines.Count > 0)
                {
                    TreeNode oWrapping = this.treeViewUnits.Nodes.Add(Strings.Wrapping);
                    List<Mull> oVertical = new List<Mull>(), oHorizontal = new List<Mull>();
                    for (int i = 0; i < oLines.Count; i++)
                    {
                        oWrapping.Nodes.Add(string.Format(BusinessLogic.Resources.Strings.LineItemNumber, i + 1)).Tag = oLines[i];
                        foreach (Mull oMull in oLines[i].Mulls)
                        {
                            (oMull.MullOrientation == MullOrientations.Vertical ? oVertical : oHorizontal).Add(oMull);
                        }
                    }
                    this.AddMullNodes(Strings.VerticalMulls, oVertical);
                    this.AddMullNodes(Strings.HorizontalMulls, oHorizontal);
                }

                this.treeViewUnits.ExpandAll();
                this.treeViewUnits.SelectedNode = this.FindNode(this.treeViewUnits.Nodes, oSelected);
            }
            finally
            {
                // The finally block ends the update and restores the guard even when building
                // throws.
                this.treeViewUnits.EndUpdate();
                this.m_bSelecting = bSelecting;
            }
        }

        /// <summary>
        /// Adds a top-level header only when the list has mulls. The header's Tag stays null, so
        /// clicking it selects nothing.
        /// </summary>
        private void AddMullNodes(string Text, List<Mull> Mulls)
        {
            if (Mulls.Count > 0)
            {
                TreeNode oNode = this.treeViewUnits.Nodes.Add(Text);
                for (int i = 0; i < Mulls.Count; i++)
                {
                    oNode.Nodes.Add(BusinessLogic.Resources.Strings.Mull + " " + (i + 1)).Tag = Mulls[i];
                }
            }
        }

        /// <summary>A windowset's windows and the subunits shown separately, as the questions take them.</summary>
        private static List<AWindow> GetSelectableWindows(AWindowset WindowSet)
        {
            // Windows are listed depth first, each window before its subunits. The tree, the IDs
            // and the single-window lookup in SelectWindows all rely on this one order.
            List<AWindow> oWindows = new List<AWindow>();
            foreach (AWindow oWindow in WindowSet.Windows)
            {
                AddSelectableWindow(oWindow, oWindows);
            }
            return oWindows;
        }

        private static void AddSelectableWindow(AWindow Window, List<AWindow> Windows)
        {
            // A subunit that is not shown separately is left out, but its own subunits are still
            // visited and can be listed.
            if (!Window.IsSubUnit || Window.SubUnitShownSeparate)
            {
                Windows.Add(Window);
            }
            if (Window.SubUnits != null)
            {
                foreach (AWindow oSubUnit in Window.SubUnits)
                {
                    AddSelectableWindow(oSubUnit, Windows);
                }
            }
        }

        private static List<Guid> GetIDs(List<AWindow> Windows)
        {
            return Windows.ConvertAll(w => w.ID);
        }

        /// <summary>
        /// Searches depth first and returns the first node whose Tag equals the given object. A
        /// null Tag returns null, which clears the highlight in ShowSelectedNode.
        /// </summary>
        private TreeNode FindNode(TreeNodeCollection Nodes, object Tag)
        {
            if (Tag == null) return null;
            foreach (TreeNode oNode in Nodes)
            {
                if (Tag.Equals(oNode.Tag)) return oNode;
                TreeNode oFound = this.FindNode(oNode.Nodes, Tag);
                if (oFound != null) return oFound;
            }
            return null;
        }

        private void treeViewUnits_AfterSelect(object sender, TreeViewEventArgs e)
        {
            // Ignores selections made by this code itself.
            if (this.m_bSelecting || e.Node == null) return;

            if (e.Node.Tag is AWindowset)
            {
                // A windowset node passes null IDs, which SelectWindows expands to all of that
                // set's selectable windows.
                this.SelectWindows((AWindowset)e.Node.Tag, null, UnitAndPricingInitiatingControls.UnitTree);
            }
            else if (e.Node.Tag is AWindow)
            {
                AWindow oWindow = (AWindow)e.Node.Tag;
                // A window node's parent is always its windowset node, because BuildTree adds
                // window nodes only under windowset nodes.
                this.SelectWindows((AWindowset)e.Node.Parent.Tag, new List<Guid> { oWindow.ID }, UnitAndPricingInitiatingControls.UnitTree);
            }
            else if (e.Node.Tag is AMullWindowGroup)
            {
                this.SelectWrappingLine(((AMullWindowGroup)e.Node.Tag).ID, UnitAndPricingInitiatingControls.UnitTree);
            }
            else if (e.Node.Tag is Mull)
            {
                this.SelectMulls(new List<Guid> { ((Mull)e.Node.Tag).MullID }, UnitAndPricingInitiatingControls.UnitTree);
            }
            else if (e.Node.Tag == AllUnits)
            {
                this.SelectAll(UnitAndPricingInitiatingControls.UnitTree);
            }
        }

        private void treeViewUnits_KeyDown(object sender, KeyEventArgs e)
        {
            // Other keys are not forwarded, and nothing is forwarded while NoEvents is true.
            if ((e.KeyCode == Keys.F6 || e.KeyCode == Keys.F7 || e.KeyCode == Keys.F8) && this.UserKeyDown != null && !this.NoEvents)
            {
                this.UserKeyDown(e.KeyCode);
            }
        }

        #endregion

        #region Selection

        /// <summary>Shows the node of the first of the objects that has one, without raising the selection again.</summary>
        private void ShowSelectedNode(params object[] Tags)
        {
            // The ?? operator stops the search once a node is found, so earlier objects win over
            // later ones. With no objects, or none that has a node, the highlight is cleared, and
            // no event fires in either case.
            bool bSelecting = this.m_bSelecting;
            this.m_bSelecting = true;
            try
            {
                TreeNode oNode = null;
                foreach (object oTag in Tags)
                {
                    oNode = oNode ?? this.FindNode(this.treeViewUnits.Nodes, oTag);
                }
                this.treeViewUnits.SelectedNode = oNode;
            }
            finally
            {
                this.m_bSelecting = bSelecting;
            }
        }

        /// <summary>A windowset's windows (all of them when WindowIDs is null).</summary>
        private void SelectWindows(AWindowset WindowSet, List<Guid> WindowIDs, UnitAndPricingInitiatingControls InitiatingControl)
        {
            // A null WindowSet yields empty lists, and the event is raised with nothing selected.
            List<AWindowset> oWindowSets = new List<AWindowset>();
            if (WindowSet != null)
            {
                oWindowSets.Add(WindowSet);
            }
            if (WindowIDs == null)
            {
                // Null IDs mean every selectable window of the set, in tree order.
                WindowIDs = WindowSet != null ? GetIDs(GetSelectableWindows(WindowSet)) : new List<Guid>();
            }
            // The window node is tried only for exactly one ID. It exists only when the set has
            // several selectable windows; otherwise the windowset node is highlighted.
            this.ShowSelectedNode(WindowIDs.Count == 1 && WindowSet != null ? GetSelectableWindows(WindowSet).Find(w => w.ID == WindowIDs[0]) : null, WindowSet);
            this.RaiseSelectUnit(oWindowSets, WindowIDs, InitiatingControl);
        }

        private void RaiseSelectUnit(List<AWindowset> WindowSets, List<Guid> WindowIDs, UnitAndPricingInitiatingControls InitiatingControl)
        {
            // The performance tab is skipped when it started the selection, so its own pick is not
            // sent back to it.
            if (this.m_bShowPerformance && InitiatingControl != UnitAndPricingInitiatingControls.Performance)
            {
                this.performanceControl1.SetSelectedWindows(WindowSets, WindowIDs);
            }
            if (this.SelectUnit != null && !this.NoEvents)
            {
                this.SelectUnit(WindowSets, WindowIDs, InitiatingControl);
            }
        }

        /// <summary>
        /// Collects every windowset and the selectable window IDs of each, in tree order, and
        /// highlights the root node.
        /// </summary>
        private void SelectAll(UnitAndPricingInitiatingControls InitiatingControl)
        {
            List<AWindowset> oWindowSets = new List<AWindowset>();
            List<Guid> oWindowIDs = new List<Guid>();
            foreach (AWindowset oWindowSet in this.WindowGroup.WindowSets)
            {
                oWindowSets.Add(oWindowSet);
                oWindowIDs.AddRange(GetIDs(GetSelectableWindows(oWindowSet)));
            }
            this.ShowSelectedNode(AllUnits);
            this.RaiseSelectUnit(oWindowSets, oWindowIDs, InitiatingControl);
        }

        private void SelectWrappingLine(Guid MullWindowGroupID, UnitAndPricingInitiatingControls InitiatingControl)
        {
            // An ID with no matching line clears the highlight, but the ID is still passed to the
            // performance tab and to the event.
            this.ShowSelectedNode(this.WindowGroup.mullWindowGroups == null ? null : FindLine(this.WindowGroup.mullWindowGroups, MullWindowGroupID));
            if (this.m_bShowPerformance && InitiatingControl != UnitAndPricingInitiatingControls.Performance)
            {
                this.performanceControl1.SetSelectedWrapping(MullWindowGroupID);
            }
            if (this.SelectWrapping != null && !this.NoEvents)
            {
                this.SelectWrapping(MullWindowGroupID, InitiatingControl);
            }
        }

        /// <summary>
        /// Linear scan that returns the first line with the ID, or null.
        /// </summary>
        private static AMullWindowGroup FindLine(MullWindowGroupList Lines, Guid ID)
        {
            foreach (AMullWindowGroup oLine in Lines)
            {
                if (oLine.ID == ID) return oLine;
            }
            return null;
        }

        private void SelectMulls(List<Guid> MullIDs, UnitAndPricingInitiatingControls InitiatingControl)
        {
            AWindowset oWindowSet;
            // A single mull has its node highlighted, while several mulls clear the highlight. The
            // windowset found is not used here.
            this.ShowSelectedNode(MullIDs.Count == 1 ? this.WindowGroup.FindMullByID(MullIDs[0], out oWindowSet) : null);
            if (this.m_bShowPerformance && InitiatingControl != UnitAndPricingInitiatingControls.Performance)
            {
                this.performanceControl1.SetSelectedMulls(MullIDs);
            }
            if (this.SelectMull != null && !this.NoEvents)
            {
                this.SelectMull(MullIDs, InitiatingControl);
            }
        }

        /// <summary>
        /// Only clears the tree highlight; no event is raised.
        /// </summary>
        public void ClearSelections()
        {
            this.ShowSelectedNode();
        }

        /// <summary>
        /// These public setters pass None as the initiator, so the performance tab is updated and
        /// the event is raised as well.
        /// </summary>
        public void SelectAllWindows()
        {
            this.SelectAll(UnitAndPricingInitiatingControls.None);
        }

        public void SelectAllWindowsForWS(AWindowset WindowSet)
        {
            this.SelectWindows(WindowSet, null, UnitAndPricingInitiatingControls.None);
        }

        public void SetSelectedWindowSet(Guid WindowSetID)
        {
            // When the lookup yields null, nothing is selected or raised.
            AWindowset oWindowSet = this.WindowGroup.WindowSets[WindowSetID];
            if (oWindowSet != null)
            {
                this.SelectWindows(oWindowSet, null, UnitAndPricingInitiatingControls.None);
            }
        }

        /// <summary>An empty WindowID selects all of the windowset's windows.</summary>
        public void SetSelectedWindow(AWindowset WindowSet, Guid WindowID)
        {
            // Guid.Empty becomes null IDs, which select every selectable window of the set.
            this.SelectWindows(WindowSet, WindowID == Guid.Empty ? null : new List<Guid> { WindowID }, UnitAndPricingInitiatingControls.None);
        }

        public void SetSelectedWrapping(Guid MullWindowGroupID)
        {
            this.SelectWrappingLine(MullWindowGroupID, UnitAndPricingInitiatingControls.None);
        }

        public void SetSelectedMull(Guid MullID)
        {
            this.SelectMulls(new List<Guid> { MullID }, UnitAndPricingInitiatingControls.None);
        }

        /// <summary>
        /// The drawing's selection: the units, or the mulls when the latest pick is a mull. Without MultiSelect only
        /// the latest pick counts.
        /// </summary>
        public void SetSelectedImages(List<Guid> SelectedIDs, Guid LatestSelection)
        {
            AWindowset oWindowSet;
            // Without MultiSelect only the latest pick is kept. For [A, B] with latest B, only [B]
            // is used. If there is no latest pick, the whole list is used either way.
            List<Guid> oIDs = this.m_bMultiSelect || LatestSelection == Guid.Empty ? SelectedIDs : new List<Guid> { LatestSelection };
            // Only the latest pick decides between mulls and units. In the mull case, IDs that are
            // not mulls are dropped.
            if (LatestSelection != Guid.Empty && this.WindowGroup.FindMullByID(LatestSelection, out oWindowSet) != null)
            {
                this.SelectMulls(oIDs.FindAll(id => this.WindowGroup.FindMullByID(id, out oWindowSet) != null), UnitAndPricingInitiatingControls.None);
                return;
            }

            List<AWindowset> oWindowSets = new List<AWindowset>();
            List<Guid> oWindowIDs = new List<Guid>();
            // IDs that are not windows are dropped. Windowsets are collected once each, in the
            // order first seen.
            foreach (Guid gID in oIDs)
            {
                if (this.WindowGroup.FindWindowByID(gID, out oWindowSet) != null)
                {
                    oWindowIDs.Add(gID);
                    if (oWindowSet != null && !oWindowSets.Contains(oWindowSet))
                    {
                        oWindowSets.Add(oWindowSet);
                    }
                }
            }
            // With one windowset, SelectWindows can highlight a single window or the set. With
            // none or several, the highlight is cleared and the collected lists are raised as they
            // are, possibly empty.
            if (oWindowSets.Count == 1)
            {
                this.SelectWindows(oWindowSets[0], oWindowIDs, UnitAndPricingInitiatingControls.None);
            }
            else
            {
                this.ShowSelectedNode();
                this.RaiseSelectUnit(oWindowSets, oWindowIDs, UnitAndPricingInitiatingControls.None);
            }
        }

        /// <summary>The window (or windowset) that holds the dimension.</summary>
        public void SelectDimension(Dimension d)
        {
            // Tries the window that holds the dimension first, then its windowset. If neither is
            // found, nothing happens.
            AWindow oWindow = BusinessLogicDEC.GetWindowForDimension(d, this.WindowGroup);
            if (oWindow != null && oWindow.ParentWindowset != null)
            {
                this.SetSelectedWindow(oWindow.ParentWindowset, oWindow.ID);
            }
            else
            {
                AWindowset oWindowSet = BusinessLogicDEC.GetWindowSetForDimension(d, this.WindowGroup);
                if (oWindowSet != null)
                {
                    this.SelectWindows(oWindowSet, null, UnitAndPricingInitiatingControls.None);
                }
            }
        }

        /// <summary>Selects the first windowset with a dimension the user can still answer.</summary>
        public bool SelectFirstWindowSetThatNeedsDimensions()
        {
            // Goes through the windowsets in collection order. Returns false and selects nothing
            // when no set has an open dimension.
            foreach (AWindowset oWindowSet in this.WindowGroup.WindowSets)
            {
                if (HasActiveAndUnanswered(oWindowSet.Dimensions))
                {
                    this.SelectWindows(oWindowSet, null, UnitAndPricingInitiatingControls.None);
                    return true;
                }
            }
            return false;
        }

        /// <summary>A visible, unlocked dimension without a value (-1), or without an answer in a list.</summary>
        private static bool HasActiveAndUnanswered(DimensionList Dimensions)
        {
            foreach (Dimension oDimension in Dimensions)
            {
                if (oDimension.Visible && !oDimension.Locked)
                {
                    // A free numeric value of -1 counts as unanswered. Question types other than
                    // FreeNumeric and List never count.
                    if (oDimension.QuestionType == QuestionTypes.FreeNumeric && oDimension.Value == -1)
                        return true;
                    if (oDimension.QuestionType == QuestionTypes.List && (oDimension.CurrentAnswer == null || oDimension.CurrentAnswer.IsBlankAnswer()))
                        return true;
                }
            }
            return false;
        }

        public void FocusOnUnitTree()
        {
            // Switches to the units tab before focusing the tree. Any exception from Focus is
            // ignored.
            this.tabControlUnitAndPricing.SelectedTab = this.tabPageUnits;
            try
            {
                this.treeViewUnits.Focus();
            }
            catch { }
        }

        public void FocusOnPerformance()
        {
            // Does nothing when the performance tab is hidden.
            if (this.m_bShowPerformance)
            {
                this.tabControlUnitAndPricing.SelectedTab = this.tabPagePerformance;
                this.performanceControl1.FocusOnPerformance();
            }
        }

        private void performanceControl1_SelectUnit(List<AWindowset> WindowSets, List<Guid> WindowIDs)
        {
            // The highlight goes to the windowset only when exactly one is selected. The IDs are
            // passed on unchanged, without the expansion SelectWindows would do.
            this.ShowSelectedNode(WindowSets.Count == 1 ? WindowSets[0] : null);
            this.RaiseSelectUnit(WindowSets, WindowIDs, UnitAndPricingInitiatingControls.Performance);
        }

        private void performanceControl1_SelectMull(List<Guid> MullIDs)
        {
            this.SelectMulls(MullIDs, UnitAndPricingInitiatingControls.Performance);
        }

        private void performanceControl1_SelectWrapping(Guid MullWindowGroupID)
        {
            // An empty line ID from the performance tab is ignored.
            if (MullWindowGroupID != Guid.Empty)
            {
                this.SelectWrappingLine(MullWindowGroupID, UnitAndPricingInitiatingControls.Performance);
            }
        }

        #endregion
    }
}
