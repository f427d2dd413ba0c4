/*
 * A tabbed WinForms control that hosts one editor page for each part of a stained-glass unit and
 * coordinates those pages. Initialize puts the unit, render control and data access on the static
 * SGHelper; ReloadAll then initializes every page and rebuilds the tab strip from the
 * configuration options and the parts that exist. Child page events come back to handlers here.
 * They regenerate geometry on the unit, hand its containers to the render control while keeping
 * layer visibility, reload the affected pages and raise PartsChanged. UpdateLimitations gathers
 * validation errors across the parts, and FocusQA switches to the page that owns a selected image
 * or a named part.
 */
using System;
using System.Collections;
using System.Data;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using System.Text.RegularExpressions;
using WeltaRia;
using WeltaRia.DEC;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using WeltaRia.Data;

namespace WeltaRia.DEC {

    /// <summary>
    /// The host for the part editor pages. It shares all unit state with them through SGHelper
    /// rather than holding its own copy, so SGHelper must be filled by Initialize before any page
    /// is reloaded or any handler runs.
    /// </summary>
    public class SGQuestionWindow : UserControl {

        private Panel pnlMain;
        private SGSpacer sgSpacer1;
        private SGClusterLayer sgClusterLayer1;
        private SGGlassLayer sgGlassLayer1;
        private SGCommon sgCommon1;
        private SGCaming sgCaming1;
        private SGBox sgBox1;
        private SGBacker sgBacker1;
        /// <summary>
        /// Written only by ResetTabs, which stores the index that stays selected after it has
        /// walked the tabs.
        /// </summary>
        private int TabStripPanelSelectedIndex;
        private System.ComponentModel.Container components = null;
        /// <summary>
        /// Box width and heartline offset as decimals, cached by OnBoxTypeChanged.
        /// OnConstructionLineChanged needs both to be above zero before it draws. Standard units
        /// also need a positive width before glass can be generated.
        /// </summary>
        private float fBoxWidth = 0;
        private float fBoxHeartlineOffset = 0;
        /// <summary>
        /// Caming width and heartline offset cached by OnCamingWidthChanged. GenerateGlass receives
        /// them, and they set the render control's CloseTolerance. For units other than TDU, glass
        /// generation is refused while the width is zero or negative, unless caming is excluded.
        /// </summary>
        private float fCamingWidth = 0;
        private float fCamingHeartlineOffset = 0;

        /// <summary>
        /// Remembered box colour, so OnSpacerTypeChanged can regenerate the box in the same colour.
        /// It stays Color.Empty until ReloadAll finds an existing box or a box is generated.
        /// </summary>
        private Color BoxColor = Color.Empty;

        /// <summary>
        /// True when the unit already had glass layers at the last ReloadAll. The glass page
        /// receives it on Initialize and on every Reload.
        /// </summary>
        private bool bGlassAlreadyDrawn = false;
        /// <summary>
        /// Gate for redrawing the box after a spacer change. ReloadAll sets it to true, and the
        /// spacer page can change it through its ResetBox event.
        /// </summary>
        private bool bResetBox;
        /// <summary>
        /// Reset to false before glass generation. The results are applied only while it is still
        /// false after GenerateGlass returns.
        /// </summary>
        private bool bGenerationCancelled = false;

        /// <summary>
        /// Position of each page in tcMain, recorded by ReloadAll as each page is added. The
        /// positions depend on which pages were shown, so FocusQA and the generate handlers must
        /// read them, never fixed numbers. A page that is not added keeps the value it had before.
        /// </summary>
        private int iTabCommon;
        private int iTabBacker;
        private int iTabSpacer;
        private int iTabBox;
        private int iTabCaming;
        private int iTabGroove;
        private int iTabCluster;
        private int iTabGlass;

        /// <summary>
        /// Raised after any edit that changes the unit's parts, once the redraw and page reloads
        /// are done.
        /// </summary>
        public delegate void OnPartsChanged();
        public event OnPartsChanged PartsChanged;

        /// <summary>
        /// Passes on the caming page's request, including its flag for whether the database should
        /// be checked.
        /// </summary>
        public delegate void OnPartsChangedDb(bool CheckDatabase);
        public event OnPartsChangedDb PartsChangedDb;

        /// <summary>
        /// Progress text for the host. Every child page's own UpdateStatus is sent through here as
        /// well.
        /// </summary>
        public delegate void OnUpdateStatus(string status);
        public event OnUpdateStatus UpdateStatus;
        private SGGroove sgGroove1;
        private TabControl tcMain;
        private TabPage tpCaming;
        private TabPage tpCommon;
        private TabPage tpBacker;
        private TabPage tpSpacer;
        private TabPage tpChannel;
        private TabPage tpComponent;
        private TabPage tpGlass;
        private TabPage tpGrooves;
        private SGTitleBlock sgTitleBlock1;
        private TabPage tpTitleBlock;
        private int iTabTitleBlock;

        /// <summary>
        /// Raised when the grooves page asks for the limitations to be checked again.
        /// </summary>
        public event EventHandler UpdateLimitationsRequested;

        /// <summary>
        /// Builds the layout, then subscribes to the events of each child page except the grooves
        /// page, whose events are wired inside InitializeComponent. All status events go through
        /// GetStatus, so the host only needs to listen to this control's UpdateStatus.
        /// </summary>
        public SGQuestionWindow() {
            InitializeComponent();

            this.tcMain.Selected           += new TabControlEventHandler(this.OnACTITabSelect);

            this.sgBacker1.BackerPartNumberChanged += new SGBacker.OnBackerPartNumberChanged(this.OnBackerPartNumberChanged);
            this.sgBacker1.UpdateStatus            += new SGBacker.OnUpdateStatus(this.GetStatus);

            this.sgCommon1.PartNumberChanged     += new SGCommon.OnPartNumberChanged(this.OnGlassPartNumberChanged);
            this.sgCommon1.ConfChanged           += new SGCommon.OnConfChanged(this.OnConfChanged);
            this.sgCommon1.UpdateStatus          += new SGCommon.OnUpdateStatus(this.GetStatus);

            this.sgSpacer1.SpacerTypeChanged   += new SGSpacer.OnSpacerTypeChanged(this.OnSpacerTypeChanged);
            this.sgSpacer1.ResetBox            += new SGSpacer.OnResetBox(this.OnResetBox);
            this.sgSpacer1.BtnGenerateSpacerClicked += new SGSpacer.OnBtnGenerateSpacerClicked(this.OnBtnGenerateSpacerClicked);
            this.sgSpacer1.UpdateStatus        += new SGSpacer.OnUpdateStatus(this.GetStatus);

            this.sgBox1.BoxTypeChanged         += new SGBox.OnBoxTypeChanged(this.OnBoxTypeChanged);
            this.sgBox1.BtnGenerateBoxClicked   += new SGBox.OnBtnGenerateBoxClicked(this.OnBtnGenerateBoxClicked);
            this.sgBox1.UpdateStatus           += new SGBox.OnUpdateStatus(this.GetStatus);

            this.sgCaming1.CamingWidthChanged      += new SGCaming.OnCamingWidthChanged(this.OnCamingWidthChanged);
            this.sgCaming1.UpdateStatus            += new SGCaming.OnUpdateStatus(this.GetStatus);
            this.sgCaming1.ConstructionLineChanged += new SGCaming.OnConstructionLineChanged(this.OnConstructionLineChanged);
            this.sgCaming1.PartsChangedDb          += new SGCaming.OnPartsChangedDb(this.UpdatePartsChanged);

            this.sgGlassLayer1.GlassModifiedRefresh    += new SGGlassLayer.OnGlassModifiedRefresh(this.OnGlassModifiedRefresh);
            this.sgGlassLayer1.PiecePartNumberChanged  += new SGGlassLayer.OnPiecePartNumberChanged(this.OnPiecePartNumberChanged);
            this.sgGlassLayer1.LayerPartNumberChanged  += new SGGlassLayer.OnLayerPartNumberChanged(this.OnLayerPartNumberChanged);
            this.sgGlassLayer1.BtnGenerateGlassClicked += new SGGlassLayer.OnBtnGenerateGlassClicked(this.OnBtnGenerateGlassClicked);
            this.sgGlassLayer1.UpdateStatus            += new SGGlassLayer.OnUpdateStatus(this.GetStatus);

            this.sgClusterLayer1.ClusterModified       += new SGClusterLayer.OnClusterModified(this.OnClusterModified);
            this.sgClusterLayer1.UpdateStatus          += new SGClusterLayer.OnUpdateStatus(this.GetStatus);

            this.sgTitleBlock1.UpdateStatus += new SGTitleBlock.OnUpdateStatus(this.GetStatus);
        }

