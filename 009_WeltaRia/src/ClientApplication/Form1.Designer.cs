namespace WeltaRia.ClientApplication
{
    public partial class Form1
    {
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Form1));
            this.toolBar1 = new System.Windows.Forms.ToolStrip();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.toolBarButtonNewQuote = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonCustom1 = new System.Windows.Forms.ToolStripButton();
            this.toolStripButtonQuotes = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonCredit = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonRemake = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonNewReturn = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonContractAdjustment = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonCreatePO = new System.Windows.Forms.ToolStripButton();
            this.toolbarButtonCreateQuoteFromOpportunity = new System.Windows.Forms.ToolStripButton();
            this.tssbFind = new System.Windows.Forms.ToolStripSplitButton();
            this.tsmiFindQuote = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiFindCustomer = new System.Windows.Forms.ToolStripMenuItem();
            this.toolBarButtonFindQuote = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonCopyQuote = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonCreateAlternate = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonSaveQuote = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonSaveQuoteAs = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonSendQuote = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonOpenQuote = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonCloseQuote = new System.Windows.Forms.ToolStripButton();
            this.toolBarButton5 = new System.Windows.Forms.ToolStripSeparator();
            this.toolBarButtonLeadTime = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonReject = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonEngineering = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonCertify = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonContractBook = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonOrder = new System.Windows.Forms.ToolStripButton();
            this.toolStripButtonCreateQuoteFromTemplate = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonOrderIntegration = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonStartWorkflow = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonCreateTemplate = new System.Windows.Forms.ToolStripButton();
            this.toolBarButton15 = new System.Windows.Forms.ToolStripSeparator();
            this.toolBarButtonPrint = new System.Windows.Forms.ToolStripSplitButton();
            this.tsmiPrint = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiEmail = new System.Windows.Forms.ToolStripMenuItem();
            this.toolBarButtonPrintNoDropdown = new System.Windows.Forms.ToolStripButton();
            this.toolBarButton6 = new System.Windows.Forms.ToolStripSeparator();
            this.toolBarButtonCustomIntegration = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonMessages = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonReports = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonExternalApp1 = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonExternalApp2 = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonExternalApp3 = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonServiceOrder = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonReleaseScreens = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonResourceScheduling = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonPurchaseOrders = new System.Windows.Forms.ToolStripButton();
            this.toolStripButtonHelp = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonExitSupport = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonLogOff = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonTouchQuote = new System.Windows.Forms.ToolStripButton();
            this.toolBarButtonSaveToSKU = new System.Windows.Forms.ToolStripButton();
            this.tsmiDashboardOpen = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiDashboardLaunchBrowser = new System.Windows.Forms.ToolStripMenuItem();
            this.panelContactUserControl = new System.Windows.Forms.Panel();
            this.panel5 = new System.Windows.Forms.Panel();
            this.mainMenu1 = new System.Windows.Forms.MenuStrip();
            this.panel1 = new System.Windows.Forms.Panel();
            this.scProjectAndContact = new System.Windows.Forms.SplitContainer();
            this.projectControl1 = new ProjectControl();
            this.panel2 = new System.Windows.Forms.Panel();
            this.m_oQuoteControl = new QuoteControl();
            this.splitter1 = new System.Windows.Forms.Splitter();
            this.menuItem20 = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItem21 = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItem19 = new System.Windows.Forms.ToolStripMenuItem();
            this.contextMenuProjectWindow = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.contextMenu1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.menuItem26 = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItem27 = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItem28 = new System.Windows.Forms.ToolStripMenuItem();
            this.statusStripMain = new System.Windows.Forms.StatusStrip();
            this.toolStripStatusLabelUser = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelMessageCount = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelNetworkStatus = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelSupportSession = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelApplicationUpdate = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolBar1.SuspendLayout();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.scProjectAndContact)).BeginInit();
            this.scProjectAndContact.Panel1.SuspendLayout();
            this.scProjectAndContact.Panel2.SuspendLayout();
            this.scProjectAndContact.SuspendLayout();
            this.panel2.SuspendLayout();
            this.contextMenuProjectWindow.SuspendLayout();
            this.contextMenu1.SuspendLayout();
            this.statusStripMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // toolBar1
            // 
            this.toolBar1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolBar1.ImageList = this.imageList1;
            this.toolBar1.ImageScalingSize = new System.Drawing.Size(32, 32);
            this.toolBar1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolBarButtonNewQuote,
            this.toolBarButtonCustom1,
            this.toolStripButtonQuotes,
            this.toolBarButtonCredit,
            this.toolBarButtonRemake,
            this.toolBarButtonNewReturn,
            this.toolBarButtonContractAdjustment,
            this.toolBarButtonCreatePO,
            this.toolbarButtonCreateQuoteFromOpportunity,
            this.tssbFind,
            this.toolBarButtonFindQuote,
            this.toolBarButtonCopyQuote,
            this.toolBarButtonCreateAlternate,
            this.toolBarButtonSaveQuote,
            this.toolBarButtonSaveQuoteAs,
            this.toolBarButtonSendQuote,
            this.toolBarButtonOpenQuote,
            this.toolBarButtonCloseQuote,
            this.toolBarButton5,
            this.toolBarButtonLeadTime,
            this.toolBarButtonReject,
            this.toolBarButtonEngineering,
            this.toolBarButtonCertify,
            this.toolBarButtonContractBook,
            this.toolBarButtonOrder,
            this.toolBarButtonOrderIntegration,
            this.toolBarButtonStartWorkflow,
            this.toolStripButtonCreateQuoteFromTemplate,
            this.toolBarButtonCreateTemplate,
            this.toolBarButtonSaveToSKU,
            this.toolBarButton15,
            this.toolBarButtonPrint,
            this.toolBarButtonPrintNoDropdown,
            this.toolBarButton6,
            this.toolBarButtonCustomIntegration,
            this.toolBarButtonMessages,
            this.toolBarButtonReports,
            this.toolBarButtonExternalApp1,
            this.toolBarButtonExternalApp2,
            this.toolBarButtonExternalApp3,
            this.toolBarButtonServiceOrder,
            this.toolBarButtonReleaseScreens,
            this.toolBarButtonResourceScheduling,
            this.toolBarButtonPurchaseOrders,
            this.toolStripButtonHelp,
            this.toolBarButtonExitSupport,
            this.toolBarButtonLogOff,
            this.toolBarButtonTouchQuote});
            resources.ApplyResources(this.toolBar1, "toolBar1");
            this.toolBar1.Name = "toolBar1";
            this.toolBar1.ItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.toolBar1_ItemClicked);
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "");
            this.imageList1.Images.SetKeyName(1, "");
            this.imageList1.Images.SetKeyName(2, "");
            this.imageList1.Images.SetKeyName(3, "");
            this.imageList1.Images.SetKeyName(4, "");
            this.imageList1.Images.SetKeyName(5, "");
            this.imageList1.Images.SetKeyName(6, "");
            this.imageList1.Images.SetKeyName(7, "");
            this.imageList1.Images.SetKeyName(8, "");
            this.imageList1.Images.SetKeyName(9, "XPEngineering.ico");
            this.imageList1.Images.SetKeyName(10, "");
            this.imageList1.Images.SetKeyName(11, "");
            this.imageList1.Images.SetKeyName(12, "");
            this.imageList1.Images.SetKeyName(13, "");
            this.imageList1.Images.SetKeyName(14, "");
            this.imageList1.Images.SetKeyName(15, "XPLogOff.ico");
            this.imageList1.Images.SetKeyName(16, "XPQuoteClose.ico");
            // 
            // toolBarButtonNewQuote
            // 
            this.toolBarButtonNewQuote.Image = global::WeltaRia.Properties.Resources.XPNew;
            resources.ApplyResources(this.toolBarButtonNewQuote, "toolBarButtonNewQuote");
            this.toolBarButtonNewQuote.Name = "toolBarButtonNewQuote";
            // 
            // toolBarButtonCustom1
            // 
            resources.ApplyResources(this.toolBarButtonCustom1, "toolBarButtonCustom1");
            this.toolBarButtonCustom1.Name = "toolBarButtonCustom1";
            this.toolBarButtonCustom1.Click += new System.EventHandler(this.toolBarButtonCustom1_Click);
            // 
            // toolStripButtonQuotes
            // 
            this.toolStripButtonQuotes.Image = global::WeltaRia.Properties.Resources.XPNew;
            resources.ApplyResources(this.toolStripButtonQuotes, "toolStripButtonQuotes");
            this.toolStripButtonQuotes.Name = "toolStripButtonQuotes";
            // 
            // toolBarButtonCredit
            // 
            this.toolBarButtonCredit.Image = global::WeltaRia.Properties.Resources.XPNew;
            resources.ApplyResources(this.toolBarButtonCredit, "toolBarButtonCredit");
            this.toolBarButtonCredit.Name = "toolBarButtonCredit";
            // 
            // toolBarButtonRemake
            // 
            this.toolBarButtonRemake.Image = global::WeltaRia.Properties.Resources.XPNew;
            resources.ApplyResources(this.toolBarButtonRemake, "toolBarButtonRemake");
            this.toolBarButtonRemake.Name = "toolBarButtonRemake";
            // 
            // toolBarButtonNewReturn
            // 
            this.toolBarButtonNewReturn.Image = global::WeltaRia.Properties.Resources.Return;
            resources.ApplyResources(this.toolBarButtonNewReturn, "toolBarButtonNewReturn");
            this.toolBarButtonNewReturn.Name = "toolBarButtonNewReturn";
            // 
            // toolBarButtonContractAdjustment
            // 
            this.toolBarButtonContractAdjustment.Image = global::WeltaRia.Properties.Resources.ContractAdj;
            resources.ApplyResources(this.toolBarButtonContractAdjustment, "toolBarButtonContractAdjustment");
            this.toolBarButtonContractAdjustment.Name = "toolBarButtonContractAdjustment";
            // 
            // toolBarButtonCreatePO
            // 
            this.toolBarButtonCreatePO.Image = global::WeltaRia.Properties.Resources.XPNew;
            resources.ApplyResources(this.toolBarButtonCreatePO, "toolBarButtonCreatePO");
            this.toolBarButtonCreatePO.Name = "toolBarButtonCreatePO";
            // 
            // toolbarButtonCreateQuoteFromOpportunity
            // 
            this.toolbarButtonCreateQuoteFromOpportunity.Image = global::WeltaRia.Properties.Resources.XPFolder;
            resources.ApplyResources(this.toolbarButtonCreateQuoteFromOpportunity, "toolbarButtonCreateQuoteFromOpportunity");
            this.toolbarButtonCreateQuoteFromOpportunity.Name = "toolbarButtonCreateQuoteFromOpportunity";
            // 
            // tssbFind
            // 
            this.tssbFind.DropDownButtonWidth = 15;
            this.tssbFind.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
                this.tsmiFindQuote,
                this.tsmiFindCustomer});
            this.tssbFind.Image = global::WeltaRia.Properties.Resources.XPSearch;
            resources.ApplyResources(this.tssbFind, "tssbFind");
            this.tssbFind.Name = "tssbFind";
            this.tssbFind.ButtonClick += new System.EventHandler(this.Find);
            // 
            // tsmiFindQuote
            // 
            this.tsmiFindQuote.Name = "tsmiFindQuote";
            resources.ApplyResources(this.tsmiFindQuote, "tsmiFindQuote");
            this.tsmiFindQuote.Click += new System.EventHandler(this.findQuoteToolStripMenuItem1_Click);
            // 
            // tsmiFindCustomer
            // 
            this.tsmiFindCustomer.Name = "tsmiFindCustomer";
            resources.ApplyResources(this.tsmiFindCustomer, "tsmiFindCustomer");
            this.tsmiFindCustomer.Click += new System.EventHandler(this.findCustomerToolStripMenuItem1_Click);
            // 
            // toolBarButtonFindQuote
            // 
            this.toolBarButtonFindQuote.Image = global::WeltaRia.Properties.Resources.XPSearch;
            resources.ApplyResources(this.toolBarButtonFindQuote, "toolBarButtonFindQuote");
            this.toolBarButtonFindQuote.Name = "toolBarButtonFindQuote";
            // 
            // toolBarButtonCopyQuote
            // 
            this.toolBarButtonCopyQuote.Image = global::WeltaRia.Properties.Resources.Copy;
            resources.ApplyResources(this.toolBarButtonCopyQuote, "toolBarButtonCopyQuote");
            this.toolBarButtonCopyQuote.Name = "toolBarButtonCopyQuote";
            this.toolBarButtonCopyQuote.Click += new System.EventHandler(this.toolBarButtonCopyQuote_Click);
            // 
            // toolBarButtonCreateAlternate
            // 
            this.toolBarButtonCreateAlternate.Image = global::WeltaRia.Properties.Resources.Alternate;
            resources.ApplyResources(this.toolBarButtonCreateAlternate, "toolBarButtonCreateAlternate");
            this.toolBarButtonCreateAlternate.Name = "toolBarButtonCreateAlternate";
            this.toolBarButtonCreateAlternate.Click += new System.EventHandler(this.toolBarButtonCreateAlternate_Click);
            // 
            // toolBarButtonSaveQuote
            // 
            this.toolBarButtonSaveQuote.Image = global::WeltaRia.Properties.Resources.XPSave;
            resources.ApplyResources(this.toolBarButtonSaveQuote, "toolBarButtonSaveQuote");
            this.toolBarButtonSaveQuote.Name = "toolBarButtonSaveQuote";
            // 
            // toolBarButtonSaveQuoteAs
            // 
            this.toolBarButtonSaveQuoteAs.Image = global::WeltaRia.Properties.Resources.XPSave;
            resources.ApplyResources(this.toolBarButtonSaveQuoteAs, "toolBarButtonSaveQuoteAs");
            this.toolBarButtonSaveQuoteAs.Name = "toolBarButtonSaveQuoteAs";
            // 
            // toolBarButtonSendQuote
            // 
            this.toolBarButtonSendQuote.Image = global::WeltaRia.Properties.Resources.XPEngineering;
            resources.ApplyResources(this.toolBarButtonSendQuote, "toolBarButtonSendQuote");
            this.toolBarButtonSendQuote.Name = "toolBarButtonSendQuote";
            // 
            // toolBarButtonOpenQuote
            // 
            this.toolBarButtonOpenQuote.Image = global::WeltaRia.Properties.Resources.XPSearch;
            resources.ApplyResources(this.toolBarButtonOpenQuote, "toolBarButtonOpenQuote");
            this.toolBarButtonOpenQuote.Name = "toolBarButtonOpenQuote";
            // 
            // toolBarButtonCloseQuote
            // 
            this.toolBarButtonCloseQuote.Image = global::WeltaRia.Properties.Resources.XPQuoteClose;
            resources.ApplyResources(this.toolBarButtonCloseQuote, "toolBarButtonCloseQuote");
            this.toolBarButtonCloseQuote.Name = "toolBarButtonCloseQuote";
            // 
            // toolBarButton5
            // 
            this.toolBarButton5.Name = "toolBarButton5";
            resources.ApplyResources(this.toolBarButton5, "toolBarButton5");
            // 
            // toolBarButtonLeadTime
            // 
            this.toolBarButtonLeadTime.Image = global::WeltaRia.Properties.Resources.XPLeadTime;
            resources.ApplyResources(this.toolBarButtonLeadTime, "toolBarButtonLeadTime");
            this.toolBarButtonLeadTime.Name = "toolBarButtonLeadTime";
            // 
            // toolBarButtonReject
            // 
            resources.ApplyResources(this.toolBarButtonReject, "toolBarButtonReject");
            this.toolBarButtonReject.Name = "toolBarButtonReject";
            // 
            // toolBarButtonEngineering
            // 
            this.toolBarButtonEngineering.Image = global::WeltaRia.Properties.Resources.XPEngineering;
            resources.ApplyResources(this.toolBarButtonEngineering, "toolBarButtonEngineering");
            this.toolBarButtonEngineering.Name = "toolBarButtonEngineering";
            // 
            // toolBarButtonCertify
            // 
            this.toolBarButtonCertify.Image = global::WeltaRia.Properties.Resources.XPCertify;
            resources.ApplyResources(this.toolBarButtonCertify, "toolBarButtonCertify");
            this.toolBarButtonCertify.Name = "toolBarButtonCertify";
            // 
            // toolBarButtonContractBook
            // 
            this.toolBarButtonContractBook.Image = global::WeltaRia.Properties.Resources.XPContract;
            resources.ApplyResources(this.toolBarButtonContractBook, "toolBarButtonContractBook");
            this.toolBarButtonContractBook.Name = "toolBarButtonContractBook";
            // 
            // toolBarButtonOrder
            // 
            this.toolBarButtonOrder.Image = global::WeltaRia.Properties.Resources.XPOrder;
            resources.ApplyResources(this.toolBarButtonOrder, "toolBarButtonOrder");
            this.toolBarButtonOrder.Name = "toolBarButtonOrder";
            // 
            // toolStripButtonCreateQuoteFromTemplate
            // 
            resources.ApplyResources(this.toolStripButtonCreateQuoteFromTemplate, "toolStripButtonCreateQuoteFromTemplate");
            this.toolStripButtonCreateQuoteFromTemplate.Name = "toolStripButtonCreateQuoteFromTemplate";
            // 
            // toolBarButtonOrderIntegration
            // 
            this.toolBarButtonOrderIntegration.Image = global::WeltaRia.Properties.Resources.XPOrderExport;
            resources.ApplyResources(this.toolBarButtonOrderIntegration, "toolBarButtonOrderIntegration");
            this.toolBarButtonOrderIntegration.Name = "toolBarButtonOrderIntegration";
            // 
            // toolBarButtonStartWorkflow
            // 
            this.toolBarButtonStartWorkflow.Image = global::WeltaRia.Properties.Resources.XPWorkflow;
            resources.ApplyResources(this.toolBarButtonStartWorkflow, "toolBarButtonStartWorkflow");
            this.toolBarButtonStartWorkflow.Name = "toolBarButtonStartWorkflow";
            // 
            // toolBarButtonCreateTemplate
            // 
            this.toolBarButtonCreateTemplate.Image = global::WeltaRia.Properties.Resources.XPTemplate;
            resources.ApplyResources(this.toolBarButtonCreateTemplate, "toolBarButtonCreateTemplate");
            this.toolBarButtonCreateTemplate.Name = "toolBarButtonCreateTemplate";
            // 
            // toolBarButton15
            // 
            this.toolBarButton15.Name = "toolBarButton15";
            resources.ApplyResources(this.toolBarButton15, "toolBarButton15");
            // 
            // toolBarButtonPrint
            // 
            this.toolBarButtonPrint.DropDownButtonWidth = 15;
            this.toolBarButtonPrint.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
                this.tsmiPrint,
                this.tsmiEmail});
            this.toolBarButtonPrint.Image = global::WeltaRia.Properties.Resources.XPPrint;
            resources.ApplyResources(this.toolBarButtonPrint, "toolBarButtonPrint");
            this.toolBarButtonPrint.Name = "toolBarButtonPrint";
            this.toolBarButtonPrint.ButtonClick += new System.EventHandler(this.OnPrintQuote);
            // 
            // tsmiPrint
            // 
            this.tsmiPrint.Name = "tsmiPrint";
            resources.ApplyResources(this.tsmiPrint, "tsmiPrint");
            this.tsmiPrint.Click += new System.EventHandler(this.OnPrintQuote);
            // 
            // tsmiEmail
            // 
            this.tsmiEmail.Name = "tsmiEmail";
            resources.ApplyResources(this.tsmiEmail, "tsmiEmail");
            this.tsmiEmail.Click += new System.EventHandler(this.OnPrintQuote);
            // 
            // toolBarButtonPrintNoDropdown
            // 
            this.toolBarButtonPrintNoDropdown.Image = global::WeltaRia.Properties.Resources.XPPrint;
            resources.ApplyResources(this.toolBarButtonPrintNoDropdown, "toolBarButtonPrintNoDropdown");
            this.toolBarButtonPrintNoDropdown.Name = "toolBarButtonPrintNoDropdown";
            this.toolBarButtonPrintNoDropdown.Click += new System.EventHandler(this.OnPrintQuote);
            // 
            // toolBarButton6
            // 
            this.toolBarButton6.Name = "toolBarButton6";
            resources.ApplyResources(this.toolBarButton6, "toolBarButton6");
            // 
            // toolBarButtonCustomIntegration
            // 
            resources.ApplyResources(this.toolBarButtonCustomIntegration, "toolBarButtonCustomIntegration");
            this.toolBarButtonCustomIntegration.Name = "toolBarButtonCustomIntegration";
            this.toolBarButtonCustomIntegration.Click += new System.EventHandler(this.toolBarButtonCustomIntegration_Click);
            // 
            // toolBarButtonMessages
            // 
            this.toolBarButtonMessages.Image = global::WeltaRia.Properties.Resources.XPMessage;
            resources.ApplyResources(this.toolBarButtonMessages, "toolBarButtonMessages");
            this.toolBarButtonMessages.Name = "toolBarButtonMessages";
            // 
            // toolBarButtonReports
            // 
            this.toolBarButtonReports.Image = global::WeltaRia.Properties.Resources.XPPaperwork;
            resources.ApplyResources(this.toolBarButtonReports, "toolBarButtonReports");
            this.toolBarButtonReports.Name = "toolBarButtonReports";
            // 
            // toolBarButtonExternalApp1
            // 
            this.toolBarButtonExternalApp1.Image = global::WeltaRia.Properties.Resources.XPPaperwork;
            resources.ApplyResources(this.toolBarButtonExternalApp1, "toolBarButtonExternalApp1");
            this.toolBarButtonExternalApp1.Name = "toolBarButtonExternalApp1";
            // 
            // toolBarButtonExternalApp2
            // 
            this.toolBarButtonExternalApp2.Image = global::WeltaRia.Properties.Resources.XPPaperwork;
            resources.ApplyResources(this.toolBarButtonExternalApp2, "toolBarButtonExternalApp2");
            this.toolBarButtonExternalApp2.Name = "toolBarButtonExternalApp2";
            // 
            // toolBarButtonExternalApp3
            // 
            this.toolBarButtonExternalApp3.Image = global::WeltaRia.Properties.Resources.XPPaperwork;
            resources.ApplyResources(this.toolBarButtonExternalApp3, "toolBarButtonExternalApp3");
            this.toolBarButtonExternalApp3.Name = "toolBarButtonExternalApp3";
            // 
            // toolBarButtonServiceOrder
            // 
            this.toolBarButtonServiceOrder.Image = global::WeltaRia.Properties.Resources.XPServiceOrderNew;
            resources.ApplyResources(this.toolBarButtonServiceOrder, "toolBarButtonServiceOrder");
            this.toolBarButtonServiceOrder.Name = "toolBarButtonServiceOrder";
            // 
            // toolBarButtonReleaseScreens
            // 
            this.toolBarButtonReleaseScreens.Image = global::WeltaRia.Properties.Resources.XPReleaseScreens;
            resources.ApplyResources(this.toolBarButtonReleaseScreens, "toolBarButtonReleaseScreens");
            this.toolBarButtonReleaseScreens.Name = "toolBarButtonReleaseScreens";
            // 
            // toolBarButtonResourceScheduling
            // 
            this.toolBarButtonResourceScheduling.Image = global::WeltaRia.Properties.Resources.XPResourceScheduling;
            resources.ApplyResources(this.toolBarButtonResourceScheduling, "toolBarButtonResourceScheduling");
            this.toolBarButtonResourceScheduling.Name = "toolBarButtonResourceScheduling";
            // 
            // toolBarButtonPurchaseOrders
            // 
            this.toolBarButtonPurchaseOrders.Image = global::WeltaRia.Properties.Resources.XPPurchasing;
            resources.ApplyResources(this.toolBarButtonPurchaseOrders, "toolBarButtonPurchaseOrders");
            this.toolBarButtonPurchaseOrders.Name = "toolBarButtonPurchaseOrders";
            // 
            // toolStripButtonHelp
            // 
            this.toolStripButtonHelp.Image = global::WeltaRia.Properties.Resources.XPTraining;
            resources.ApplyResources(this.toolStripButtonHelp, "toolStripButtonHelp");
            this.toolStripButtonHelp.Name = "toolStripButtonHelp";
            // 
            // toolBarButtonExitSupport
            // 
            this.toolBarButtonExitSupport.Image = global::WeltaRia.Properties.Resources.XPRework;
            resources.ApplyResources(this.toolBarButtonExitSupport, "toolBarButtonExitSupport");
            this.toolBarButtonExitSupport.Name = "toolBarButtonExitSupport";
            // 
            // toolBarButtonLogOff
            // 
            this.toolBarButtonLogOff.Image = global::WeltaRia.Properties.Resources.XPLogOff;
            resources.ApplyResources(this.toolBarButtonLogOff, "toolBarButtonLogOff");
            this.toolBarButtonLogOff.Name = "toolBarButtonLogOff";
            // 
            // toolBarButtonTouchQuote
            // 
            resources.ApplyResources(this.toolBarButtonTouchQuote, "toolBarButtonTouchQuote");
            this.toolBarButtonTouchQuote.Name = "toolBarButtonTouchQuote";
            // 
            // toolBarButtonSaveToSKU
            // 
            resources.ApplyResources(this.toolBarButtonSaveToSKU, "toolBarButtonSaveToSKU");
            this.toolBarButtonSaveToSKU.Name = "toolBarButtonSaveToSKU";
            // 
            // tsmiDashboardOpen
            // 
            this.tsmiDashboardOpen.Name = "tsmiDashboardOpen";
            resources.ApplyResources(this.tsmiDashboardOpen, "tsmiDashboardOpen");
            // 
            // tsmiDashboardLaunchBrowser
            // 
            this.tsmiDashboardLaunchBrowser.Name = "tsmiDashboardLaunchBrowser";
            resources.ApplyResources(this.tsmiDashboardLaunchBrowser, "tsmiDashboardLaunchBrowser");
            // 
            // panelContactUserControl
            // 
            resources.ApplyResources(this.panelContactUserControl, "panelContactUserControl");
            this.panelContactUserControl.Name = "panelContactUserControl";
            // 
            // panel5
            // 
            resources.ApplyResources(this.panel5, "panel5");
            this.panel5.Name = "panel5";
            // 
            // mainMenu1
            // 
            resources.ApplyResources(this.mainMenu1, "mainMenu1");
            this.mainMenu1.Name = "mainMenu1";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.scProjectAndContact);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // scProjectAndContact
            // 
            resources.ApplyResources(this.scProjectAndContact, "scProjectAndContact");
            this.scProjectAndContact.Name = "scProjectAndContact";
            // 
            // scProjectAndContact.Panel1
            // 
            this.scProjectAndContact.Panel1.Controls.Add(this.projectControl1);
            // 
            // scProjectAndContact.Panel2
            // 
            this.scProjectAndContact.Panel2.Controls.Add(this.panelContactUserControl);
            // 
            // projectControl1
            // 
            resources.ApplyResources(this.projectControl1, "projectControl1");
            this.projectControl1.Name = "projectControl1";
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.m_oQuoteControl);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // m_oQuoteControl
            // 
            resources.ApplyResources(this.m_oQuoteControl, "m_oQuoteControl");
            this.m_oQuoteControl.BookingEnabled = false;
            this.m_oQuoteControl.BookingVisible = false;
            this.m_oQuoteControl.CertifyEnabled = false;
            this.m_oQuoteControl.CertifyVisible = false;
            this.m_oQuoteControl.ContractEnabled = false;
            this.m_oQuoteControl.ContractVisible = false;
            this.m_oQuoteControl.DragAndDrop = false;
            this.m_oQuoteControl.EngineeringEnabled = false;
            this.m_oQuoteControl.EngineeringVisible = false;
            this.m_oQuoteControl.LeadTimeEnabled = false;
            this.m_oQuoteControl.LeadTimeVisible = false;
            this.m_oQuoteControl.Name = "m_oQuoteControl";
            this.m_oQuoteControl.OrderEnabled = false;
            this.m_oQuoteControl.OrderVisible = false;
            this.m_oQuoteControl.PrintEnabled = false;
            this.m_oQuoteControl.PrintVisible = true;
            this.m_oQuoteControl.QuotePreloadRunning = false;
            this.m_oQuoteControl.QuoteTabsStillExist = false;
            this.m_oQuoteControl.SaveAsEnabled = false;
            this.m_oQuoteControl.SaveEnabled = false;
            this.m_oQuoteControl.SendQuoteEnabled = false;
            this.m_oQuoteControl.StartRemoved = false;
            // 
            // splitter1
            // 
            resources.ApplyResources(this.splitter1, "splitter1");
            this.splitter1.Name = "splitter1";
            this.splitter1.TabStop = false;
            // 
            // menuItem20
            // 
            this.menuItem20.Name = "menuItem20";
            resources.ApplyResources(this.menuItem20, "menuItem20");
            // 
            // menuItem21
            // 
            this.menuItem21.Name = "menuItem21";
            resources.ApplyResources(this.menuItem21, "menuItem21");
            // 
            // menuItem19
            // 
            this.menuItem19.Name = "menuItem19";
            resources.ApplyResources(this.menuItem19, "menuItem19");
            // 
            // contextMenuProjectWindow
            // 
            this.contextMenuProjectWindow.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.menuItem19,
            this.menuItem20,
            this.menuItem21});
            this.contextMenuProjectWindow.Name = "contextMenuProjectWindow";
            resources.ApplyResources(this.contextMenuProjectWindow, "contextMenuProjectWindow");
            // 
            // contextMenu1
            // 
            this.contextMenu1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.menuItem26,
            this.menuItem27,
            this.menuItem28});
            this.contextMenu1.Name = "contextMenu1";
            resources.ApplyResources(this.contextMenu1, "contextMenu1");
            // 
            // menuItem26
            // 
            this.menuItem26.Name = "menuItem26";
            resources.ApplyResources(this.menuItem26, "menuItem26");
            // 
            // menuItem27
            // 
            this.menuItem27.Name = "menuItem27";
            resources.ApplyResources(this.menuItem27, "menuItem27");
            // 
            // menuItem28
            // 
            this.menuItem28.Name = "menuItem28";
            resources.ApplyResources(this.menuItem28, "menuItem28");
            // 
            // statusStripMain
            // 
            this.statusStripMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripStatusLabelUser,
            this.toolStripStatusLabelMessageCount,
            this.toolStripStatusLabelNetworkStatus,
            this.toolStripStatusLabelSupportSession,
            this.toolStripStatusLabelApplicationUpdate});
            this.statusStripMain.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow;
            resources.ApplyResources(this.statusStripMain, "statusStripMain");
            this.statusStripMain.Name = "statusStripMain";
            // 
            // toolStripStatusLabelUser
            // 
            this.toolStripStatusLabelUser.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right;
            this.toolStripStatusLabelUser.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.toolStripStatusLabelUser.DoubleClickEnabled = true;
            this.toolStripStatusLabelUser.Name = "toolStripStatusLabelUser";
            resources.ApplyResources(this.toolStripStatusLabelUser, "toolStripStatusLabelUser");
            this.toolStripStatusLabelUser.DoubleClick += new System.EventHandler(this.toolStripStatusLabelUser_DoubleClick);
            // 
            // toolStripStatusLabelMessageCount
            // 
            this.toolStripStatusLabelMessageCount.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right;
            this.toolStripStatusLabelMessageCount.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.toolStripStatusLabelMessageCount.DoubleClickEnabled = true;
            this.toolStripStatusLabelMessageCount.Name = "toolStripStatusLabelMessageCount";
            resources.ApplyResources(this.toolStripStatusLabelMessageCount, "toolStripStatusLabelMessageCount");
            this.toolStripStatusLabelMessageCount.DoubleClick += new System.EventHandler(this.toolStripStatusLabelMessageCount_DoubleClick);
            // 
            // toolStripStatusLabelNetworkStatus
            // 
            this.toolStripStatusLabelNetworkStatus.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right;
            this.toolStripStatusLabelNetworkStatus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.toolStripStatusLabelNetworkStatus.DoubleClickEnabled = true;
            this.toolStripStatusLabelNetworkStatus.Name = "toolStripStatusLabelNetworkStatus";
            resources.ApplyResources(this.toolStripStatusLabelNetworkStatus, "toolStripStatusLabelNetworkStatus");
            this.toolStripStatusLabelNetworkStatus.DoubleClick += new System.EventHandler(this.toolStripStatusLabelNetworkStatus_DoubleClick);
            // 
            // toolStripStatusLabelSupportSession
            // 
            this.toolStripStatusLabelSupportSession.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(204)))), ((int)(((byte)(204)))), ((int)(((byte)(0)))));
            this.toolStripStatusLabelSupportSession.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right;
            this.toolStripStatusLabelSupportSession.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.toolStripStatusLabelSupportSession.Name = "toolStripStatusLabelSupportSession";
            resources.ApplyResources(this.toolStripStatusLabelSupportSession, "toolStripStatusLabelSupportSession");
            // 
            // toolStripStatusLabelApplicationUpdate
            // 
            this.toolStripStatusLabelApplicationUpdate.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(128)))), ((int)(((byte)(128)))));
            this.toolStripStatusLabelApplicationUpdate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.toolStripStatusLabelApplicationUpdate.Name = "toolStripStatusLabelApplicationUpdate";
            resources.ApplyResources(this.toolStripStatusLabelApplicationUpdate, "toolStripStatusLabelApplicationUpdate");
            // 
            // Form1
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.splitter1);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.panel5);
            this.Controls.Add(this.toolBar1);
            this.Controls.Add(this.mainMenu1);
            this.Controls.Add(this.statusStripMain);
            this.KeyPreview = true;
            this.MainMenuStrip = mainMenu1;
            this.Name = "Form1";
            this.Activated += new System.EventHandler(this.Form1_Activated);
            this.Closing += new System.ComponentModel.CancelEventHandler(this.ClosingApplication);
            this.Load += new System.EventHandler(this.Form1_Load);
            this.Shown += new System.EventHandler(this.Form1_Shown);
            this.toolBar1.ResumeLayout(false);
            this.toolBar1.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.scProjectAndContact.Panel1.ResumeLayout(false);
            this.scProjectAndContact.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.scProjectAndContact)).EndInit();
            this.scProjectAndContact.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.contextMenuProjectWindow.ResumeLayout(false);
            this.contextMenu1.ResumeLayout(false);
            this.statusStripMain.ResumeLayout(false);
            this.statusStripMain.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}
