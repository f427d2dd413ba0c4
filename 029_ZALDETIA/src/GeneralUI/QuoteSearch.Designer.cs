namespace ZALDETIA.GeneralUI
{
	partial class QuoteSearch
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Component Designer generated code

		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(QuoteSearch));
            this.ttpQuoteSearch = new System.Windows.Forms.ToolTip(this.components);
            this.contextMenuListView1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.resetSearchResultsColumnsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.panelUseQuoteCache = new System.Windows.Forms.Panel();
            this.chkUseCache = new System.Windows.Forms.CheckBox();
            this.pnlSearchOptions = new System.Windows.Forms.Panel();
            this.grpSearchLocation = new System.Windows.Forms.GroupBox();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.ckxServer = new System.Windows.Forms.CheckBox();
            this.checkBoxArchive = new System.Windows.Forms.CheckBox();
            this.butFind = new System.Windows.Forms.Button();
            this.butNew = new System.Windows.Forms.Button();
            this.butCancel = new System.Windows.Forms.Button();
            this.propControlGeneral = new DorroTo.PropControl.PropControl();
            this.pnlSearch = new System.Windows.Forms.Panel();
            this.pnlPropControl = new System.Windows.Forms.Panel();
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tpGeneral = new System.Windows.Forms.TabPage();
            this.tpShipping = new System.Windows.Forms.TabPage();
            this.propControlShipping = new DorroTo.PropControl.PropControl();
            this.tpBilling = new System.Windows.Forms.TabPage();
            this.propControlBilling = new DorroTo.PropControl.PropControl();
            this.tpAddress = new System.Windows.Forms.TabPage();
            this.pnlAddressTab = new System.Windows.Forms.Panel();
            this.pnlAddressCtrl = new System.Windows.Forms.Panel();
            this.ctlSoldtoAddressSearch = new ZALDETIA.GeneralUI.ctlAddressSearch();
            this.pnlBottom = new System.Windows.Forms.Panel();
            this.panelNewQuote = new System.Windows.Forms.Panel();
            this.buttonNewQuote = new System.Windows.Forms.Button();
            this.panelOpenQuote = new System.Windows.Forms.Panel();
            this.butOpen = new System.Windows.Forms.Button();
            this.panelCancelButton = new System.Windows.Forms.Panel();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.pnlSearchLocation = new System.Windows.Forms.Panel();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.btnSearch = new System.Windows.Forms.Button();
            this.btnClear = new System.Windows.Forms.Button();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.listView1 = new System.Windows.Forms.ListView();
            this.gbVendorQuotes = new System.Windows.Forms.GroupBox();
            this.listView2 = new System.Windows.Forms.ListView();
            this.VendorName = new System.Windows.Forms.ColumnHeader();
            this.QuoteNumber = new System.Windows.Forms.ColumnHeader();
            this.LineItems = new System.Windows.Forms.ColumnHeader();
            this.contextMenuListView1.SuspendLayout();
            this.panelUseQuoteCache.SuspendLayout();
            this.pnlSearchOptions.SuspendLayout();
            this.grpSearchLocation.SuspendLayout();
            this.flowLayoutPanel1.SuspendLayout();
            this.pnlSearch.SuspendLayout();
            this.pnlPropControl.SuspendLayout();
            this.tabControl1.SuspendLayout();
            this.tpGeneral.SuspendLayout();
            this.tpShipping.SuspendLayout();
            this.tpBilling.SuspendLayout();
            this.tpAddress.SuspendLayout();
            this.pnlAddressTab.SuspendLayout();
            this.pnlAddressCtrl.SuspendLayout();
            this.pnlBottom.SuspendLayout();
            this.panelNewQuote.SuspendLayout();
            this.panelOpenQuote.SuspendLayout();
            this.panelCancelButton.SuspendLayout();
            this.pnlSearchLocation.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.gbVendorQuotes.SuspendLayout();
            this.SuspendLayout();
            // 
            // contextMenuListView1
            // 
            this.contextMenuListView1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.resetSearchResultsColumnsToolStripMenuItem});
            this.contextMenuListView1.Name = "contextMenuListView1";
            resources.ApplyResources(this.contextMenuListView1, "contextMenuListView1");
            // 
            // resetSearchResultsColumnsToolStripMenuItem
            // 
            this.resetSearchResultsColumnsToolStripMenuItem.Name = "resetSearchResultsColumnsToolStripMenuItem";
            resources.ApplyResources(this.resetSearchResultsColumnsToolStripMenuItem, "resetSearchResultsColumnsToolStripMenuItem");
            this.resetSearchResultsColumnsToolStripMenuItem.Click += new System.EventHandler(this.resetSearchResultsColumnsToolStripMenuItem_Click);
            // 
            // panelUseQuoteCache
            // 
            this.panelUseQuoteCache.Controls.Add(this.chkUseCache);
            resources.ApplyResources(this.panelUseQuoteCache, "panelUseQuoteCache");
            this.panelUseQuoteCache.Name = "panelUseQuoteCache";
            // 
            // chkUseCache
            // 
            resources.ApplyResources(this.chkUseCache, "chkUseCache");
            this.chkUseCache.Checked = true;
            this.chkUseCache.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkUseCache.Name = "chkUseCache";
            this.chkUseCache.CheckedChanged += new System.EventHandler(this.chkUseCache_CheckedChanged);
            // 
            // pnlSearchOptions
            // 
            this.pnlSearchOptions.Controls.Add(this.grpSearchLocation);
            this.pnlSearchOptions.Controls.Add(this.butFind);
            this.pnlSearchOptions.Controls.Add(this.butNew);
            this.pnlSearchOptions.Controls.Add(this.butCancel);
            resources.ApplyResources(this.pnlSearchOptions, "pnlSearchOptions");
            this.pnlSearchOptions.Name = "pnlSearchOptions";
            // 
            // grpSearchLocation
            // 
            this.grpSearchLocation.Controls.Add(this.flowLayoutPanel1);
            resources.ApplyResources(this.grpSearchLocation, "grpSearchLocation");
            this.grpSearchLocation.Name = "grpSearchLocation";
            this.grpSearchLocation.TabStop = false;
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.Controls.Add(this.ckxServer);
            this.flowLayoutPanel1.Controls.Add(this.checkBoxArchive);
            resources.ApplyResources(this.flowLayoutPanel1, "flowLayoutPanel1");
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            // 
            // ckxServer
            // 
            this.ckxServer.AutoCheck = false;
            resources.ApplyResources(this.ckxServer, "ckxServer");
            this.ckxServer.Name = "ckxServer";
            this.ckxServer.Click += new System.EventHandler(this.ckxServer_Click);
            // 
            // checkBoxArchive
            // 
            resources.ApplyResources(this.checkBoxArchive, "checkBoxArchive");
            this.checkBoxArchive.Name = "checkBoxArchive";
            this.checkBoxArchive.CheckedChanged += new System.EventHandler(this.checkBoxArchive_CheckedChanged);
            // 
            // butFind
            // 
            resources.ApplyResources(this.butFind, "butFind");
            this.butFind.Name = "butFind";
            this.butFind.Click += new System.EventHandler(this.butFind_Click);
            // 
            // butNew
            // 
            resources.ApplyResources(this.butNew, "butNew");
            this.butNew.Name = "butNew";
            this.butNew.Click += new System.EventHandler(this.butNew_Click);
            // 
            // butCancel
            // 
            this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.butCancel, "butCancel");
            this.butCancel.Name = "butCancel";
            this.butCancel.Click += new System.EventHandler(this.butCancel_Click);
            // 
            // propControlGeneral
            // 
            this.propControlGeneral.AutoAdvanceToAnyProperty = false;
            this.propControlGeneral.BackColor = System.Drawing.SystemColors.ControlLightLight;
            resources.ApplyResources(this.propControlGeneral, "propControlGeneral");
            this.propControlGeneral.EnableAutoAdvance = false;
            this.propControlGeneral.GoToNextControlOnEnter = false;
            this.propControlGeneral.HelpDisabled = false;
            this.propControlGeneral.HideSelection = true;
            this.propControlGeneral.Name = "propControlGeneral";
            this.propControlGeneral.SelectedID = new System.Guid("00000000-0000-0000-0000-000000000000");
            // 
            // pnlSearch
            // 
            resources.ApplyResources(this.pnlSearch, "pnlSearch");
            this.pnlSearch.Controls.Add(this.pnlPropControl);
            this.pnlSearch.Controls.Add(this.pnlSearchOptions);
            this.pnlSearch.Name = "pnlSearch";
            // 
            // pnlPropControl
            // 
            resources.ApplyResources(this.pnlPropControl, "pnlPropControl");
            this.pnlPropControl.Controls.Add(this.tabControl1);
            this.pnlPropControl.Name = "pnlPropControl";
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tpGeneral);
            this.tabControl1.Controls.Add(this.tpShipping);
            this.tabControl1.Controls.Add(this.tpBilling);
            this.tabControl1.Controls.Add(this.tpAddress);
            resources.ApplyResources(this.tabControl1, "tabControl1");
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            // 
            // tpGeneral
            // 
            this.tpGeneral.Controls.Add(this.propControlGeneral);
            resources.ApplyResources(this.tpGeneral, "tpGeneral");
            this.tpGeneral.Name = "tpGeneral";
            this.tpGeneral.UseVisualStyleBackColor = true;
            // 
            // tpShipping
            // 
            this.tpShipping.Controls.Add(this.propControlShipping);
            resources.ApplyResources(this.tpShipping, "tpShipping");
            this.tpShipping.Name = "tpShipping";
            this.tpShipping.UseVisualStyleBackColor = true;
            // 
            // propControlShipping
            // 
            this.propControlShipping.AutoAdvanceToAnyProperty = false;
            this.propControlShipping.BackColor = System.Drawing.SystemColors.ControlLightLight;
            resources.ApplyResources(this.propControlShipping, "propControlShipping");
            this.propControlShipping.EnableAutoAdvance = false;
            this.propControlShipping.GoToNextControlOnEnter = false;
            this.propControlShipping.HelpDisabled = false;
            this.propControlShipping.HideSelection = true;
            this.propControlShipping.Name = "propControlShipping";
            this.propControlShipping.SelectedID = new System.Guid("00000000-0000-0000-0000-000000000000");
            // 
            // tpBilling
            // 
            this.tpBilling.Controls.Add(this.propControlBilling);
            resources.ApplyResources(this.tpBilling, "tpBilling");
            this.tpBilling.Name = "tpBilling";
            this.tpBilling.UseVisualStyleBackColor = true;
            // 
            // propControlBilling
            // 
            this.propControlBilling.AutoAdvanceToAnyProperty = false;
            this.propControlBilling.BackColor = System.Drawing.SystemColors.ControlLightLight;
            resources.ApplyResources(this.propControlBilling, "propControlBilling");
            this.propControlBilling.EnableAutoAdvance = false;
            this.propControlBilling.GoToNextControlOnEnter = false;
            this.propControlBilling.HelpDisabled = false;
            this.propControlBilling.HideSelection = true;
            this.propControlBilling.Name = "propControlBilling";
            this.propControlBilling.SelectedID = new System.Guid("00000000-0000-0000-0000-000000000000");
            // 
            // tpAddress
            // 
            this.tpAddress.Controls.Add(this.pnlAddressTab);
            resources.ApplyResources(this.tpAddress, "tpAddress");
            this.tpAddress.Name = "tpAddress";
            this.tpAddress.UseVisualStyleBackColor = true;
            // 
            // pnlAddressTab
            // 
            resources.ApplyResources(this.pnlAddressTab, "pnlAddressTab");
            this.pnlAddressTab.Controls.Add(this.pnlAddressCtrl);
            this.pnlAddressTab.Name = "pnlAddressTab";
            // 
            // pnlAddressCtrl
            // 
            resources.ApplyResources(this.pnlAddressCtrl, "pnlAddressCtrl");
            this.pnlAddressCtrl.Controls.Add(this.ctlSoldtoAddressSearch);
            this.pnlAddressCtrl.Name = "pnlAddressCtrl";
            // 
            // ctlSoldtoAddressSearch
            // 
            resources.ApplyResources(this.ctlSoldtoAddressSearch, "ctlSoldtoAddressSearch");
            this.ctlSoldtoAddressSearch.Name = "ctlSoldtoAddressSearch";
            // 
            // pnlBottom
            // 
            this.pnlBottom.Controls.Add(this.panelUseQuoteCache);
            this.pnlBottom.Controls.Add(this.panelNewQuote);
            this.pnlBottom.Controls.Add(this.panelOpenQuote);
            this.pnlBottom.Controls.Add(this.panelCancelButton);
            resources.ApplyResources(this.pnlBottom, "pnlBottom");
            this.pnlBottom.Name = "pnlBottom";
            // 
            // panelNewQuote
            // 
            this.panelNewQuote.Controls.Add(this.buttonNewQuote);
            resources.ApplyResources(this.panelNewQuote, "panelNewQuote");
            this.panelNewQuote.Name = "panelNewQuote";
            // 
            // buttonNewQuote
            // 
            resources.ApplyResources(this.buttonNewQuote, "buttonNewQuote");
            this.buttonNewQuote.Name = "buttonNewQuote";
            this.buttonNewQuote.Click += new System.EventHandler(this.buttonNewQuote_Click);
            // 
            // panelOpenQuote
            // 
            this.panelOpenQuote.Controls.Add(this.butOpen);
            resources.ApplyResources(this.panelOpenQuote, "panelOpenQuote");
            this.panelOpenQuote.Name = "panelOpenQuote";
            // 
            // butOpen
            // 
            resources.ApplyResources(this.butOpen, "butOpen");
            this.butOpen.Name = "butOpen";
            this.butOpen.Click += new System.EventHandler(this.butOpen_Click);
            // 
            // panelCancelButton
            // 
            this.panelCancelButton.Controls.Add(this.buttonCancel);
            resources.ApplyResources(this.panelCancelButton, "panelCancelButton");
            this.panelCancelButton.Name = "panelCancelButton";
            // 
            // buttonCancel
            // 
            resources.ApplyResources(this.buttonCancel, "buttonCancel");
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Name = "buttonCancel";
            // 
            // pnlSearchLocation
            // 
            this.pnlSearchLocation.Controls.Add(this.tableLayoutPanel2);
            resources.ApplyResources(this.pnlSearchLocation, "pnlSearchLocation");
            this.pnlSearchLocation.Name = "pnlSearchLocation";
            // 
            // tableLayoutPanel2
            // 
            resources.ApplyResources(this.tableLayoutPanel2, "tableLayoutPanel2");
            this.tableLayoutPanel2.Controls.Add(this.btnSearch, 2, 0);
            this.tableLayoutPanel2.Controls.Add(this.btnClear, 3, 0);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            // 
            // btnSearch
            // 
            resources.ApplyResources(this.btnSearch, "btnSearch");
            this.btnSearch.Name = "btnSearch";
            this.btnSearch.UseVisualStyleBackColor = true;
            this.btnSearch.Click += new System.EventHandler(this.butFind_Click);
            // 
            // btnClear
            // 
            resources.ApplyResources(this.btnClear, "btnClear");
            this.btnClear.Name = "btnClear";
            this.btnClear.UseVisualStyleBackColor = true;
            this.btnClear.Click += new System.EventHandler(this.butNew_Click);
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.listView1);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.gbVendorQuotes);
            // 
            // listView1
            // 
            this.listView1.AllowColumnReorder = true;
            this.listView1.ContextMenuStrip = this.contextMenuListView1;
            this.listView1.Cursor = System.Windows.Forms.Cursors.Arrow;
            resources.ApplyResources(this.listView1, "listView1");
            this.listView1.FullRowSelect = true;
            this.listView1.HideSelection = false;
            this.listView1.Name = "listView1";
            this.listView1.UseCompatibleStateImageBehavior = false;
            this.listView1.View = System.Windows.Forms.View.Details;
            this.listView1.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.listView1_ColumnClick);
            this.listView1.SelectedIndexChanged += new System.EventHandler(this.listView1_SelectedIndexChanged);
            this.listView1.DoubleClick += new System.EventHandler(this.listView1_DoubleClick);
            // 
            // gbVendorQuotes
            // 
            this.gbVendorQuotes.Controls.Add(this.listView2);
            resources.ApplyResources(this.gbVendorQuotes, "gbVendorQuotes");
            this.gbVendorQuotes.Name = "gbVendorQuotes";
            this.gbVendorQuotes.TabStop = false;
            // 
            // listView2
            // 
            this.listView2.AllowColumnReorder = true;
            this.listView2.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.VendorName,
            this.QuoteNumber,
            this.LineItems});
            resources.ApplyResources(this.listView2, "listView2");
            this.listView2.FullRowSelect = true;
            this.listView2.Name = "listView2";
            this.listView2.UseCompatibleStateImageBehavior = false;
            this.listView2.View = System.Windows.Forms.View.Details;
            // 
            // VendorName
            // 
            resources.ApplyResources(this.VendorName, "VendorName");
            // 
            // QuoteNumber
            // 
            resources.ApplyResources(this.QuoteNumber, "QuoteNumber");
            // 
            // LineItems
            // 
            resources.ApplyResources(this.LineItems, "LineItems");
            // 
            // QuoteSearch
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitContainer1);
            this.Controls.Add(this.pnlSearchLocation);
            this.Controls.Add(this.pnlBottom);
            this.Controls.Add(this.pnlSearch);
            this.Name = "QuoteSearch";
            this.contextMenuListView1.ResumeLayout(false);
            this.panelUseQuoteCache.ResumeLayout(false);
            this.pnlSearchOptions.ResumeLayout(false);
            this.grpSearchLocation.ResumeLayout(false);
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            this.pnlSearch.ResumeLayout(false);
            this.pnlPropControl.ResumeLayout(false);
            this.tabControl1.ResumeLayout(false);
            this.tpGeneral.ResumeLayout(false);
            this.tpShipping.ResumeLayout(false);
            this.tpBilling.ResumeLayout(false);
            this.tpAddress.ResumeLayout(false);
            this.pnlAddressTab.ResumeLayout(false);
            this.pnlAddressCtrl.ResumeLayout(false);
            this.pnlAddressCtrl.PerformLayout();
            this.pnlBottom.ResumeLayout(false);
            this.panelNewQuote.ResumeLayout(false);
            this.panelOpenQuote.ResumeLayout(false);
            this.panelCancelButton.ResumeLayout(false);
            this.pnlSearchLocation.ResumeLayout(false);
            this.tableLayoutPanel2.ResumeLayout(false);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
            this.splitContainer1.ResumeLayout(false);
            this.gbVendorQuotes.ResumeLayout(false);
            this.ResumeLayout(false);

		}

		#endregion
		private System.Windows.Forms.ToolTip ttpQuoteSearch;
        private System.Windows.Forms.Panel pnlSearchOptions;
        private System.Windows.Forms.CheckBox ckxServer;
        private System.Windows.Forms.Button butFind;
        private System.Windows.Forms.Button butNew;
        private System.Windows.Forms.Button butCancel;
        private DorroTo.PropControl.PropControl propControlGeneral;
        private System.Windows.Forms.Panel pnlSearch;
        private System.Windows.Forms.Panel pnlBottom;
        private System.Windows.Forms.Panel pnlSearchLocation;
        private System.Windows.Forms.CheckBox checkBoxArchive;
        private System.Windows.Forms.Panel panelNewQuote;
        private System.Windows.Forms.Button buttonNewQuote;
        private System.Windows.Forms.Panel panelOpenQuote;
        private System.Windows.Forms.Button butOpen;
        private System.Windows.Forms.Panel panelUseQuoteCache;
        private System.Windows.Forms.CheckBox chkUseCache;
        private System.Windows.Forms.Panel panelCancelButton;
        private System.Windows.Forms.Button buttonCancel;
        private System.Windows.Forms.Panel pnlPropControl;
        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.TabPage tpGeneral;
        private System.Windows.Forms.TabPage tpShipping;
        private System.Windows.Forms.TabPage tpBilling;
        private DorroTo.PropControl.PropControl propControlShipping;
        private DorroTo.PropControl.PropControl propControlBilling;
        private System.Windows.Forms.ContextMenuStrip contextMenuListView1;
        private System.Windows.Forms.ToolStripMenuItem resetSearchResultsColumnsToolStripMenuItem;
		private System.Windows.Forms.GroupBox grpSearchLocation;
		private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
		private System.Windows.Forms.TabPage tpAddress;
		private ctlAddressSearch ctlSoldtoAddressSearch;
        private System.Windows.Forms.SplitContainer splitContainer1;
        private System.Windows.Forms.ListView listView1;
        private System.Windows.Forms.GroupBox gbVendorQuotes;
        private System.Windows.Forms.ListView listView2;
        private System.Windows.Forms.ColumnHeader VendorName;
        private System.Windows.Forms.ColumnHeader QuoteNumber;
        private System.Windows.Forms.ColumnHeader LineItems;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
		private System.Windows.Forms.Button btnSearch;
		private System.Windows.Forms.Button btnClear;
		private System.Windows.Forms.Panel pnlAddressCtrl;
        private System.Windows.Forms.Panel pnlAddressTab;
	}
}
