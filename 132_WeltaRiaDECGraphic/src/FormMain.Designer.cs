using DorroTo.LimitationControl;
using WeltaRia.DEC;
using WeltaRia.DECGraphic.DecGraphicResources;
using WeltaRia.Wrap;
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace WeltaRia.DECGraphic
{
	public partial class FormMain
	{
        private WeltaRia.DEC.DrawControl drawControl1;
        private System.Windows.Forms.MenuItem menuItem2;
        private System.Windows.Forms.MenuItem mnuPricingBreakdown;
        private System.Windows.Forms.MenuItem mnuExportPricing;
        private System.Windows.Forms.MenuItem mnuExportPricingBreakdownToCSV;
        private System.Windows.Forms.GroupBox groupBoxQuestions;
        private System.Windows.Forms.GroupBox groupBoxLimitations;
        private DorroTo.LimitationControl.LimitationContainer limitationContainer;
        private QuestionGroupPropListControl questionGroupPropListControl1;
        private QuestionGroupTreeControl questionGroupTreeControl1;
        private UnitAndPricingControl unitAndPricingControl1;
        private System.Windows.Forms.Label lblViewWarning;
        private System.Windows.Forms.GroupBox groupBoxAnswers;
        private AnswerControl answerControl1;
        private System.Windows.Forms.GroupBox groupBoxActiveQuestion;
        private System.Windows.Forms.Label labelActiveQuestion;
        private System.Windows.Forms.MenuItem menuItemViewDescription;
        private System.Windows.Forms.ContextMenuStrip contextMenuStripAccept;
        private System.Windows.Forms.ToolStripMenuItem miAcceptClose;
        private System.Windows.Forms.ToolStripMenuItem miAcceptNew;
        private System.Windows.Forms.ToolStripMenuItem miAcceptCopy;
        private System.Windows.Forms.ToolStripMenuItem miDefaultAcceptClose;
        private System.Windows.Forms.ToolStripMenuItem miDefaultAcceptNew;
        private System.Windows.Forms.ToolStripMenuItem miDefaultAcceptCopy;
        private System.Windows.Forms.SplitContainer splitContainerAll;
        private System.Windows.Forms.SplitContainer splitContainerLimits;
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private System.Windows.Forms.MenuItem mnuConfiguratorOptions;
        private System.Windows.Forms.CheckBox chkUpdatePreferences;
        private System.Windows.Forms.Panel pnlUpdatePreferences;
        private System.Windows.Forms.Panel pnlSpecialOrder;
        private System.Windows.Forms.Panel pnlQuantity;
        private System.Windows.Forms.SplitContainer splitContainerMiddle;
        private System.Windows.Forms.SplitContainer splitContainerTop;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
                if (drawControl1 != null)
                {
                    drawControl1.Dispose();
                    drawControl1 = null;
                }
                if (wrapDrawControl1 != null)
                {
                    wrapDrawControl1.Dispose();
                    wrapDrawControl1 = null;
                }
            }
            base.Dispose(disposing);
        }

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
            System.Windows.Forms.ToolStripMenuItem miDefaultAccept;
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormMain));
            this.miDefaultAcceptClose = new System.Windows.Forms.ToolStripMenuItem();
            this.miDefaultAcceptNew = new System.Windows.Forms.ToolStripMenuItem();
            this.miDefaultAcceptCopy = new System.Windows.Forms.ToolStripMenuItem();
            this.groupBoxLimitations = new System.Windows.Forms.GroupBox();
            this.limitationContainer = new DorroTo.LimitationControl.LimitationContainer();
            this.panelLowerButtons = new System.Windows.Forms.Panel();
            this.pnlUpdatePreferences = new System.Windows.Forms.Panel();
            this.chkUpdatePreferences = new System.Windows.Forms.CheckBox();
            this.pnlSpecialOrder = new System.Windows.Forms.Panel();
            this.checkSpecial = new System.Windows.Forms.CheckBox();
            this.pnlQuantity = new System.Windows.Forms.Panel();
            this.lblQty = new System.Windows.Forms.Label();
            this.textQuantity = new System.Windows.Forms.TextBox();
            this.btnViewAll = new System.Windows.Forms.Button();
            this.btnParts = new System.Windows.Forms.Button();
            this.butOther = new System.Windows.Forms.Button();
            this.contextOther = new System.Windows.Forms.ContextMenu();
            this.menuItemExportUnit = new System.Windows.Forms.MenuItem();
            this.menuItemExportToFile = new System.Windows.Forms.MenuItem();
            this.menuItemExportToClip = new System.Windows.Forms.MenuItem();
            this.menuItemImportUnit = new System.Windows.Forms.MenuItem();
            this.menuItemImportFromFile = new System.Windows.Forms.MenuItem();
            this.menuItemImportFromClip = new System.Windows.Forms.MenuItem();
            this.menuItemCompareUnit = new System.Windows.Forms.MenuItem();
            this.menuItem4 = new System.Windows.Forms.MenuItem();
            this.mnuExportPricing = new System.Windows.Forms.MenuItem();
            this.mnuExportPricingBreakdownToCSV = new System.Windows.Forms.MenuItem();
            this.mnuConfiguratorOptions = new System.Windows.Forms.MenuItem();
            this.butView = new System.Windows.Forms.Button();
            this.contextMenuDEC = new System.Windows.Forms.ContextMenu();
            this.menuItem1 = new System.Windows.Forms.MenuItem();
            this.menuItemFlatBOM = new System.Windows.Forms.MenuItem();
            this.menuItemMultiBomText = new System.Windows.Forms.MenuItem();
            this.menuItemMultiBomForm = new System.Windows.Forms.MenuItem();
            this.menuItemMultiBomXml = new System.Windows.Forms.MenuItem();
            this.menuItem2 = new System.Windows.Forms.MenuItem();
            this.menuItemViewPrice = new System.Windows.Forms.MenuItem();
            this.mnuPricingBreakdown = new System.Windows.Forms.MenuItem();
            this.menuItemDPRating = new System.Windows.Forms.MenuItem();
            this.menuItemCounters = new System.Windows.Forms.MenuItem();
            this.mnuContextMenuDECWindowInformation = new System.Windows.Forms.MenuItem();
            this.mnuViewSizingCalculations = new System.Windows.Forms.MenuItem();
            this.menuItemViewDescription = new System.Windows.Forms.MenuItem();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnAccept = new ZALDETIA.CommonLibrary.ZALDETIADropDownButton();
            this.contextMenuStripAccept = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.miAcceptClose = new System.Windows.Forms.ToolStripMenuItem();
            this.miAcceptNew = new System.Windows.Forms.ToolStripMenuItem();
            this.miAcceptCopy = new System.Windows.Forms.ToolStripMenuItem();
            this.lblViewWarning = new System.Windows.Forms.Label();
            this.splitContainerAll = new System.Windows.Forms.SplitContainer();
            this.splitContainerTop = new System.Windows.Forms.SplitContainer();
            this.wrapDrawControl1 = new WeltaRia.Wrap.WrapDrawControl();
            this.drawControl1 = new WeltaRia.DEC.DrawControl();
            this.unitAndPricingControl1 = new WeltaRia.DECGraphic.UnitAndPricingControl();
            this.splitContainerLimits = new System.Windows.Forms.SplitContainer();
            this.splitContainerMiddle = new System.Windows.Forms.SplitContainer();
            this.groupBoxQuestions = new System.Windows.Forms.GroupBox();
            this.questionGroupPropListControl1 = new WeltaRia.DECGraphic.QuestionGroupPropListControl();
            this.questionGroupTreeControl1 = new WeltaRia.DECGraphic.QuestionGroupTreeControl();
            this.groupBoxAnswers = new System.Windows.Forms.GroupBox();
            this.answerControl1 = new WeltaRia.DECGraphic.AnswerControl();
            this.groupBoxActiveQuestion = new System.Windows.Forms.GroupBox();
            this.labelActiveQuestion = new System.Windows.Forms.Label();
            this.ttpDecInfo = new System.Windows.Forms.ToolTip(this.components);
            this.hpHelpProvider = new System.Windows.Forms.HelpProvider();
            toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            miDefaultAccept = new System.Windows.Forms.ToolStripMenuItem();
            this.groupBoxLimitations.SuspendLayout();
            this.panelLowerButtons.SuspendLayout();
            this.pnlUpdatePreferences.SuspendLayout();
            this.pnlSpecialOrder.SuspendLayout();
            this.pnlQuantity.SuspendLayout();
            this.contextMenuStripAccept.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerAll)).BeginInit();
            this.splitContainerAll.Panel1.SuspendLayout();
            this.splitContainerAll.Panel2.SuspendLayout();
            this.splitContainerAll.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerTop)).BeginInit();
            this.splitContainerTop.Panel1.SuspendLayout();
            this.splitContainerTop.Panel2.SuspendLayout();
            this.splitContainerTop.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerLimits)).BeginInit();
            this.splitContainerLimits.Panel1.SuspendLayout();
            this.splitContainerLimits.Panel2.SuspendLayout();
            this.splitContainerLimits.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerMiddle)).BeginInit();
            this.splitContainerMiddle.Panel1.SuspendLayout();
            this.splitContainerMiddle.Panel2.SuspendLayout();
            this.splitContainerMiddle.SuspendLayout();
            this.groupBoxQuestions.SuspendLayout();
            this.groupBoxAnswers.SuspendLayout();
            this.groupBoxActiveQuestion.SuspendLayout();
            this.SuspendLayout();
            // 
            // toolStripSeparator1
            // 
            toolStripSeparator1.Name = "toolStripSeparator1";
            resources.ApplyResources(toolStripSeparator1, "toolStripSeparator1");
            // 
            // miDefaultAccept
            // 
            miDefaultAccept.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.miDefaultAcceptClose,
            this.miDefaultAcceptNew,
            this.miDefaultAcceptCopy});
            miDefaultAccept.Name = "miDefaultAccept";
            resources.ApplyResources(miDefaultAccept, "miDefaultAccept");
            // 
            // miDefaultAcceptClose
            // 
            this.miDefaultAcceptClose.Checked = true;
            this.miDefaultAcceptClose.CheckState = System.Windows.Forms.CheckState.Checked;
            this.miDefaultAcceptClose.Name = "miDefaultAcceptClose";
            resources.ApplyResources(this.miDefaultAcceptClose, "miDefaultAcceptClose");
            this.miDefaultAcceptClose.Click += new System.EventHandler(this.miDefaultAcceptOption_Click);
            // 
            // miDefaultAcceptNew
            // 
            this.miDefaultAcceptNew.Name = "miDefaultAcceptNew";
            resources.ApplyResources(this.miDefaultAcceptNew, "miDefaultAcceptNew");
            this.miDefaultAcceptNew.Click += new System.EventHandler(this.miDefaultAcceptOption_Click);
            // 
            // miDefaultAcceptCopy
            // 
            this.miDefaultAcceptCopy.Name = "miDefaultAcceptCopy";
            resources.ApplyResources(this.miDefaultAcceptCopy, "miDefaultAcceptCopy");
            this.miDefaultAcceptCopy.Click += new System.EventHandler(this.miDefaultAcceptOption_Click);
            // 
            // groupBoxLimitations
            // 
            this.groupBoxLimitations.Controls.Add(this.limitationContainer);
            resources.ApplyResources(this.groupBoxLimitations, "groupBoxLimitations");
            this.groupBoxLimitations.Name = "groupBoxLimitations";
            this.groupBoxLimitations.TabStop = false;
            // 
            // limitationContainer
            // 
            resources.ApplyResources(this.limitationContainer, "limitationContainer");
            this.limitationContainer.Name = "limitationContainer";
            // 
            // panelLowerButtons
            // 
            this.panelLowerButtons.Controls.Add(this.pnlUpdatePreferences);
            this.panelLowerButtons.Controls.Add(this.pnlSpecialOrder);
            this.panelLowerButtons.Controls.Add(this.pnlQuantity);
            this.panelLowerButtons.Controls.Add(this.btnViewAll);
            this.panelLowerButtons.Controls.Add(this.btnParts);
            this.panelLowerButtons.Controls.Add(this.butOther);
            this.panelLowerButtons.Controls.Add(this.butView);
            this.panelLowerButtons.Controls.Add(this.btnCancel);
            this.panelLowerButtons.Controls.Add(this.btnAccept);
            this.panelLowerButtons.Controls.Add(this.lblViewWarning);
            resources.ApplyResources(this.panelLowerButtons, "panelLowerButtons");
            this.panelLowerButtons.Name = "panelLowerButtons";
            // 
            // pnlUpdatePreferences
            // 
            this.pnlUpdatePreferences.Controls.Add(this.chkUpdatePreferences);
            resources.ApplyResources(this.pnlUpdatePreferences, "pnlUpdatePreferences");
            this.pnlUpdatePreferences.Name = "pnlUpdatePreferences";
            // 
            // chkUpdatePreferences
            // 
            resources.ApplyResources(this.chkUpdatePreferences, "chkUpdatePreferences");
            this.chkUpdatePreferences.Name = "chkUpdatePreferences";
            // 
            // pnlSpecialOrder
            // 
            this.pnlSpecialOrder.Controls.Add(this.checkSpecial);
            resources.ApplyResources(this.pnlSpecialOrder, "pnlSpecialOrder");
            this.pnlSpecialOrder.Name = "pnlSpecialOrder";
            // 
            // checkSpecial
            // 
            resources.ApplyResources(this.checkSpecial, "checkSpecial");
            this.checkSpecial.Name = "checkSpecial";
            this.checkSpecial.CheckedChanged += new System.EventHandler(this.checkSpecial_CheckedChanged);
            // 
            // pnlQuantity
            // 
            this.pnlQuantity.Controls.Add(this.lblQty);
            this.pnlQuantity.Controls.Add(this.textQuantity);
            resources.ApplyResources(this.pnlQuantity, "pnlQuantity");
            this.pnlQuantity.Name = "pnlQuantity";
            // 
            // lblQty
            // 
            resources.ApplyResources(this.lblQty, "lblQty");
            this.lblQty.Name = "lblQty";
            // 
            // textQuantity
            // 
            resources.ApplyResources(this.textQuantity, "textQuantity");
            this.textQuantity.Name = "textQuantity";
            // 
            // btnViewAll
            // 
            resources.ApplyResources(this.btnViewAll, "btnViewAll");
            this.btnViewAll.Name = "btnViewAll";
            this.ttpDecInfo.SetToolTip(this.btnViewAll, resources.GetString("btnViewAll.ToolTip"));
            this.btnViewAll.UseVisualStyleBackColor = true;
            this.btnViewAll.Click += new System.EventHandler(this.btnViewAll_Click);
            // 
            // btnParts
            // 
            resources.ApplyResources(this.btnParts, "btnParts");
            this.btnParts.Name = "btnParts";
            this.btnParts.UseVisualStyleBackColor = true;
            this.btnParts.Click += new System.EventHandler(this.btnParts_Click);
            // 
            // butOther
            // 
            this.butOther.ContextMenu = this.contextOther;
            resources.ApplyResources(this.butOther, "butOther");
            this.butOther.Name = "butOther";
            this.butOther.Click += new System.EventHandler(this.butOther_Click);
            // 
            // contextOther
            // 
            this.contextOther.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemExportUnit,
            this.menuItemImportUnit,
            this.menuItemCompareUnit,
            this.mnuExportPricing,
            this.mnuConfiguratorOptions});
            // 
            // menuItemExportUnit
            // 
            this.menuItemExportUnit.Index = 0;
            this.menuItemExportUnit.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemExportToFile,
            this.menuItemExportToClip});
            resources.ApplyResources(this.menuItemExportUnit, "menuItemExportUnit");
            // 
            // menuItemExportToFile
            // 
            this.menuItemExportToFile.Index = 0;
            resources.ApplyResources(this.menuItemExportToFile, "menuItemExportToFile");
            this.menuItemExportToFile.Click += new System.EventHandler(this.menuItemExportToFile_Click);
            // 
            // menuItemExportToClip
            // 
            this.menuItemExportToClip.Index = 1;
            resources.ApplyResources(this.menuItemExportToClip, "menuItemExportToClip");
            this.menuItemExportToClip.Click += new System.EventHandler(this.menuItemExportToClipboard_Click);
            // 
            // menuItemImportUnit
            // 
            this.menuItemImportUnit.Index = 1;
            this.menuItemImportUnit.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemImportFromFile,
            this.menuItemImportFromClip});
            resources.ApplyResources(this.menuItemImportUnit, "menuItemImportUnit");
            // 
            // menuItemImportFromFile
            // 
            this.menuItemImportFromFile.Index = 0;
            resources.ApplyResources(this.menuItemImportFromFile, "menuItemImportFromFile");
            this.menuItemImportFromFile.Click += new System.EventHandler(this.menuItemImportFromFile_Click);
            // 
            // menuItemImportFromClip
            // 
            this.menuItemImportFromClip.Index = 1;
            resources.ApplyResources(this.menuItemImportFromClip, "menuItemImportFromClip");
            this.menuItemImportFromClip.Click += new System.EventHandler(this.menuItemImportFromClipboard_Click);
            // 
            // menuItemCompareUnit
            // 
            this.menuItemCompareUnit.Index = 2;
            this.menuItemCompareUnit.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItem4});
            resources.ApplyResources(this.menuItemCompareUnit, "menuItemCompareUnit");
            // 
            // menuItem4
            // 
            this.menuItem4.Index = 0;
            resources.ApplyResources(this.menuItem4, "menuItem4");
            // 
            // mnuExportPricing
            // 
            this.mnuExportPricing.Index = 3;
            this.mnuExportPricing.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuExportPricingBreakdownToCSV});
            resources.ApplyResources(this.mnuExportPricing, "mnuExportPricing");
            // 
            // mnuExportPricingBreakdownToCSV
            // 
            this.mnuExportPricingBreakdownToCSV.Index = 0;
            resources.ApplyResources(this.mnuExportPricingBreakdownToCSV, "mnuExportPricingBreakdownToCSV");
            // 
            // mnuConfiguratorOptions
            // 
            this.mnuConfiguratorOptions.Index = 4;
            resources.ApplyResources(this.mnuConfiguratorOptions, "mnuConfiguratorOptions");
            this.mnuConfiguratorOptions.Click += new System.EventHandler(this.mnuConfiguratorOptions_Click);
            // 
            // butView
            // 
            this.butView.ContextMenu = this.contextMenuDEC;
            resources.ApplyResources(this.butView, "butView");
            this.butView.Name = "butView";
            this.butView.Click += new System.EventHandler(this.butView_Click);
            // 
            // contextMenuDEC
            // 
            this.contextMenuDEC.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItem1,
            this.menuItem2,
            this.menuItemDPRating,
            this.menuItemCounters,
            this.mnuContextMenuDECWindowInformation,
            this.mnuViewSizingCalculations,
            this.menuItemViewDescription});
            // 
            // menuItem1
            // 
            this.menuItem1.Index = 0;
            this.menuItem1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemFlatBOM,
            this.menuItemMultiBomText,
            this.menuItemMultiBomForm,
            this.menuItemMultiBomXml});
            resources.ApplyResources(this.menuItem1, "menuItem1");
            // 
            // menuItemFlatBOM
            // 
            this.menuItemFlatBOM.Index = 0;
            resources.ApplyResources(this.menuItemFlatBOM, "menuItemFlatBOM");
            this.menuItemFlatBOM.Click += new System.EventHandler(this.menuItemFlatBOM_Click);
            // 
            // menuItemMultiBomText
            // 
            this.menuItemMultiBomText.Index = 1;
            resources.ApplyResources(this.menuItemMultiBomText, "menuItemMultiBomText");
            this.menuItemMultiBomText.Click += new System.EventHandler(this.menuItemMultiBomText_Click);
            // 
            // menuItemMultiBomForm
            // 
            this.menuItemMultiBomForm.Index = 2;
            resources.ApplyResources(this.menuItemMultiBomForm, "menuItemMultiBomForm");
            this.menuItemMultiBomForm.Click += new System.EventHandler(this.menuItemMultiBomForm_Click);
            // 
            // menuItemMultiBomXml
            // 
            this.menuItemMultiBomXml.Index = 3;
            resources.ApplyResources(this.menuItemMultiBomXml, "menuItemMultiBomXml");
            this.menuItemMultiBomXml.Click += new System.EventHandler(this.menuItemMultiBomXml_Click);
            // 
            // menuItem2
            // 
            this.menuItem2.Index = 1;
            this.menuItem2.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemViewPrice,
            this.mnuPricingBreakdown});
            resources.ApplyResources(this.menuItem2, "menuItem2");
            // 
            // menuItemViewPrice
            // 
            this.menuItemViewPrice.Index = 0;
            resources.ApplyResources(this.menuItemViewPrice, "menuItemViewPrice");
            this.menuItemViewPrice.Click += new System.EventHandler(this.menuItemViewPrice_Click);
            // 
            // mnuPricingBreakdown
            // 
            this.mnuPricingBreakdown.Index = 1;
            resources.ApplyResources(this.mnuPricingBreakdown, "mnuPricingBreakdown");
            this.mnuPricingBreakdown.Click += new System.EventHandler(this.mnuPricingBreakdown_Click);
            // 
            // menuItemDPRating
            // 
            this.menuItemDPRating.Index = 2;
            resources.ApplyResources(this.menuItemDPRating, "menuItemDPRating");
            this.menuItemDPRating.Click += new System.EventHandler(this.menuItemDPRating_Click);
            // 
            // menuItemCounters
            // 
            this.menuItemCounters.Index = 3;
            resources.ApplyResources(this.menuItemCounters, "menuItemCounters");
            this.menuItemCounters.Click += new System.EventHandler(this.menuItemCounters_Click);
            // 
            // mnuContextMenuDECWindowInformation
            // 
            this.mnuContextMenuDECWindowInformation.Index = 4;
            resources.ApplyResources(this.mnuContextMenuDECWindowInformation, "mnuContextMenuDECWindowInformation");
            this.mnuContextMenuDECWindowInformation.Click += new System.EventHandler(this.mnuContextMenuDECWindowInformation_Click_1);
            // 
            // mnuViewSizingCalculations
            // 
            this.mnuViewSizingCalculations.Index = 5;
            resources.ApplyResources(this.mnuViewSizingCalculations, "mnuViewSizingCalculations");
            this.mnuViewSizingCalculations.Click += new System.EventHandler(this.mnuViewSizingCalculations_Click_1);
            // 
            // menuItemViewDescription
            // 
            this.menuItemViewDescription.Index = 6;
            resources.ApplyResources(this.menuItemViewDescription, "menuItemViewDescription");
            this.menuItemViewDescription.Click += new System.EventHandler(this.menuItemViewDescription_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.ContextMenuStrip = this.contextMenuStripAccept;
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.NoCommandClick = false;
            this.btnAccept.NoDropDown = true;
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // contextMenuStripAccept
            // 
            this.contextMenuStripAccept.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.miAcceptClose,
            this.miAcceptNew,
            this.miAcceptCopy,
            toolStripSeparator1,
            miDefaultAccept});
            resources.ApplyResources(this.contextMenuStripAccept, "contextMenuStripAccept");
            this.contextMenuStripAccept.Name = "contextMenuStripAccept";
            this.contextMenuStripAccept.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuStripAccept_Opening);
            // 
            // miAcceptClose
            // 
            this.miAcceptClose.Name = "miAcceptClose";
            resources.ApplyResources(this.miAcceptClose, "miAcceptClose");
            this.miAcceptClose.Click += new System.EventHandler(this.miAcceptClose_Click);
            // 
            // miAcceptNew
            // 
            this.miAcceptNew.Name = "miAcceptNew";
            resources.ApplyResources(this.miAcceptNew, "miAcceptNew");
            this.miAcceptNew.Click += new System.EventHandler(this.miAcceptNew_Click);
            // 
            // miAcceptCopy
            // 
            this.miAcceptCopy.Name = "miAcceptCopy";
            resources.ApplyResources(this.miAcceptCopy, "miAcceptCopy");
            this.miAcceptCopy.Click += new System.EventHandler(this.miAcceptCopy_Click);
            // 
            // lblViewWarning
            // 
            resources.ApplyResources(this.lblViewWarning, "lblViewWarning");
            this.lblViewWarning.Name = "lblViewWarning";
            // 
            // splitContainerAll
            // 
            resources.ApplyResources(this.splitContainerAll, "splitContainerAll");
            this.splitContainerAll.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.splitContainerAll.Name = "splitContainerAll";
            // 
            // splitContainerAll.Panel1
            // 
            this.splitContainerAll.Panel1.Controls.Add(this.splitContainerTop);
            // 
            // splitContainerAll.Panel2
            // 
            this.splitContainerAll.Panel2.Controls.Add(this.splitContainerLimits);
            // 
            // splitContainerTop
            // 
            resources.ApplyResources(this.splitContainerTop, "splitContainerTop");
            this.splitContainerTop.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.splitContainerTop.Name = "splitContainerTop";
            // 
            // splitContainerTop.Panel1
            // 
            this.splitContainerTop.Panel1.Controls.Add(this.wrapDrawControl1);
            this.splitContainerTop.Panel1.Controls.Add(this.drawControl1);
            // 
            // splitContainerTop.Panel2
            // 
            this.splitContainerTop.Panel2.Controls.Add(this.unitAndPricingControl1);
            // 
            // wrapDrawControl1
            // 
            resources.ApplyResources(this.wrapDrawControl1, "wrapDrawControl1");
            this.wrapDrawControl1.Name = "wrapDrawControl1";
            this.wrapDrawControl1.Selected = 0;
            this.wrapDrawControl1.TabStop = false;
            // 
            // drawControl1
            // 
            this.drawControl1.BackColor = System.Drawing.SystemColors.Control;
            this.drawControl1.HotLayerSelectable = false;
            this.drawControl1.LayerSelectable = false;
            this.drawControl1.MultiSelect = false;
            resources.ApplyResources(this.drawControl1, "drawControl1");
            this.drawControl1.Name = "drawControl1";
            this.drawControl1.NotHotOpacity = ((byte)(255));
            this.drawControl1.StandardlyDisplayDimensions = false;
            this.drawControl1.TabStop = false;
            this.drawControl1.UseStandardLogicForDisplayingDimensions = true;
            this.drawControl1.CustomMenuItemClicked += new System.EventHandler<DorroTo.RenderControl.CustomMenuItemClickedEventArgs>(this.drawControl1_CustomMenuItemClicked);
            // 
            // unitAndPricingControl1
            // 
            this.unitAndPricingControl1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.unitAndPricingControl1.CustomerPricingTabName = "Customer Pricing";
            resources.ApplyResources(this.unitAndPricingControl1, "unitAndPricingControl1");
            this.unitAndPricingControl1.Name = "unitAndPricingControl1";
            this.unitAndPricingControl1.NoEvents = false;
            // 
            // splitContainerLimits
            // 
            resources.ApplyResources(this.splitContainerLimits, "splitContainerLimits");
            this.splitContainerLimits.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.splitContainerLimits.Name = "splitContainerLimits";
            // 
            // splitContainerLimits.Panel1
            // 
            this.splitContainerLimits.Panel1.Controls.Add(this.splitContainerMiddle);
            // 
            // splitContainerLimits.Panel2
            // 
            this.splitContainerLimits.Panel2.Controls.Add(this.groupBoxLimitations);
            // 
            // splitContainerMiddle
            // 
            resources.ApplyResources(this.splitContainerMiddle, "splitContainerMiddle");
            this.splitContainerMiddle.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.splitContainerMiddle.Name = "splitContainerMiddle";
            // 
            // splitContainerMiddle.Panel1
            // 
            this.splitContainerMiddle.Panel1.Controls.Add(this.groupBoxQuestions);
            // 
            // splitContainerMiddle.Panel2
            // 
            this.splitContainerMiddle.Panel2.Controls.Add(this.groupBoxAnswers);
            this.splitContainerMiddle.Panel2.Controls.Add(this.groupBoxActiveQuestion);
            // 
            // groupBoxQuestions
            // 
            this.groupBoxQuestions.Controls.Add(this.questionGroupPropListControl1);
            this.groupBoxQuestions.Controls.Add(this.questionGroupTreeControl1);
            resources.ApplyResources(this.groupBoxQuestions, "groupBoxQuestions");
            this.groupBoxQuestions.Name = "groupBoxQuestions";
            this.groupBoxQuestions.TabStop = false;
            // 
            // questionGroupPropListControl1
            // 
            resources.ApplyResources(this.questionGroupPropListControl1, "questionGroupPropListControl1");
            this.questionGroupPropListControl1.Name = "questionGroupPropListControl1";
            // 
            // questionGroupTreeControl1
            // 
            resources.ApplyResources(this.questionGroupTreeControl1, "questionGroupTreeControl1");
            this.questionGroupTreeControl1.Name = "questionGroupTreeControl1";
            // 
            // groupBoxAnswers
            // 
            this.groupBoxAnswers.Controls.Add(this.answerControl1);
            resources.ApplyResources(this.groupBoxAnswers, "groupBoxAnswers");
            this.groupBoxAnswers.Name = "groupBoxAnswers";
            this.groupBoxAnswers.TabStop = false;
            // 
            // answerControl1
            // 
            resources.ApplyResources(this.answerControl1, "answerControl1");
            this.answerControl1.Name = "answerControl1";
            this.answerControl1.ShowSelectionControls = true;
            // 
            // groupBoxActiveQuestion
            // 
            this.groupBoxActiveQuestion.Controls.Add(this.labelActiveQuestion);
            resources.ApplyResources(this.groupBoxActiveQuestion, "groupBoxActiveQuestion");
            this.groupBoxActiveQuestion.Name = "groupBoxActiveQuestion";
            this.groupBoxActiveQuestion.TabStop = false;
            // 
            // labelActiveQuestion
            // 
            this.labelActiveQuestion.BackColor = System.Drawing.SystemColors.ControlLightLight;
            resources.ApplyResources(this.labelActiveQuestion, "labelActiveQuestion");
            this.labelActiveQuestion.Name = "labelActiveQuestion";
            // 
            // FormMain
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.splitContainerAll);
            this.Controls.Add(this.panelLowerButtons);
            this.HelpButton = true;
            this.hpHelpProvider.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.Name = "FormMain";
            this.hpHelpProvider.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this.Load += new System.EventHandler(this.FormMain_Load);
            this.Shown += new System.EventHandler(this.FormMain_Shown);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.FormMain_KeyDown);
            this.groupBoxLimitations.ResumeLayout(false);
            this.panelLowerButtons.ResumeLayout(false);
            this.pnlUpdatePreferences.ResumeLayout(false);
            this.pnlSpecialOrder.ResumeLayout(false);
            this.pnlQuantity.ResumeLayout(false);
            this.pnlQuantity.PerformLayout();
            this.contextMenuStripAccept.ResumeLayout(false);
            this.splitContainerAll.Panel1.ResumeLayout(false);
            this.splitContainerAll.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerAll)).EndInit();
            this.splitContainerAll.ResumeLayout(false);
            this.splitContainerTop.Panel1.ResumeLayout(false);
            this.splitContainerTop.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerTop)).EndInit();
            this.splitContainerTop.ResumeLayout(false);
            this.splitContainerLimits.Panel1.ResumeLayout(false);
            this.splitContainerLimits.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerLimits)).EndInit();
            this.splitContainerLimits.ResumeLayout(false);
            this.splitContainerMiddle.Panel1.ResumeLayout(false);
            this.splitContainerMiddle.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerMiddle)).EndInit();
            this.splitContainerMiddle.ResumeLayout(false);
            this.groupBoxQuestions.ResumeLayout(false);
            this.groupBoxAnswers.ResumeLayout(false);
            this.groupBoxActiveQuestion.ResumeLayout(false);
            this.ResumeLayout(false);

		}
	}
}