        /// <summary>
        /// Forwards the caming page's PartsChangedDb to subscribers of this control, keeping its
        /// CheckDatabase flag.
        /// </summary>
        private void UpdatePartsChanged(bool CheckDatabase) {
            this.PartsChangedDb(CheckDatabase);
        }

        /// <summary>
        /// Gathers status text from all child pages into this control's single UpdateStatus event.
        /// </summary>
        private void GetStatus(string status) {
            this.UpdateStatus(status);
        }

        /// <summary>
        /// Standard dispose pattern. The designer container is released only on an explicit
        /// dispose, not during finalization.
        /// </summary>
        protected override void Dispose( bool disposing ) {
            if( disposing ) {
                if(components != null ) {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        /// <summary>
        /// Designer layout: it creates the pages, puts each editor control inside its TabPage, and
        /// applies the localized resources. The page order set here does not last, because
        /// ReloadAll clears tcMain and adds the pages again according to configuration.
        /// </summary>
        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SGQuestionWindow));
            this.sgCommon1 = new WeltaRia.DEC.SGCommon();
            this.sgGlassLayer1 = new WeltaRia.DEC.SGGlassLayer();
            this.sgClusterLayer1 = new WeltaRia.DEC.SGClusterLayer();
            this.sgSpacer1 = new WeltaRia.DEC.SGSpacer();
            this.sgCaming1 = new WeltaRia.DEC.SGCaming();
            this.sgBox1 = new WeltaRia.DEC.SGBox();
            this.pnlMain = new System.Windows.Forms.Panel();
            this.tcMain = new System.Windows.Forms.TabControl();
            this.tpCommon = new System.Windows.Forms.TabPage();
            this.tpBacker = new System.Windows.Forms.TabPage();
            this.sgBacker1 = new WeltaRia.DEC.SGBacker();
            this.tpSpacer = new System.Windows.Forms.TabPage();
            this.tpChannel = new System.Windows.Forms.TabPage();
            this.tpComponent = new System.Windows.Forms.TabPage();
            this.tpCaming = new System.Windows.Forms.TabPage();
            this.tpGlass = new System.Windows.Forms.TabPage();
            this.sgGroove1 = new WeltaRia.DEC.SGGroove();
            this.sgTitleBlock1 = new WeltaRia.DEC.SGTitleBlock();
            this.tpTitleBlock = new System.Windows.Forms.TabPage();
            this.tpGrooves = new System.Windows.Forms.TabPage();
            this.pnlMain.SuspendLayout();
            this.tcMain.SuspendLayout();
            this.tpCommon.SuspendLayout();
            this.tpBacker.SuspendLayout();
            this.tpSpacer.SuspendLayout();
            this.tpChannel.SuspendLayout();
            this.tpComponent.SuspendLayout();
            this.tpCaming.SuspendLayout();
            this.tpGlass.SuspendLayout();
            this.tpTitleBlock.SuspendLayout();
            this.SuspendLayout();
            // 
            // sgCommon1
            // 
            this.sgCommon1.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.sgCommon1, "sgCommon1");
            this.sgCommon1.Name = "sgCommon1";
            // 
            // sgGlassLayer1
            // 
            resources.ApplyResources(this.sgGlassLayer1, "sgGlassLayer1");
            this.sgGlassLayer1.Name = "sgGlassLayer1";
            // 
            // sgClusterLayer1
            // 
            resources.ApplyResources(this.sgClusterLayer1, "sgClusterLayer1");
            this.sgClusterLayer1.Name = "sgClusterLayer1";
            // 
            // sgSpacer1
            // 
            resources.ApplyResources(this.sgSpacer1, "sgSpacer1");
            this.sgSpacer1.Name = "sgSpacer1";
            // 
            // sgCaming1
            // 
            resources.ApplyResources(this.sgCaming1, "sgCaming1");
            this.sgCaming1.Name = "sgCaming1";
            // 
            // sgBox1
            // 
            resources.ApplyResources(this.sgBox1, "sgBox1");
            this.sgBox1.Name = "sgBox1";
            // 
            // pnlMain
            // 
            this.pnlMain.Controls.Add(this.tcMain);
            resources.ApplyResources(this.pnlMain, "pnlMain");
            this.pnlMain.Name = "pnlMain";
            // 
            // tcMain
            // 
            this.tcMain.Controls.Add(this.tpCommon);
            this.tcMain.Controls.Add(this.tpBacker);
            this.tcMain.Controls.Add(this.tpSpacer);
            this.tcMain.Controls.Add(this.tpChannel);
            this.tcMain.Controls.Add(this.tpComponent);
            this.tcMain.Controls.Add(this.tpCaming);
            this.tcMain.Controls.Add(this.tpGrooves);
            this.tcMain.Controls.Add(this.tpGlass);
            this.tcMain.Controls.Add(this.tpTitleBlock);
            resources.ApplyResources(this.tcMain, "tcMain");
            this.tcMain.Name = "tcMain";
            this.tcMain.SelectedIndex = 0;
            // 
            // tpCommon
            // 
            this.tpCommon.Controls.Add(this.sgCommon1);
            resources.ApplyResources(this.tpCommon, "tpCommon");
            this.tpCommon.Name = "tpCommon";
            // 
            // tpBacker
            // 
            this.tpBacker.Controls.Add(this.sgBacker1);
            resources.ApplyResources(this.tpBacker, "tpBacker");
            this.tpBacker.Name = "tpBacker";
            // 
            // sgBacker1
            // 
            resources.ApplyResources(this.sgBacker1, "sgBacker1");
            this.sgBacker1.Name = "sgBacker1";
            // 
            // tpSpacer
            // 
            this.tpSpacer.Controls.Add(this.sgSpacer1);
            resources.ApplyResources(this.tpSpacer, "tpSpacer");
            this.tpSpacer.Name = "tpSpacer";
            // 
            // tpChannel
            // 
            this.tpChannel.Controls.Add(this.sgBox1);
            resources.ApplyResources(this.tpChannel, "tpChannel");
            this.tpChannel.Name = "tpChannel";
            // 
            // tpComponent
            // 
            this.tpComponent.Controls.Add(this.sgClusterLayer1);
            resources.ApplyResources(this.tpComponent, "tpComponent");
            this.tpComponent.Name = "tpComponent";
            // 
            // tpCaming
            // 
            this.tpCaming.Controls.Add(this.sgCaming1);
            resources.ApplyResources(this.tpCaming, "tpCaming");
            this.tpCaming.Name = "tpCaming";
            // 
            // tpGlass
            // 
            this.tpGlass.Controls.Add(this.sgGlassLayer1);
            resources.ApplyResources(this.tpGlass, "tpGlass");
            this.tpGlass.Name = "tpGlass";
            // 
            // sgGroove1
            // 
            resources.ApplyResources(this.sgGroove1, "sgGroove1");
            this.sgGroove1.Name = "sgGroove1";
            this.sgGroove1.SourceGroove = null;
            this.sgGroove1.GrooveTypeSelected += new System.EventHandler<GrooveTypeSelectedEventArgs>(this.sgGroove1_GrooveTypeSelected);
            this.sgGroove1.UpdateLimitationsRequested += new EventHandler(sgGroove1_UpdateLimitationsRequested);
            // 
            // sgTitleBlock1
            // 
            resources.ApplyResources(this.sgTitleBlock1, "sgTitleBlock1");
            this.sgTitleBlock1.Name = "sgTitleBlock1";
            // 
            // tpTitleBlock
            // 
            this.tpTitleBlock.Controls.Add(this.sgTitleBlock1);
            resources.ApplyResources(this.tpTitleBlock, "tpTitleBlock");
            this.tpTitleBlock.Name = "tpTitleBlock";
            // 
            // tpGrooves
            // 
            this.tpGrooves.Controls.Add(this.sgGroove1);
            resources.ApplyResources(this.tpGrooves, "tpGrooves");
            this.tpGrooves.Name = "tpGrooves";
            // 
            // SGQuestionWindow
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlMain);
            this.Name = "SGQuestionWindow";
            this.pnlMain.ResumeLayout(false);
            this.tcMain.ResumeLayout(false);
            this.tpCommon.ResumeLayout(false);
            this.tpBacker.ResumeLayout(false);
            this.tpSpacer.ResumeLayout(false);
            this.tpChannel.ResumeLayout(false);
            this.tpComponent.ResumeLayout(false);
            this.tpCaming.ResumeLayout(false);
            this.tpGlass.ResumeLayout(false);
            this.tpTitleBlock.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Must be called before anything else. It puts the shared references on SGHelper, because
        /// every child page's Initialize in ReloadAll reads them. ConfigurationOptions is replaced
        /// only when the data access returns a MIREVELLibrary; otherwise the options already on
        /// SGHelper stay in use. The ref parameters are only read and never reassigned.
        /// </summary>
        public void Initialize(ref WeltaRia.StainedGlass oSG, ref RenderControl oRD, ref IDataAccess oDA) {
            SGHelper.oDA = oDA;
            SGHelper.oRD = oRD;
            SGHelper.oSG = oSG;
            SGHelper.sBoxChannel = SGHelper.oAppConfig.BoxOrChannelTerm;
            SGHelper.GetUnitTypes();
            SGHelper.GetSGDisplayUnits();

            MIREVELLibrary d = (MIREVELLibrary) SGHelper.oDA.GetLibrary();
            if (d != null)
                SGHelper.ConfigurationOptions = d.GetStainedGlassConfigurationOptions(SGHelper.oSG);

            this.ReloadAll(false);
        }

        /// <summary>
        /// Brings every page into line with the current unit. With ResetPC the render control is
        /// refreshed; without it, only the default layers are shown. The cluster page is
        /// initialized first, then the glass page with bGlassAlreadyDrawn, then the other pages.
        /// After that the tab strip is rebuilt and ResetTabs selects the first page.
        /// </summary>
        public void ReloadAll(bool ResetPC) {
            this.UpdateStatus("Initializing panels ... ");

            this.bResetBox = true;

            if (ResetPC)
                SGHelper.RefreshRD();
            else
                SGHelper.ViewDefaultLayers();

            this.sgClusterLayer1.Initialize();

            // The glass page must know whether glass already exists before it initializes. An
            // empty SGList means the glass has not been generated yet.
            if (SGHelper.oSG.SGList.Count > 0) {
                this.bGlassAlreadyDrawn = true;
            } else {
                this.bGlassAlreadyDrawn = false;
            }
            this.sgGlassLayer1.Initialize(this.bGlassAlreadyDrawn);
            this.sgCommon1.Initialize();
            this.sgBacker1.Initialize();
            this.sgCaming1.Initialize();
            this.sgBox1.Initialize();
            this.sgSpacer1.Initialize();
            this.sgTitleBlock1.Initialize();

            SGHelper.NoImageSelected();

            // A groove object that differs from the one on the page is assigned to the page. When
            // it is the same object, the page is asked to Reload instead.
            if (this.sgGroove1.SourceGroove != SGHelper.oSG.Groove) {
                this.sgGroove1.SourceGroove = SGHelper.oSG.Groove;
            }
            else {
                sgGroove1.Reload();
            }

            // Pages are added in a fixed order. Each index is Count - 1 at the moment of adding.
            // For example, with Common and Backer shown and a backer present, Common gets 0,
            // Backer gets 1, and Spacer gets 2, since an existing backer alone is enough to show
            // the spacer page.
            this.tcMain.TabPages.Clear();

            if (SGHelper.ConfigurationOptions.ShowCommon) {
                this.tcMain.TabPages.Add(this.tpCommon);
                this.iTabCommon = this.tcMain.TabPages.Count - 1;
            }
            if (SGHelper.ConfigurationOptions.ShowBacker) {
                if (SGHelper.oSG.Backer != null) {
                    this.tcMain.TabPages.Add(this.tpBacker);
                    this.iTabBacker = this.tcMain.TabPages.Count - 1;
                }
            }
            if (SGHelper.ConfigurationOptions.ShowSpacer) {
                if (SGHelper.oSG.Spacer != null || SGHelper.oSG.Backer != null) {
                    this.tcMain.TabPages.Add(this.tpSpacer);
                    this.iTabSpacer = this.tcMain.TabPages.Count - 1;
                }
            }
            if (SGHelper.ConfigurationOptions.ShowChannel) {
                if (SGHelper.oSG.Box != null || SGHelper.oSG.Backer != null) {
                    this.tcMain.TabPages.Add(this.tpChannel);
                    this.iTabBox = this.tcMain.TabPages.Count - 1;

                    // The colour is taken from an existing box so that later box regeneration
                    // keeps it.
                    if (SGHelper.oSG.Box != null)
                        this.BoxColor = SGHelper.oSG.Box.LineColor;
                }
            }
            if (SGHelper.ConfigurationOptions.ShowComponent) {
                // The components page appears when clusters exist or the app configuration allows
                // adding them, so an empty unit can still receive its first cluster.
                if (SGHelper.oSG.ClusterList.Count > 0 || SGHelper.oAppConfig.CanAddClusters) {
                    this.tcMain.TabPages.Add(this.tpComponent);
                    this.iTabCluster = this.tcMain.TabPages.Count - 1;
                }
            }
            if (SGHelper.ConfigurationOptions.ShowCaming) {
                if (SGHelper.oSG.Caming != null || SGHelper.oSG.Backer != null || SGHelper.oSG.Spacer != null || SGHelper.oSG.Box != null) {
                    this.tcMain.TabPages.Add(this.tpCaming);
                    this.iTabCaming = this.tcMain.TabPages.Count - 1;
                }
            }
            if (SGHelper.ConfigurationOptions.ShowGrooves) {
                if (SGHelper.oSG.Caming != null || SGHelper.oSG.Backer != null || SGHelper.oSG.Spacer != null || SGHelper.oSG.Box != null) {
                    this.tcMain.TabPages.Add(this.tpGrooves);
                    this.iTabGroove = this.tcMain.TabPages.Count - 1;
                }
            }
            if (SGHelper.ConfigurationOptions.ShowGlass) {
                // The glass page needs either existing glass or at least one of backer, spacer,
                // box or caming to generate glass from.
                if (SGHelper.oSG.SGList.Count > 0 || SGHelper.oSG.Backer != null || SGHelper.oSG.Spacer != null || SGHelper.oSG.Box != null || SGHelper.oSG.Caming != null) {
                    this.tcMain.TabPages.Add(this.tpGlass);
                    this.iTabGlass = this.tcMain.TabPages.Count - 1;
                }
            }
            if (SGHelper.ConfigurationOptions.ShowTitleBlock) {
                if (SGHelper.oSG.Caming != null || SGHelper.oSG.Backer != null || SGHelper.oSG.Spacer != null || SGHelper.oSG.Box != null) {
                    this.tcMain.TabPages.Add(this.tpTitleBlock);
                    this.iTabTitleBlock = this.tcMain.TabPages.Count - 1;
                }
            }

            this.ResetTabs();
            this.UpdateStatus("");
        }

        /// <summary>
        /// Selects each page in turn, from the last down to the first. When any page exists, the
        /// loop leaves index 0 selected; with no pages, TabControl reports -1. That index is
        /// recorded and the control repainted.
        /// </summary>
        public void ResetTabs() {
            for (int i = this.tcMain.TabPages.Count - 1; i >= 0; i--) {
                this.tcMain.SelectedIndex = i;
            }

            this.TabStripPanelSelectedIndex = this.tcMain.SelectedIndex;
            Refresh();
        }

        /// <summary>
        /// Removes every page from the strip. The editor controls remain as fields and come back on
        /// the next ReloadAll.
        /// </summary>
        public void ResetData() {
            this.tcMain.TabPages.Clear();
        }

        /// <summary>
        /// Both pages are asked about the current selection. If both report a match, the cluster
        /// page wins, because it is selected second.
        /// </summary>
        public void OnImageSelected() {
            if (this.sgGlassLayer1.OnImageSelected()) {
                this.tcMain.SelectedIndex = this.iTabGlass;
            }

            if (this.sgClusterLayer1.OnImageSelected()) {
                this.tcMain.SelectedIndex = this.iTabCluster;
            }
        }

        public void GroupDragGlass() {
            this.sgGlassLayer1.GroupDragGlass();
        }

        /// <summary>
        /// Guid.Empty goes to the Common page. Otherwise the image is first marked as selected on
        /// the render control, and the ID is compared with backer, spacer, box and caming, then the
        /// cluster page, then the glass page. The first match decides the page, and an ID nobody
        /// claims leaves the selection unchanged.
        /// </summary>
        public void FocusQA(Guid ID) {
            if (ID == Guid.Empty) {
                this.tcMain.SelectedIndex = this.iTabCommon;
                return;
            }

            SGHelper.oRD.SelectedImageID = ID;

            if (SGHelper.oSG.Backer != null && SGHelper.oSG.Backer.ID == ID) {
                this.tcMain.SelectedIndex = this.iTabBacker;
                return;
            }
            if (SGHelper.oSG.Spacer != null && ID == SGHelper.oSG.Spacer.ID) {
                this.tcMain.SelectedIndex = this.iTabSpacer;
                return;
            }
            if (SGHelper.oSG.Box != null && ID == SGHelper.oSG.Box.ID) {
                this.tcMain.SelectedIndex = this.iTabBox;
                return;
            }
            if (SGHelper.oSG.Caming != null && ID == SGHelper.oSG.Caming.ID) {
                this.tcMain.SelectedIndex = this.iTabCaming;
                return;
            }
            if (this.sgClusterLayer1.OnImageSelected(ID)) {
                this.tcMain.SelectedIndex = this.iTabCluster;
                return;
            }
            if (this.sgGlassLayer1.OnImageSelected(ID)) {
                this.tcMain.SelectedIndex = this.iTabGlass;
                return;
            }
        }

        /// <summary>
        /// Case-sensitive mapping from a part name to its page. "Cluster" and "Components" both
        /// open the cluster page, "Grooves" and "Metal Materials" both open the groove page, and
        /// "Channel" opens the box page. These strings match the ReferenceToSource strings written
        /// by UpdateLimitations. Unknown names do nothing.
        /// </summary>
        public void FocusQA(string sPart) {
            if (sPart.Equals("Backer")) {
                this.tcMain.SelectedIndex = this.iTabBacker;
                return;
            }
            if (sPart.Equals("Spacer")) {
                this.tcMain.SelectedIndex = this.iTabSpacer;
                return;
            }
            if (sPart.Equals("Channel")) {
                this.tcMain.SelectedIndex = this.iTabBox;
                return;
            }
            if (sPart.Equals("Caming")) {
                this.tcMain.SelectedIndex = this.iTabCaming;
                return;
            }
            if (sPart.Equals("Cluster")) {
                this.tcMain.SelectedIndex = this.iTabCluster;
                return;
            }
            if (sPart.Equals("Components")) {
                this.tcMain.SelectedIndex = this.iTabCluster;
                return;
            }
            if (sPart.Equals("Glass")) {
                this.tcMain.SelectedIndex = this.iTabGlass;
                return;
            }
            if (sPart.Equals("Grooves")) {
                this.tcMain.SelectedIndex = this.iTabGroove;
                return;
            }
            if (sPart.Equals("Metal Materials")) {
                this.tcMain.SelectedIndex = this.iTabGroove;
                return;
            }
        }

        /// <summary>
        /// Builds a list of error Limitations. It covers thickness and part limits for Standard
        /// units, caming, glass pieces, part numbers of backer, spacer, box and caming, groove and
        /// metal material, components and glass pieces. When bAgainstDatabase is false, the invalid
        /// flags and lists cached by the pages are used; when true, each page re-checks against the
        /// database and that result replaces the cached one.
        /// </summary>
        public System.Collections.ArrayList UpdateLimitations(bool bAgainstDatabase) {
            System.Collections.ArrayList alResults = new System.Collections.ArrayList();

            if (SGHelper.oSG.UnitType == SGUnitType.Standard) {
                // An empty TotalThickness is reported, and the calculation below is skipped.
                if (SGHelper.oSG.TotalThickness.Length <= 0 || SGHelper.oSG.TotalThickness.Equals("")) {
                    Limitations l = new Limitations();
                    l.LimitationType  = LimitationTypes.Error;
                    l.LimitationLevel = LimitationLevels.PartLevel;
                    l.ReferenceToSource = Guid.Empty;
                    l.Message = "[Configuration] TotalThickness has not been set.";
                    alResults.Add(l);
                } else {
                    // The expected total is two backers plus the spacer, with the one backer
                    // counted twice when there is no Backer2. For example, backer 0.125 and spacer
                    // 0.5 give 0.125 + 0.125 + 0.5 = 0.75, so TotalThickness must read 0.75. The
                    // comparison is exact on doubles.
                    if (SGHelper.oSG.Backer != null && SGHelper.oSG.Spacer != null) {
                        double iTotalThickness = SGFunctions.GetDecimal(SGHelper.oSG.TotalThickness);
                        double iCalculatedTotalThickness = 0;
                        double iBackerThickness  = 0;
                        double iBackerThickness2 = 0;
                        double iSpacerThickness  = 0;
                        iSpacerThickness = SGFunctions.GetDecimal(SGHelper.oSG.Spacer.Thickness);
                        iBackerThickness = SGFunctions.GetDecimal(SGHelper.oSG.Backer.Thickness);
                        if (SGHelper.oSG.Backer2 != null) {
                            iBackerThickness2 = SGFunctions.GetDecimal(SGHelper.oSG.Backer2.Thickness);
                        } else {
                            iBackerThickness2 = iBackerThickness;
                        }
                        iCalculatedTotalThickness = iBackerThickness + iBackerThickness2 + iSpacerThickness;
                        if (iTotalThickness != iCalculatedTotalThickness) {
                            Limitations l = new Limitations();
                            l.LimitationType  = LimitationTypes.Error;
                            l.LimitationLevel = LimitationLevels.PartLevel;
                            l.ReferenceToSource = Guid.Empty;
                            l.Message = "[Configuration] TotalThickness (" + iTotalThickness.ToString() +  ") doesn't match with calculated thickness (" + iCalculatedTotalThickness.ToString() + ").";
                            alResults.Add(l);
                        }
                    }
                }

                if (SGHelper.ConfigurationOptions.ShowBacker)   SGHelper.oSG.CheckLimitation("Backer",  SGHelper.oSG.Backer,  ref alResults);
                if (SGHelper.ConfigurationOptions.ShowSpacer)   SGHelper.oSG.CheckLimitation("Spacer",  SGHelper.oSG.Spacer,  ref alResults);
                if (SGHelper.ConfigurationOptions.ShowChannel)  SGHelper.oSG.CheckLimitation("Channel", SGHelper.oSG.Box,     ref alResults);
            }
            // Caming limits are checked only when the caming page is shown and the unit does not
            // exclude caming.
            if (SGHelper.ConfigurationOptions.ShowCaming) {
                if (!SGHelper.oSG.CamingExcluded) {
                    SGHelper.oSG.CheckLimitation("Caming", SGHelper.oSG.Caming, ref alResults);
                }
            }
            
            // Every piece of every glass layer is checked. When there is no glass and the glass
            // page is shown, a single error is raised instead, pointing at "Glass" so that
            // FocusQA(string) can open that page.
            if (SGHelper.oSG.SGList != null && SGHelper.oSG.SGList.Count > 0) {
                foreach (SGLayer layer in SGHelper.oSG.SGList) {
                    foreach (SGPiece Piece in layer.Pieces) {
                        SGHelper.oSG.CheckLimitation("SGPiece", Piece, ref alResults);
                    }
                }
            }
            else if (SGHelper.ConfigurationOptions.ShowGlass) {
                Limitations l = new Limitations();
                l.LimitationType  = LimitationTypes.Error;
                l.LimitationLevel = LimitationLevels.PartLevel;
                l.ReferenceToSource = "Glass";
                l.Message = "Glasses are unavailable.";
                alResults.Add(l);
            }

            // Unlike the groups above, the part-number checks for backer, spacer, box and caming
            // are not gated by configuration. Each error refers to its part's ID, so FocusQA(Guid)
            // can jump to the page.
            bool bIsBackerInvalid = sgBacker1.bIsInvalid;
            if (bAgainstDatabase) bIsBackerInvalid = sgBacker1.CheckPartNumber();
            if (bIsBackerInvalid) {
                Limitations l = new Limitations();
                l.LimitationType  = LimitationTypes.Error;
                l.LimitationLevel = LimitationLevels.PartLevel;
                l.ReferenceToSource = SGHelper.oSG.Backer.ID;
                l.Message = "[Backer] PartNumber : " + SGHelper.oSG.Backer.PartNumber + " is not in database.";
                alResults.Add(l);
            }

            bool bIsSpacerInvalid = sgSpacer1.bIsInvalid;
            if (bAgainstDatabase) bIsSpacerInvalid = sgSpacer1.CheckPartNumber();
            if (bIsSpacerInvalid) {
                Limitations l = new Limitations();
                l.LimitationType  = LimitationTypes.Error;
                l.LimitationLevel = LimitationLevels.PartLevel;
                l.ReferenceToSource = SGHelper.oSG.Spacer.ID;
                l.Message = "[Spacer] PartNumber : " + SGHelper.oSG.Spacer.PartNumber + " is not in database.";
                alResults.Add(l);
            }

            // The box message uses the configured term for box or channel as its label.
            bool bIsBoxInvalid = sgBox1.bIsInvalid;
            if (bAgainstDatabase) bIsBoxInvalid = sgBox1.CheckPartNumber();
            if (bIsBoxInvalid) {
                Limitations l = new Limitations();
                l.LimitationType  = LimitationTypes.Error;
                l.LimitationLevel = LimitationLevels.PartLevel;
                l.ReferenceToSource = SGHelper.oSG.Box.ID;
                l.Message = "[" + SGHelper.sBoxChannel + "] PartNumber : " + SGHelper.oSG.Box.PartNumber + " is not in database.";
                alResults.Add(l);
            }

            bool bIsCamingInvalid = sgCaming1.IsInvalid;
            if (bAgainstDatabase) bIsCamingInvalid = sgCaming1.CheckPartNumber();
            if (bIsCamingInvalid) {
                Limitations l = new Limitations();
                l.LimitationType  = LimitationTypes.Error;
                l.LimitationLevel = LimitationLevels.PartLevel;
                l.ReferenceToSource = SGHelper.oSG.Caming.ID;
                l.Message = "[Caming] PartNumber : " + SGHelper.oSG.Caming.PartNumber + " is not in database.";
                alResults.Add(l);
            }

            // A groove type is required when grooves are shown. Against the database, it counts as
            // valid only if its ID is in the groove type list; the whole list is scanned with no
            // early exit.
            if (SGHelper.ConfigurationOptions.ShowGrooves) {
                if (SGHelper.oSG.Groove == null) {
                    Limitations l = new Limitations();
                    l.LimitationType  = LimitationTypes.Error;
                    l.LimitationLevel = LimitationLevels.PartLevel;
                    l.ReferenceToSource = "Grooves";
                    l.Message = " [Groove] Groove Type : Groove type is not set.";
                    alResults.Add(l);
                }
                else {
                    if (bAgainstDatabase) {
                        bool bIsInvalidGrooveType = true;
                        
                        foreach (AGroove g in SGHelper.oDA.GetSGGrooveTypeList())
                            if (SGHelper.oSG.Groove.ID == g.ID)
                                bIsInvalidGrooveType = false;

                        if (bIsInvalidGrooveType) {
                            Limitations l = new Limitations();
                            l.LimitationType  = LimitationTypes.Error;
                            l.LimitationLevel = LimitationLevels.PartLevel;
                            l.ReferenceToSource = "Grooves";
                            l.Message = "[Groove] Groove Type : " + SGHelper.oSG.Groove.Name + " is not in the database.";
                            alResults.Add(l);
                        }
                    }

                    // When metal material options are shown, a missing material is always an
                    // error. An existing material is compared by ID with the database list only
                    // when bAgainstDatabase is set.
                    if (SGHelper.ConfigurationOptions.ShowMetalMaterialGrooveOptions) {
                        if (SGHelper.oSG.Groove.MetalMaterial == null) {
                            Limitations l = new Limitations();

                            l.LimitationType = LimitationTypes.Error;
                            l.LimitationLevel = LimitationLevels.PartLevel;
                            l.ReferenceToSource = "Metal Materials";
                            l.Message = " [Groove] Metal Material : Metal Material is not set.";
                            alResults.Add(l);
                        }
                        else if (bAgainstDatabase) {
                            //checking metal material
                            bool bIsInvalidMetalMaterial = true;

                            foreach (AMetalMaterial g in SGHelper.oDA.GetSGMetalMaterialList())
                                if (SGHelper.oSG.Groove.MetalMaterial.ID == g.ID)
                                    bIsInvalidMetalMaterial = false;

                            if (bIsInvalidMetalMaterial) {
                                Limitations l = new Limitations();

                                l.LimitationType = LimitationTypes.Error;
                                l.LimitationLevel = LimitationLevels.PartLevel;
                                l.ReferenceToSource = "Metal Materials";
                                l.Message = "[Groove] Metal Material : " + SGHelper.oSG.Groove.MetalMaterial.Name + " is not in the database.";
                                alResults.Add(l);
                            }
                            //end checking metal material
                        }
                    }
                }
            }

            // When components are shown, at least one component is required. If there are any,
            // each cluster piece with an invalid part number becomes one error that refers to the
            // piece's ID.
            if (SGHelper.ConfigurationOptions.ShowComponent) {
                if (this.sgClusterLayer1.HasClusterListData()) {
                    ArrayList alInvalidClusterPieces = this.sgClusterLayer1.alInvalidPieces;
                    if (bAgainstDatabase) alInvalidClusterPieces = this.sgClusterLayer1.CheckPartNumbers();
                    foreach (ClusterPiece p in alInvalidClusterPieces) {
                        Limitations l = new Limitations();
                        l.LimitationType  = LimitationTypes.Error;
                        l.LimitationLevel = LimitationLevels.PartLevel;
                        l.ReferenceToSource = p.ID;
                        l.Message = "[ClusterPiece] " + p.Name + "'s PartNumber : " + p.PartNumber + " is not in database.";
                        alResults.Add(l);
                    }
                } else {
                    Limitations l = new Limitations();
                    l.LimitationType  = LimitationTypes.Error;
                    l.LimitationLevel = LimitationLevels.PartLevel;
                    l.ReferenceToSource = "Components";
                    l.Message = "[Components] At least one component is required.";
                    alResults.Add(l);
                }
            }

            // Invalid glass piece part numbers are reported whether or not the glass page is
            // shown.
            ArrayList alInvalidGlassPieces = this.sgGlassLayer1.alInvalidPieces;
            if (bAgainstDatabase) alInvalidGlassPieces = this.sgGlassLayer1.CheckPartNumbers();
            foreach (SGPiece p in alInvalidGlassPieces) {
                Limitations l = new Limitations();
                l.LimitationType  = LimitationTypes.Error;
                l.LimitationLevel = LimitationLevels.PartLevel;
                l.ReferenceToSource = p.ID;
                l.Message = "[SGPiece] " + p.Name + "'s PartNumber : " + p.PartNumber + " is not in database.";
                alResults.Add(l);
            }

            return alResults;
        }

        /// <summary>
        /// Passed on to the Common page, which shows whether the configuration is complete.
        /// </summary>
        public void UpdateConfigurationStatuses(bool bIncomplete) {
            this.sgCommon1.UpdateConfigurationStatuses(bIncomplete);
        }

        /// <summary>
        /// Handler for tcMain.Selected. Its body is empty, so selecting a tab causes no action
        /// here.
        /// </summary>
        private void OnACTITabSelect(object o, TabControlEventArgs e) {
        }
        
        /// <summary>
        /// Raised by the glass page when a layer's part number changes. The layer's combined part
        /// number and grain direction are recomputed through SGHelper and pushed to the Common
        /// page.
        /// </summary>
        private void OnLayerPartNumberChanged(string LayerName) {
            this.UpdateStatus("Updating modified glass ...");

            string PN = SGHelper.CheckGlassPartNumber(LayerName);
            string GD = SGHelper.CheckGlassGrainDirection(LayerName);
            this.sgCommon1.UpdatePartNumber(LayerName, PN, GD);
            PartsChanged();

            this.UpdateStatus("");
        }

        /// <summary>
        /// Same as the layer case, but the piece's layer is looked up first. If the piece belongs
        /// to no layer, the method returns before anything is updated.
        /// </summary>
        private void OnPiecePartNumberChanged(string PieceName) {
            this.UpdateStatus("Updating modified glass ...");

            string LayerName = "";
            if (!SGHelper.GetGlassLayerName(PieceName, out LayerName)) return;

            string PN = SGHelper.CheckGlassPartNumber(LayerName);
            string GD = SGHelper.CheckGlassGrainDirection(LayerName);
            this.sgCommon1.UpdatePartNumber(LayerName, PN, GD);
            PartsChanged();

            this.UpdateStatus("");
        }


        /// <summary>
        /// The reverse direction: a part number picked on the Common page for a layer is applied by
        /// the glass page to that layer, under a wait cursor.
        /// </summary>
        private void OnGlassPartNumberChanged(string sLayerName, SGPiece oSelectedItem) {
            this.UpdateStatus("Updating modified glass ...");

            Cursor.Current = Cursors.WaitCursor;

            this.sgGlassLayer1.SetPartNumber(sLayerName, oSelectedItem);

            Cursor.Current = Cursors.Default;
            PartsChanged();

            this.UpdateStatus("");
        }

        private void OnBackerPartNumberChanged() {
            PartsChanged();
        }

        /// <summary>
        /// Always caches the width and offset for later glass generation. Only with Redraw is the
        /// unit redrawn. The visibility list is copied before PrimeContainers is replaced, so each
        /// layer's earlier on/off state can be restored. Box and caming layers are then hidden by
        /// name.
        /// </summary>
        private void OnCamingWidthChanged(float CamingWidth, float CamingHeartlineOffset, bool Redraw) {
            this.fCamingWidth           = CamingWidth;
            this.fCamingHeartlineOffset = CamingHeartlineOffset;

            if (Redraw) {
                this.UpdateStatus("Redrawing caming pieces ... ");

                ArrayList alLayersVisibility = (ArrayList) SGHelper.oRD.LayersVisibility.Clone();

                SGHelper.oRD.PrimeContainers = SGHelper.oSG.PrimeContainers;

                foreach (LayerTag ltTag in alLayersVisibility) {
                    SGHelper.oRD.SetLayerVisibility(ltTag.sName, ltTag.fVisible);
                }

                if (SGHelper.oSG.Box    != null) SGHelper.oRD.SetLayerVisibility(SGHelper.oSG.Box.Name,    false);
                if (SGHelper.oSG.Caming != null) SGHelper.oRD.SetLayerVisibility(SGHelper.oSG.Caming.Name, false);

                SGHelper.RefreshRD();
                PartsChanged();

                this.UpdateStatus("");
            }
        }

        /// <summary>
        /// Draws only when the app configuration turns on construction lines and a box width and
        /// heartline have been cached. The offset is the box heartline minus half the caming
        /// heartline width; for example, 0.5 and 0.25 give 0.5 - 0.125 = 0.375.
        /// </summary>
        private void OnConstructionLineChanged(float CamingHeartlineWidth) {
            if (SGHelper.oAppConfig.ConstructionLine && this.fBoxWidth > 0 && this.fBoxHeartlineOffset > 0) {
                SGHelper.oSG.DrawConstructionLine(SGHelper.GetCorrectNameForm("Construction Line"), Convert.ToSingle(this.fBoxHeartlineOffset - CamingHeartlineWidth / 2));
                SGHelper.RefreshRD();
            }
        }

        /// <summary>
        /// Reads the box unconditionally, so a box must exist before this is raised. Caching the
        /// width and heartline here is what lets glass generation and construction lines use them.
        /// With Redraw, the first box layer whose name contains "width" (case-insensitive) gets "
        /// #" and the part number appended; then the caming pieces are updated and everything is
        /// redrawn.
        /// </summary>
        private void OnBoxTypeChanged(bool Redraw) {
            this.fBoxWidth          = (float) SGFunctions.GetDecimal(SGHelper.oSG.Box.WidthInch);
            this.fBoxHeartlineOffset = (float) SGFunctions.GetDecimal(SGHelper.oSG.Box.HeartlineInch);

            if (Redraw) {
                this.UpdateStatus("Updating " + SGHelper.sBoxChannel + " and Caming pieces ...");

                Regex re = new Regex("width", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
                foreach (LayerContainer oLC in SGHelper.oSG.Box.PC.oLayers) {
                    if (re.IsMatch(oLC.sLayerName)) {
                        oLC.sLayerName = SGHelper.GetCorrectNameForm(oLC.sLayerName + " #" + SGHelper.oSG.Box.PartNumber);
                        break;
                    }
                }

                this.sgCaming1.UpdateCamingPieces();

                SGHelper.RefreshRD();
                PartsChanged();

                this.UpdateStatus("");
            }
        }

        /// <summary>
        /// Records the spacer page's choice about whether a spacer change should regenerate the
        /// box.
        /// </summary>
        private void OnResetBox(bool bResetBox) {
            this.bResetBox = bResetBox;
        }

        /// <summary>
        /// When a box exists and resetting is allowed, a spacer change regenerates the box in the
        /// remembered colour. The box page is then reloaded, and OnBoxTypeChanged(true) refreshes
        /// the cached width and the caming pieces. PartsChanged is raised whether or not a redraw
        /// happened.
        /// </summary>
        private void OnSpacerTypeChanged(bool Redraw) {
            if (Redraw && SGHelper.oSG.Box != null && this.bResetBox) {
                this.UpdateStatus("Redrawing " + SGHelper.sBoxChannel + " ...");
                this.OnBtnGenerateBoxClicked(this.BoxColor);
                this.sgBox1.Reload();
                this.OnBoxTypeChanged(true);
                this.UpdateStatus("");
            }

            PartsChanged();
        }

        /// <summary>
        /// A backer is required. The spacer is generated from the data access dimension for
        /// "Spacer". The containers are normalized with ZeroStartPoint before being handed to the
        /// render control, and the earlier layer visibility is put back. Afterwards the spacer and
        /// Common pages reload, the tabs are reset, and the spacer page is selected.
        /// </summary>
        private void OnBtnGenerateSpacerClicked(Color SpacerColor) {
            this.UpdateStatus("Generating spacer single ...");

            Cursor.Current = Cursors.WaitCursor;

            if (SGHelper.oSG.Backer == null) {
                MessageBox.Show(DECResources.Strings.CannotFindTheBackerLayer);
                return;
            }

            string s = "Spacer";
            double SpacerHalfOfWhat = SGHelper.oDA.GetSGDimension(ref s);
            SGHelper.oSG.GenerateSpacerSingle(SGHelper.GetCorrectNameForm("Spacer Single"), Convert.ToSingle(SpacerHalfOfWhat), SpacerColor);

            this.UpdateStatus("Drawing generated spacer ...");

            ArrayList alLayersVisibility = (ArrayList) SGHelper.oRD.LayersVisibility.Clone();

            ArrayList al = SGHelper.oSG.PrimeContainers;
            PrimeHelper.ZeroStartPoint(ref al);
            SGHelper.oRD.PrimeContainers = al;

            foreach (LayerTag ltTag in alLayersVisibility) {
                SGHelper.oRD.SetLayerVisibility(ltTag.sName, ltTag.fVisible);
            }

            SGHelper.RefreshRD();

            this.sgSpacer1.Reload();
            this.sgCommon1.Reload();
            this.ResetTabs();
            this.PartsChanged();
            this.tcMain.SelectedIndex = this.iTabSpacer;

            Cursor.Current = Cursors.Default;

            this.UpdateStatus("");
        }

        /// <summary>
        /// The colour is stored before any check, so even a refused attempt changes the colour that
        /// OnSpacerTypeChanged reuses. A backer and spacer are required. Spacer types other than
        /// "Swiggle" and "Spacer" also need a channel type.
        /// </summary>
        private void OnBtnGenerateBoxClicked(Color BoxColor) {
            this.UpdateStatus("Generating " + SGHelper.sBoxChannel.ToLower() + " single ...");

            Cursor.Current = Cursors.WaitCursor;

            this.BoxColor = BoxColor;

            if (SGHelper.oSG.Backer == null) {
                MessageBox.Show(DECResources.Strings.CannotFindBackerLayer);
                return;
            }

            if (SGHelper.oSG.Spacer == null) {
                MessageBox.Show(DECResources.Strings.CannotFindSpacerLayer);
                return;
            }

            string spacerType = SGHelper.oSG.Spacer.Type;
            if (spacerType != "Swiggle" && spacerType != "Spacer" && SGHelper.oSG.Spacer.ChannelType.Length <= 0) {
                MessageBox.Show(DECResources.Strings.PleaseSelectSpacerType);
                return;
            }

            // The size passed to GenerateBoxSingle is the data access dimension for "Spacer" plus
            // the spacer's heartline; for example, 0.25 + 0.0625 = 0.3125.
            string s = "Spacer";
            double BoxHalfOfWhat    = SGHelper.oDA.GetSGDimension(ref s) + SGFunctions.GetDecimal(SGHelper.oSG.Spacer.Heartline);
            SGHelper.oSG.GenerateBoxSingle(SGHelper.GetCorrectNameForm(SGHelper.sBoxChannel + " Single"), Convert.ToSingle(BoxHalfOfWhat), BoxColor);

            this.UpdateStatus("Drawing generated " + SGHelper.sBoxChannel.ToLower() + " ...");

            ArrayList alLayersVisibility = (ArrayList) SGHelper.oRD.LayersVisibility.Clone();

            ArrayList al = SGHelper.oSG.PrimeContainers;
            PrimeHelper.ZeroStartPoint(ref al);
            SGHelper.oRD.PrimeContainers = al;
            foreach (LayerTag ltTag in alLayersVisibility) {
                SGHelper.oRD.SetLayerVisibility(ltTag.sName, ltTag.fVisible);
            }

            SGHelper.RefreshRD();

            // OnBoxTypeChanged(false) only refreshes the cached box width and heartline from the
            // new box, without a second redraw, before the box page is selected.
            this.sgBox1.Reload();
            this.sgCommon1.Reload();
            this.OnBoxTypeChanged(false);
            this.ResetTabs();
            this.PartsChanged();
            this.tcMain.SelectedIndex = this.iTabBox;


            Cursor.Current = Cursors.Default;

            this.UpdateStatus("");
        }

        private void OnBtnGenerateGlassClicked(Color GlassColor, bool SaveAsPolyline, bool WithOriginLines, bool HideSpacer, bool HideBox, bool HideCaming, bool HideCamingID,
            bool RemoveHangingPairs, float RemoveHangingTolerance, bool RemovePairsCrossingOrigin, float MinimumPairLength) {
             
            // Checks the inputs before generating. Unless caming is excluded, a caming is
            // required: TDU units need primes on its outer caming, and other units need a positive
            // cached caming width and caming primes. Standard units also need a box and a positive
            // cached box width.
            if (!SGHelper.oSG.CamingExcluded) {
                // For TDU units a caming is required and only its outer caming primes are
                // checked. Other units need a caming, a positive cached width and primes.
                if (SGHelper.oSG.UnitType == SGUnitType.TDU) {
                    if (SGHelper.oSG.Caming == null) {
                        MessageBox.Show(DECResources.Strings.PleaseSelectCamingType);
                        return;
                    }
                    if (SGHelper.oSG.Caming.OuterCaming.Primes.Count <= 0) {
                        MessageBox.Show(DECResources.Strings.TheOuterCamingIsCurrentlyEmpty);
                        return;
                    }
                } else {
                    if (SGHelper.oSG.Caming == null || this.fCamingWidth <= 0 || SGHelper.oSG.Caming.Primes.Count <= 0) {
                        MessageBox.Show(DECResources.Strings.PleaseSelectCamingType);
                        return;
                    }
                }
            }
            if (SGHelper.oSG.UnitType == SGUnitType.Standard) {
                if (SGHelper.oSG.Box == null || this.fBoxWidth <= 0) { 
                    MessageBox.Show(DECResources.Strings.PleaseSelect + SGHelper.sBoxChannel + DECResources.Strings.Type);
                    return;
                }
            }

            Cursor.Current = Cursors.WaitCursor;
            this.UpdateStatus("Generating glasses ...");
            this.bGenerationCancelled = false;

            // A fixed glass gap from the app configuration replaces the cached caming heartline
            // offset, and the replacement persists in the field.
            if (SGHelper.oAppConfig.GlassGapFixed)
                this.fCamingHeartlineOffset = SGHelper.oAppConfig.GlassGap;

            // For example, caming width 0.25 and offset 0.0625 give a close tolerance of 0.25 -
            // 0.125 = 0.125.
            SGHelper.oRD.CloseTolerance = fCamingWidth - fCamingHeartlineOffset * 2;

            ArrayList alPrimeContainers = SGHelper.oSG.GenerateGlass(this.fCamingWidth, this.fCamingHeartlineOffset, this.fBoxWidth, this.fBoxHeartlineOffset, 
                GlassColor, SaveAsPolyline, WithOriginLines, RemoveHangingPairs, RemoveHangingTolerance, RemovePairsCrossingOrigin, MinimumPairLength);

            if (!this.bGenerationCancelled) {
                // Container, layer and piece names are passed through GetCorrectNameForm, so that
                // later name comparisons, such as the one for "Caming Pieces ID", use the same
                // form.
                foreach (PrimeContainer p in alPrimeContainers) {
                    p.sName = SGHelper.GetCorrectNameForm(p.sName);
                    foreach (LayerContainer l in p.oLayers) {
                        l.sLayerName = SGHelper.GetCorrectNameForm(l.sLayerName);
                    }
                }

                foreach (SGLayer Layer in SGHelper.oSG.SGList) {
                    Layer.Name = SGHelper.GetCorrectNameForm(Layer.Name);
                    foreach (SGPiece Piece in Layer.Pieces) {
                        Piece.Name = SGHelper.GetCorrectNameForm(Piece.Name);
                    }
                }

                if (SGHelper.oSG.SGList.Count > 0) {
                    this.UpdateStatus("Drawing generated glasses...");

                    ArrayList alLayersVisibility = (ArrayList) SGHelper.oRD.LayersVisibility.Clone();

                    ArrayList al = SGHelper.oSG.PrimeContainers;
                    PrimeHelper.ZeroStartPoint(ref al);
                    SGHelper.oRD.PrimeContainers = al;
                    foreach (LayerTag ltTag in alLayersVisibility) {
                        SGHelper.oRD.SetLayerVisibility(ltTag.sName, ltTag.fVisible);
                    }

                    // Hide options switch off every layer whose name contains the word,
                    // case-insensitively. Hiding the box adds both "box" and "channel", because
                    // either term can name that part.
                    ArrayList alRegEx = new ArrayList();

                    if (HideSpacer) alRegEx.Add(new Regex("spacer",  RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace));
                    if (HideBox)    {alRegEx.Add(new Regex("box",     RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace));
                                     alRegEx.Add(new Regex("channel", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace));}
                    if (HideCaming) alRegEx.Add(new Regex("caming",  RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace));

                    foreach (Regex r in alRegEx) {
                        foreach (LayerTag ltTag in alLayersVisibility) {
                            if (r.IsMatch(ltTag.sName)) SGHelper.oRD.SetLayerVisibility(ltTag.sName, false);
                        }
                    }

                    if (HideCamingID) {
                        foreach (LayerTag ltTag in alLayersVisibility) {
                            if (ltTag.sName.Equals(SGHelper.GetCorrectNameForm("Caming Pieces ID"))) {
                                SGHelper.oRD.SetLayerVisibility(ltTag.sName, false);
                            }
                        }
                    }

                    SGHelper.RefreshRD();

                    // ReloadAll leaves the glass page out when the unit had no parts to build
                    // glass from. In that case a new "Glass Layer" page is created and the glass
                    // control is moved into it, so the generated glass can be shown.
                    bool tabExists = false;
                    foreach (TabPage tp in this.tcMain.TabPages) {
                        if (tp.Controls.Contains(this.sgGlassLayer1)) {
                            tabExists = true;
                            break;
                        }
                    }

                    if (!tabExists) {
                        TabPage tp = new TabPage();
                        tp.Name = "tabPageGlassLayerTab";
                        tp.ImageIndex = this.tcMain.TabPages.Count - 1;
                        tp.Text = "Glass Layer";
                        tp.Controls.Add(this.sgGlassLayer1);

                        this.tcMain.TabPages.Add(tp);
                    }

                    this.sgGlassLayer1.Reload(this.bGlassAlreadyDrawn);
                    this.sgCommon1.Reload();
                    this.sgCaming1.Reload();

                    bool bValidatedOnce = false;
                    foreach(SGLayer oSGBL in SGHelper.oSG.SGList) {
                        foreach(SGPiece oSGP in oSGBL.Pieces) {
                            if (oSGP.PartNumber != null && oSGP.PartNumber.Length > 0) {
                                bValidatedOnce = true;
                                break;
                            }
                        }
                        if (bValidatedOnce) break;
                    }

                    // Refreshes the glass page's list of invalid pieces, which UpdateLimitations
                    // reads when not checking against the database.
                    this.sgGlassLayer1.CheckPartNumbers();

                    this.PartsChanged();
                    this.ResetTabs();
                } else {
                    this.UpdateStatus("No glass generated.");
                }

                this.tcMain.SelectedIndex = this.iTabGlass;
            }

            Cursor.Current = Cursors.Default;
            this.UpdateStatus("");
        }

        /// <summary>
        /// Redraws after a glass edit and reloads the Common page. Only when asked does it also
        /// reload the glass page, reset the tabs and select the glass page.
        /// </summary>
        private void OnGlassModifiedRefresh(bool ReloadSGGlassLayer) {
            this.UpdateStatus("Redrawing glass ...");

            SGHelper.RefreshRD();

            this.sgCommon1.Reload();

            if (ReloadSGGlassLayer) {
                this.sgGlassLayer1.Reload(this.bGlassAlreadyDrawn);
                this.ResetTabs();
                this.tcMain.SelectedIndex = this.iTabGlass;
            }

            this.UpdateStatus("");

            PartsChanged();
        }

        /// <summary>
        /// The unit's containers are normalized with ZeroStartPoint before the redraw. The cluster
        /// and Common pages are then reloaded.
        /// </summary>
        private void OnClusterModified() {
            ArrayList al = SGHelper.oSG.PrimeContainers;
            PrimeHelper.ZeroStartPoint(ref al);

            this.UpdateStatus("Redrawing cluster ...");

            SGHelper.RefreshRD();

            this.UpdateStatus("Rearranging tabs ...");

            this.sgClusterLayer1.Reload();
            this.sgCommon1.Reload();

            this.UpdateStatus("");

            PartsChanged();
        }

        private void OnConfChanged() {
            PartsChanged();
        }

        /// <summary>
        /// Overridable raiser for UpdateLimitationsRequested. It does nothing when no handler is
        /// attached.
        /// </summary>
        protected virtual void OnUpdateLimitationsRequested() {
            if (UpdateLimitationsRequested != null)
                UpdateLimitationsRequested(this, new EventArgs());
        }

        /// <summary>
        /// The drawing container of the groove shown before is captured before the selection
        /// replaces it. It is then moved onto the new groove, so the geometry already drawn stays
        /// in place when only the groove type changes. When there was no earlier groove, the new
        /// one keeps its own container.
        /// </summary>
        private void sgGroove1_GrooveTypeSelected(object sender, GrooveTypeSelectedEventArgs e) {
            PrimeContainer pc = null;
            if (this.sgGroove1.SourceGroove != null)
                pc = this.sgGroove1.SourceGroove.PC;

            SGHelper.oSG.Groove = e.SelectedGrooveType;
            this.sgGroove1.SourceGroove = SGHelper.oSG.Groove;

            if (pc != null)
                this.sgGroove1.SourceGroove.PC = pc;
        }

        /// <summary>
        /// Passes the grooves page's request on to this control's UpdateLimitationsRequested
        /// subscribers.
        /// </summary>
        private void sgGroove1_UpdateLimitationsRequested(object sender, EventArgs e) {
            OnUpdateLimitationsRequested();
        }

    }
}
