/*
 * Shows special-order line items for engineering review in a Windows Forms dialog, optionally
 * grouped under a list of quotes, and opens edit, view, mass-change and comment-report dialogs for
 * them. The constructor chooses static or dynamic process steps from configuration, fills the
 * status filter and search controls, and installs a column sorter on each list. The Load event
 * then calls LoadItems, which builds a SQL criteria fragment from the search controls, fetches
 * display rows and fills either the quote list or the line list. Selecting a quote copies that
 * quote's cached rows into the line list, and this step can also claim owner and assignee for the
 * quote. Editing locks the quote, shows a form loaded by reflection, saves, unlocks and reloads
 * while trying to keep the selection. The bLoading flag stops reloads and assignment writes while
 * controls are filled from code.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Collections.Generic;
using System.Xml;
using System.Windows.Forms;
using System.Text;
using System.Reflection;
using WeltaRia.WebCommon;

namespace WeltaRia.SpecialOrder
{
    
	/// <summary>
	/// Implements both special-order interfaces; the ordering interface only collects a delegate,
	/// which is then handed on to the edit and mass-change dialogs this form opens.
	/// </summary>
	public class FormSpecialOrderList : System.Windows.Forms.Form, ISpecialOrder, ISpecialOrderForOrdering
	{
        /// <summary>
        /// Releases the designer-created container (context menu, tooltip) before the base form
        /// disposes; the null check covers a form whose container was never created.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        private System.Windows.Forms.SplitContainer splSplitQuotesLines;
        private System.Windows.Forms.Panel pnlOkCancel;
        private System.Windows.Forms.Button butEdit;
        private System.Windows.Forms.Button btnMassChange;
        private System.Windows.Forms.Panel pnlStatus;
        /// <summary>
        /// Holds StatusData entries or StatusDataDynamic entries, depending on
        /// UseDynamicSpecialOrderStatus; edit, view and mass change cast SelectedItem to the
        /// matching type, so the two modes must not be mixed.
        /// </summary>
        private System.Windows.Forms.ComboBox comboFilter;
        private System.Windows.Forms.Label label1;
        /// <summary>
        /// Line list: each item's Tag is a SpecialOrderLineData, sub-item 1 is the "item-line" text
        /// and sub-item 5 is the user comments, indexes that the comment menu and the print report
        /// read directly.
        /// </summary>
        private System.Windows.Forms.ListView listItems;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.Windows.Forms.ColumnHeader columnHeader4;
        private System.Windows.Forms.ColumnHeader chStatus;
        private System.Windows.Forms.ColumnHeader chApprovalStatus;
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.Button btnSearch;
        private System.Windows.Forms.Button btnClearSearch;
        private System.Windows.Forms.Panel pnlSearch;
        private System.Windows.Forms.Button btnView;
        private System.Windows.Forms.Button btnPrintComment;
        private System.Windows.Forms.Panel pnlQuoteAndItemsLists;
        /// <summary>
        /// Quote list: each item's Tag is the SpecialOrderDisplayList of that quote's rows, and
        /// sub-items follow the QUOTE_*_COLUMN constants.
        /// </summary>
        private System.Windows.Forms.ListView lstvQuote;
        private System.Windows.Forms.ColumnHeader chQuoteNumber;
        private System.Windows.Forms.ColumnHeader chClient;
        private System.Windows.Forms.ColumnHeader chSubmissionDate;
        private System.Windows.Forms.ColumnHeader chOrderPending;
        private System.Windows.Forms.ColumnHeader chOrderDate;
        private System.Windows.Forms.ColumnHeader chAssignedTo;
        private System.Windows.Forms.ColumnHeader chToken;
        /// <summary>
        /// Opened from code, only after a right click that lands on the comments column of a line.
        /// </summary>
        private System.Windows.Forms.ContextMenuStrip mnuListItems;
        private System.Windows.Forms.ToolStripMenuItem loadFormToolStripMenuItem;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ColumnHeader chUserComments;
        private System.Windows.Forms.ToolTip ttpListItems;
        private System.Windows.Forms.ToolStripMenuItem setAllToolStripMenuItem;
        private System.Windows.Forms.FlowLayoutPanel flpTopPanel;
        private System.Windows.Forms.TextBox txtQuoteNumber;
        private System.Windows.Forms.ComboBox cboApprovalStatus;
        private System.Windows.Forms.TextBox txtProject;
        private System.Windows.Forms.ComboBox cboStatus;
        private System.Windows.Forms.Label lblStatus;
        private System.Windows.Forms.Label lblUser;
        private System.Windows.Forms.Label lblClient;
        private System.Windows.Forms.ComboBox cboCustomer;
        private System.Windows.Forms.ComboBox cboUser;
        private System.Windows.Forms.Label lblQuoteNumber;
        private System.Windows.Forms.Label lblApprovalStatus;
        private System.Windows.Forms.Label lblProject;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.DateTimePicker dtProjectStartFrom;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.DateTimePicker dtProjectStartTo;
        private System.Windows.Forms.Label lblSubmissionDate;
        private System.Windows.Forms.DateTimePicker dtpSubmissionDateFrom;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.DateTimePicker dtpSubmissionDateTo;
        private System.Windows.Forms.Label lblOrigSub;
        private System.Windows.Forms.DateTimePicker dtpOriginalSubmissionDateFrom;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.FlowLayoutPanel flpBottom;
        private System.Windows.Forms.Label lblOrdered;
        private System.Windows.Forms.ComboBox cboOrdered;
        private System.Windows.Forms.Label lblAssignedTo;
        private System.Windows.Forms.ComboBox cboAssignedTo;
        private System.Windows.Forms.Label lblToken;
        private System.Windows.Forms.TextBox txtToken;
        private System.Windows.Forms.Label lblTerritory;
        private System.Windows.Forms.TextBox txtTerritory;
        private System.Windows.Forms.ColumnHeader chOrigSubmissionDate;
        private System.Windows.Forms.ColumnHeader chTerritoryID;
        private System.Windows.Forms.DateTimePicker dtpOriginalSubmissionDateTo;
        private System.Windows.Forms.Label lblOwner;
        private System.Windows.Forms.ComboBox cboOwner;
        private System.Windows.Forms.ColumnHeader chOwner;

		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormSpecialOrderList));
            this.pnlOkCancel = new System.Windows.Forms.Panel();
            this.btnView = new System.Windows.Forms.Button();
            this.btnClose = new System.Windows.Forms.Button();
            this.btnMassChange = new System.Windows.Forms.Button();
            this.butEdit = new System.Windows.Forms.Button();
            this.pnlStatus = new System.Windows.Forms.Panel();
            this.comboFilter = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.listItems = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
            this.chStatus = new System.Windows.Forms.ColumnHeader();
            this.chApprovalStatus = new System.Windows.Forms.ColumnHeader();
            this.chUserComments = new System.Windows.Forms.ColumnHeader();
            this.btnSearch = new System.Windows.Forms.Button();
            this.btnClearSearch = new System.Windows.Forms.Button();
            this.pnlSearch = new System.Windows.Forms.Panel();
            this.flpTopPanel = new System.Windows.Forms.FlowLayoutPanel();
            this.lblProject = new System.Windows.Forms.Label();
            this.txtProject = new System.Windows.Forms.TextBox();
            this.lblUser = new System.Windows.Forms.Label();
            this.cboUser = new System.Windows.Forms.ComboBox();
            this.lblQuoteNumber = new System.Windows.Forms.Label();
            this.txtQuoteNumber = new System.Windows.Forms.TextBox();
            this.lblClient = new System.Windows.Forms.Label();
            this.cboCustomer = new System.Windows.Forms.ComboBox();
            this.lblApprovalStatus = new System.Windows.Forms.Label();
            this.cboApprovalStatus = new System.Windows.Forms.ComboBox();
            this.lblStatus = new System.Windows.Forms.Label();
            this.cboStatus = new System.Windows.Forms.ComboBox();
            this.flpBottom = new System.Windows.Forms.FlowLayoutPanel();
            this.lblOrdered = new System.Windows.Forms.Label();
            this.cboOrdered = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.dtProjectStartFrom = new System.Windows.Forms.DateTimePicker();
            this.label7 = new System.Windows.Forms.Label();
            this.dtProjectStartTo = new System.Windows.Forms.DateTimePicker();
            this.lblAssignedTo = new System.Windows.Forms.Label();
            this.cboAssignedTo = new System.Windows.Forms.ComboBox();
            this.lblSubmissionDate = new System.Windows.Forms.Label();
            this.dtpSubmissionDateFrom = new System.Windows.Forms.DateTimePicker();
            this.label6 = new System.Windows.Forms.Label();
            this.dtpSubmissionDateTo = new System.Windows.Forms.DateTimePicker();
            this.lblOwner = new System.Windows.Forms.Label();
            this.cboOwner = new System.Windows.Forms.ComboBox();
            this.lblOrigSub = new System.Windows.Forms.Label();
            this.dtpOriginalSubmissionDateFrom = new System.Windows.Forms.DateTimePicker();
            this.label2 = new System.Windows.Forms.Label();
            this.dtpOriginalSubmissionDateTo = new System.Windows.Forms.DateTimePicker();
            this.lblToken = new System.Windows.Forms.Label();
            this.txtToken = new System.Windows.Forms.TextBox();
            this.lblTerritory = new System.Windows.Forms.Label();
            this.txtTerritory = new System.Windows.Forms.TextBox();
            this.btnPrintComment = new System.Windows.Forms.Button();
            this.pnlQuoteAndItemsLists = new System.Windows.Forms.Panel();
            this.splSplitQuotesLines = new System.Windows.Forms.SplitContainer();
            this.lstvQuote = new System.Windows.Forms.ListView();
            this.chQuoteNumber = new System.Windows.Forms.ColumnHeader();
            this.chClient = new System.Windows.Forms.ColumnHeader();
            this.chSubmissionDate = new System.Windows.Forms.ColumnHeader();
            this.chOwner = new System.Windows.Forms.ColumnHeader();
            this.chAssignedTo = new System.Windows.Forms.ColumnHeader();
            this.chToken = new System.Windows.Forms.ColumnHeader();
            this.chOrderPending = new System.Windows.Forms.ColumnHeader();
            this.chOrderDate = new System.Windows.Forms.ColumnHeader();
            this.chOrigSubmissionDate = new System.Windows.Forms.ColumnHeader();
            this.chTerritoryID = new System.Windows.Forms.ColumnHeader();
            this.mnuListItems = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.loadFormToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.setAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ttpListItems = new System.Windows.Forms.ToolTip(this.components);
            this.pnlOkCancel.SuspendLayout();
            this.pnlStatus.SuspendLayout();
            this.pnlSearch.SuspendLayout();
            this.flpTopPanel.SuspendLayout();
            this.flpBottom.SuspendLayout();
            this.pnlQuoteAndItemsLists.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splSplitQuotesLines)).BeginInit();
            this.splSplitQuotesLines.Panel1.SuspendLayout();
            this.splSplitQuotesLines.Panel2.SuspendLayout();
            this.splSplitQuotesLines.SuspendLayout();
            this.mnuListItems.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlOkCancel
            // 
            this.pnlOkCancel.Controls.Add(this.btnView);
            this.pnlOkCancel.Controls.Add(this.btnClose);
            this.pnlOkCancel.Controls.Add(this.btnMassChange);
            this.pnlOkCancel.Controls.Add(this.butEdit);
            resources.ApplyResources(this.pnlOkCancel, "pnlOkCancel");
            this.pnlOkCancel.Name = "pnlOkCancel";
            // 
            // btnView
            // 
            resources.ApplyResources(this.btnView, "btnView");
            this.btnView.Name = "btnView";
            this.btnView.UseVisualStyleBackColor = true;
            this.btnView.Click += new System.EventHandler(this.btnView_Click);
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Name = "btnClose";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // btnMassChange
            // 
            resources.ApplyResources(this.btnMassChange, "btnMassChange");
            this.btnMassChange.Name = "btnMassChange";
            this.btnMassChange.UseVisualStyleBackColor = true;
            this.btnMassChange.Click += new System.EventHandler(this.btnMassChange_Click);
            // 
            // butEdit
            // 
            resources.ApplyResources(this.butEdit, "butEdit");
            this.butEdit.Name = "butEdit";
            this.butEdit.Click += new System.EventHandler(this.butEdit_Click);
            // 
            // pnlStatus
            // 
            this.pnlStatus.Controls.Add(this.comboFilter);
            this.pnlStatus.Controls.Add(this.label1);
            resources.ApplyResources(this.pnlStatus, "pnlStatus");
            this.pnlStatus.Name = "pnlStatus";
            // 
            // comboFilter
            // 
            this.comboFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboFilter, "comboFilter");
            this.comboFilter.Name = "comboFilter";
            this.comboFilter.SelectedIndexChanged += new System.EventHandler(this.comboFilter_SelectedIndexChanged);
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // listItems
            // 
            this.listItems.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader4,
            this.chStatus,
            this.chApprovalStatus,
            this.chUserComments});
            resources.ApplyResources(this.listItems, "listItems");
            this.listItems.FullRowSelect = true;
            this.listItems.HideSelection = false;
            this.listItems.Name = "listItems";
            this.listItems.Sorting = System.Windows.Forms.SortOrder.Ascending;
            this.listItems.UseCompatibleStateImageBehavior = false;
            this.listItems.View = System.Windows.Forms.View.Details;
            this.listItems.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.listItems_ColumnClick);
            this.listItems.SelectedIndexChanged += new System.EventHandler(this.listItems_SelectedIndexChanged);
            this.listItems.DoubleClick += new System.EventHandler(this.butEdit_Click);
            this.listItems.MouseClick += new System.Windows.Forms.MouseEventHandler(this.listItems_MouseClick);
            this.listItems.MouseMove += new System.Windows.Forms.MouseEventHandler(this.listItems_MouseMove);
            // 
            // columnHeader1
            // 
            resources.ApplyResources(this.columnHeader1, "columnHeader1");
            // 
            // columnHeader2
            // 
            resources.ApplyResources(this.columnHeader2, "columnHeader2");
            // 
            // columnHeader4
            // 
            resources.ApplyResources(this.columnHeader4, "columnHeader4");
            // 
            // chStatus
            // 
            resources.ApplyResources(this.chStatus, "chStatus");
            // 
            // chApprovalStatus
            // 
            resources.ApplyResources(this.chApprovalStatus, "chApprovalStatus");
            // 
            // chUserComments
            // 
            resources.ApplyResources(this.chUserComments, "chUserComments");
            // 
            // btnSearch
            // 
            resources.ApplyResources(this.btnSearch, "btnSearch");
            this.btnSearch.Name = "btnSearch";
            this.btnSearch.UseVisualStyleBackColor = true;
            this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
            // 
            // btnClearSearch
            // 
            resources.ApplyResources(this.btnClearSearch, "btnClearSearch");
            this.btnClearSearch.Name = "btnClearSearch";
            this.btnClearSearch.UseVisualStyleBackColor = true;
            this.btnClearSearch.Click += new System.EventHandler(this.btnClearSearch_Click);
            // 
            // pnlSearch
            // 
            this.pnlSearch.Controls.Add(this.flpTopPanel);
            this.pnlSearch.Controls.Add(this.flpBottom);
            this.pnlSearch.Controls.Add(this.btnClearSearch);
            this.pnlSearch.Controls.Add(this.btnSearch);
            this.pnlSearch.Controls.Add(this.btnPrintComment);
            resources.ApplyResources(this.pnlSearch, "pnlSearch");
            this.pnlSearch.Name = "pnlSearch";
            // 
            // flpTopPanel
            // 
            this.flpTopPanel.Controls.Add(this.lblProject);
            this.flpTopPanel.Controls.Add(this.txtProject);
            this.flpTopPanel.Controls.Add(this.lblUser);
            this.flpTopPanel.Controls.Add(this.cboUser);
            this.flpTopPanel.Controls.Add(this.lblQuoteNumber);
            this.flpTopPanel.Controls.Add(this.txtQuoteNumber);
            this.flpTopPanel.Controls.Add(this.lblClient);
            this.flpTopPanel.Controls.Add(this.cboCustomer);
            this.flpTopPanel.Controls.Add(this.lblApprovalStatus);
            this.flpTopPanel.Controls.Add(this.cboApprovalStatus);
            this.flpTopPanel.Controls.Add(this.lblStatus);
            this.flpTopPanel.Controls.Add(this.cboStatus);
            resources.ApplyResources(this.flpTopPanel, "flpTopPanel");
            this.flpTopPanel.Name = "flpTopPanel";
            // 
            // lblProject
            // 
            resources.ApplyResources(this.lblProject, "lblProject");
            this.lblProject.Name = "lblProject";
            // 
            // txtProject
            // 
            resources.ApplyResources(this.txtProject, "txtProject");
            this.txtProject.Name = "txtProject";
            // 
            // lblUser
            // 
            resources.ApplyResources(this.lblUser, "lblUser");
            this.lblUser.Name = "lblUser";
            // 
            // cboUser
            // 
            this.cboUser.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append;
            this.cboUser.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.cboUser.FormattingEnabled = true;
            resources.ApplyResources(this.cboUser, "cboUser");
            this.cboUser.Name = "cboUser";
            // 
            // lblQuoteNumber
            // 
            resources.ApplyResources(this.lblQuoteNumber, "lblQuoteNumber");
            this.lblQuoteNumber.Name = "lblQuoteNumber";
            // 
            // txtQuoteNumber
            // 
            resources.ApplyResources(this.txtQuoteNumber, "txtQuoteNumber");
            this.txtQuoteNumber.Name = "txtQuoteNumber";
            // 
            // lblClient
            // 
            resources.ApplyResources(this.lblClient, "lblClient");
            this.lblClient.Name = "lblClient";
            // 
            // cboCustomer
            // 
            this.cboCustomer.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append;
            this.cboCustomer.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.cboCustomer.FormattingEnabled = true;
            resources.ApplyResources(this.cboCustomer, "cboCustomer");
            this.cboCustomer.Name = "cboCustomer";
            // 
            // lblApprovalStatus
            // 
            resources.ApplyResources(this.lblApprovalStatus, "lblApprovalStatus");
            this.lblApprovalStatus.Name = "lblApprovalStatus";
            // 
            // cboApprovalStatus
            // 
            this.cboApprovalStatus.FormattingEnabled = true;
            resources.ApplyResources(this.cboApprovalStatus, "cboApprovalStatus");
            this.cboApprovalStatus.Name = "cboApprovalStatus";
            // 
            // lblStatus
            // 
            resources.ApplyResources(this.lblStatus, "lblStatus");
            this.lblStatus.Name = "lblStatus";
            // 
            // cboStatus
            // 
            this.cboStatus.FormattingEnabled = true;
            resources.ApplyResources(this.cboStatus, "cboStatus");
            this.cboStatus.Name = "cboStatus";
            // 
            // flpBottom
            // 
            resources.ApplyResources(this.flpBottom, "flpBottom");
            this.flpBottom.Controls.Add(this.lblOrdered);
            this.flpBottom.Controls.Add(this.cboOrdered);
            this.flpBottom.Controls.Add(this.label3);
            this.flpBottom.Controls.Add(this.dtProjectStartFrom);
            this.flpBottom.Controls.Add(this.label7);
            this.flpBottom.Controls.Add(this.dtProjectStartTo);
            this.flpBottom.Controls.Add(this.lblAssignedTo);
            this.flpBottom.Controls.Add(this.cboAssignedTo);
            this.flpBottom.Controls.Add(this.lblSubmissionDate);
            this.flpBottom.Controls.Add(this.dtpSubmissionDateFrom);
            this.flpBottom.Controls.Add(this.label6);
            this.flpBottom.Controls.Add(this.dtpSubmissionDateTo);
            this.flpBottom.Controls.Add(this.lblOwner);
            this.flpBottom.Controls.Add(this.cboOwner);
            this.flpBottom.Controls.Add(this.lblOrigSub);
            this.flpBottom.Controls.Add(this.dtpOriginalSubmissionDateFrom);
            this.flpBottom.Controls.Add(this.label2);
            this.flpBottom.Controls.Add(this.dtpOriginalSubmissionDateTo);
            this.flpBottom.Controls.Add(this.lblToken);
            this.flpBottom.Controls.Add(this.txtToken);
            this.flpBottom.Controls.Add(this.lblTerritory);
            this.flpBottom.Controls.Add(this.txtTerritory);
            this.flpBottom.Name = "flpBottom";
            this.flpBottom.Paint += new System.Windows.Forms.PaintEventHandler(this.flpBottom_Paint);
            // 
            // lblOrdered
            // 
            resources.ApplyResources(this.lblOrdered, "lblOrdered");
            this.lblOrdered.Name = "lblOrdered";
            // 
            // cboOrdered
            // 
            this.cboOrdered.FormattingEnabled = true;
            resources.ApplyResources(this.cboOrdered, "cboOrdered");
            this.cboOrdered.Name = "cboOrdered";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // dtProjectStartFrom
            // 
            this.dtProjectStartFrom.Checked = false;
            this.dtProjectStartFrom.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            resources.ApplyResources(this.dtProjectStartFrom, "dtProjectStartFrom");
            this.dtProjectStartFrom.MaxDate = new System.DateTime(2006, 10, 31, 0, 0, 0, 0);
            this.dtProjectStartFrom.Name = "dtProjectStartFrom";
            this.dtProjectStartFrom.ShowCheckBox = true;
            this.dtProjectStartFrom.Value = new System.DateTime(2006, 10, 31, 0, 0, 0, 0);
            // 
            // label7
            // 
            resources.ApplyResources(this.label7, "label7");
            this.label7.Name = "label7";
            // 
            // dtProjectStartTo
            // 
            this.dtProjectStartTo.Checked = false;
            this.dtProjectStartTo.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            resources.ApplyResources(this.dtProjectStartTo, "dtProjectStartTo");
            this.dtProjectStartTo.Name = "dtProjectStartTo";
            this.dtProjectStartTo.ShowCheckBox = true;
            // 
            // lblAssignedTo
            // 
            resources.ApplyResources(this.lblAssignedTo, "lblAssignedTo");
            this.lblAssignedTo.Name = "lblAssignedTo";
            // 
            // cboAssignedTo
            // 
            this.cboAssignedTo.FormattingEnabled = true;
            resources.ApplyResources(this.cboAssignedTo, "cboAssignedTo");
            this.cboAssignedTo.Name = "cboAssignedTo";
            // 
            // lblSubmissionDate
            // 
            resources.ApplyResources(this.lblSubmissionDate, "lblSubmissionDate");
            this.lblSubmissionDate.Name = "lblSubmissionDate";
            // 
            // dtpSubmissionDateFrom
            // 
            this.dtpSubmissionDateFrom.Checked = false;
            this.dtpSubmissionDateFrom.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            resources.ApplyResources(this.dtpSubmissionDateFrom, "dtpSubmissionDateFrom");
            this.dtpSubmissionDateFrom.MaxDate = new System.DateTime(2006, 10, 31, 0, 0, 0, 0);
            this.dtpSubmissionDateFrom.Name = "dtpSubmissionDateFrom";
            this.dtpSubmissionDateFrom.ShowCheckBox = true;
            this.dtpSubmissionDateFrom.Value = new System.DateTime(2006, 10, 31, 0, 0, 0, 0);
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // dtpSubmissionDateTo
            // 
            this.dtpSubmissionDateTo.Checked = false;
            this.dtpSubmissionDateTo.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            resources.ApplyResources(this.dtpSubmissionDateTo, "dtpSubmissionDateTo");
            this.dtpSubmissionDateTo.Name = "dtpSubmissionDateTo";
            this.dtpSubmissionDateTo.ShowCheckBox = true;
            // 
            // lblOwner
            // 
            resources.ApplyResources(this.lblOwner, "lblOwner");
            this.lblOwner.Name = "lblOwner";
            // 
            // cboOwner
            // 
            this.cboOwner.FormattingEnabled = true;
            resources.ApplyResources(this.cboOwner, "cboOwner");
            this.cboOwner.Name = "cboOwner";
            // 
            // lblOrigSub
            // 
            resources.ApplyResources(this.lblOrigSub, "lblOrigSub");
            this.lblOrigSub.Name = "lblOrigSub";
            // 
            // dtpOriginalSubmissionDateFrom
            // 
            this.dtpOriginalSubmissionDateFrom.Checked = false;
            this.dtpOriginalSubmissionDateFrom.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            resources.ApplyResources(this.dtpOriginalSubmissionDateFrom, "dtpOriginalSubmissionDateFrom");
            this.dtpOriginalSubmissionDateFrom.MaxDate = new System.DateTime(2006, 10, 31, 0, 0, 0, 0);
            this.dtpOriginalSubmissionDateFrom.Name = "dtpOriginalSubmissionDateFrom";
            this.dtpOriginalSubmissionDateFrom.ShowCheckBox = true;
            this.dtpOriginalSubmissionDateFrom.Value = new System.DateTime(2006, 10, 31, 0, 0, 0, 0);
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // dtpOriginalSubmissionDateTo
            // 
            this.dtpOriginalSubmissionDateTo.Checked = false;
            this.dtpOriginalSubmissionDateTo.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            resources.ApplyResources(this.dtpOriginalSubmissionDateTo, "dtpOriginalSubmissionDateTo");
            this.dtpOriginalSubmissionDateTo.Name = "dtpOriginalSubmissionDateTo";
            this.dtpOriginalSubmissionDateTo.ShowCheckBox = true;
            // 
            // lblToken
            // 
            resources.ApplyResources(this.lblToken, "lblToken");
            this.lblToken.Name = "lblToken";
            // 
            // txtToken
            // 
            resources.ApplyResources(this.txtToken, "txtToken");
            this.txtToken.Name = "txtToken";
            // 
            // lblTerritory
            // 
            resources.ApplyResources(this.lblTerritory, "lblTerritory");
            this.lblTerritory.Name = "lblTerritory";
            // 
            // txtTerritory
            // 
            resources.ApplyResources(this.txtTerritory, "txtTerritory");
            this.txtTerritory.Name = "txtTerritory";
            // 
            // btnPrintComment
            // 
            resources.ApplyResources(this.btnPrintComment, "btnPrintComment");
            this.btnPrintComment.Name = "btnPrintComment";
            this.btnPrintComment.UseVisualStyleBackColor = true;
            this.btnPrintComment.Click += new System.EventHandler(this.btnPrintComment_Click);
            // 
            // pnlQuoteAndItemsLists
            // 
            resources.ApplyResources(this.pnlQuoteAndItemsLists, "pnlQuoteAndItemsLists");
            this.pnlQuoteAndItemsLists.Controls.Add(this.splSplitQuotesLines);
            this.pnlQuoteAndItemsLists.Name = "pnlQuoteAndItemsLists";
            // 
            // splSplitQuotesLines
            // 
            resources.ApplyResources(this.splSplitQuotesLines, "splSplitQuotesLines");
            this.splSplitQuotesLines.Panel1.Controls.Add(this.lstvQuote);
            this.splSplitQuotesLines.Panel2.Controls.Add(this.listItems);
            this.splSplitQuotesLines.Name = "splSplitQuotesLines";
            // 
            // lstvQuote
            // 
            this.lstvQuote.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.chQuoteNumber,
            this.chClient,
            this.chSubmissionDate,
            this.chOwner,
            this.chAssignedTo,
            this.chToken,
            this.chOrderPending,
            this.chOrderDate,
            this.chOrigSubmissionDate,
            this.chTerritoryID});
            resources.ApplyResources(this.lstvQuote, "lstvQuote");
            this.lstvQuote.FullRowSelect = true;
            this.lstvQuote.HideSelection = false;
            this.lstvQuote.Name = "lstvQuote";
            this.lstvQuote.Sorting = System.Windows.Forms.SortOrder.Ascending;
            this.lstvQuote.UseCompatibleStateImageBehavior = false;
            this.lstvQuote.View = System.Windows.Forms.View.Details;
            this.lstvQuote.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.lstvQuote_ColumnClick);
            this.lstvQuote.SelectedIndexChanged += new System.EventHandler(this.lstvQuote_SelectedIndexChanged);
            // 
            // chQuoteNumber
            // 
            resources.ApplyResources(this.chQuoteNumber, "chQuoteNumber");
            // 
            // chClient
            // 
            resources.ApplyResources(this.chClient, "chClient");
            // 
            // chSubmissionDate
            // 
            resources.ApplyResources(this.chSubmissionDate, "chSubmissionDate");
            // 
            // chOwner
            // 
            resources.ApplyResources(this.chOwner, "chOwner");
            // 
            // chAssignedTo
            // 
            resources.ApplyResources(this.chAssignedTo, "chAssignedTo");
            // 
            // chToken
            // 
            resources.ApplyResources(this.chToken, "chToken");
            // 
            // chOrderPending
            // 
            resources.ApplyResources(this.chOrderPending, "chOrderPending");
            // 
            // chOrderDate
            // 
            resources.ApplyResources(this.chOrderDate, "chOrderDate");
            // 
            // chOrigSubmissionDate
            // 
            resources.ApplyResources(this.chOrigSubmissionDate, "chOrigSubmissionDate");
            // 
            // chTerritoryID
            // 
            resources.ApplyResources(this.chTerritoryID, "chTerritoryID");
            // 
            // mnuListItems
            // 
            this.mnuListItems.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.loadFormToolStripMenuItem,
            this.setAllToolStripMenuItem});
            this.mnuListItems.Name = "mnuListItems";
            resources.ApplyResources(this.mnuListItems, "mnuListItems");
            // 
            // loadFormToolStripMenuItem
            // 
            this.loadFormToolStripMenuItem.Name = "loadFormToolStripMenuItem";
            resources.ApplyResources(this.loadFormToolStripMenuItem, "loadFormToolStripMenuItem");
            this.loadFormToolStripMenuItem.Click += new System.EventHandler(this.loadFormToolStripMenuItem_Click);
            // 
            // setAllToolStripMenuItem
            // 
            this.setAllToolStripMenuItem.Name = "setAllToolStripMenuItem";
            resources.ApplyResources(this.setAllToolStripMenuItem, "setAllToolStripMenuItem");
            this.setAllToolStripMenuItem.Click += new System.EventHandler(this.setAllToolStripMenuItem_Click);
            // 
            // FormSpecialOrderList
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.Controls.Add(this.pnlOkCancel);
            this.Controls.Add(this.pnlQuoteAndItemsLists);
            this.Controls.Add(this.pnlSearch);
            this.Controls.Add(this.pnlStatus);
            this.MinimizeBox = false;
            this.Name = "FormSpecialOrderList";
            this.Load += new System.EventHandler(this.FormSpecialOrderList_Load);
            this.pnlOkCancel.ResumeLayout(false);
            this.pnlStatus.ResumeLayout(false);
            this.pnlStatus.PerformLayout();
            this.pnlSearch.ResumeLayout(false);
            this.flpTopPanel.ResumeLayout(false);
            this.flpTopPanel.PerformLayout();
            this.flpBottom.ResumeLayout(false);
            this.flpBottom.PerformLayout();
            this.pnlQuoteAndItemsLists.ResumeLayout(false);
            this.splSplitQuotesLines.Panel1.ResumeLayout(false);
            this.splSplitQuotesLines.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splSplitQuotesLines)).EndInit();
            this.splSplitQuotesLines.ResumeLayout(false);
            this.mnuListItems.ResumeLayout(false);
            this.ResumeLayout(false);

        }
		#endregion
        
        #region Local Vars
		/// <summary>
		/// True while the filter combo is being filled or a quote is being reselected after an
		/// edit; it blocks reloads from comboFilter and btnSearch, and blocks the owner and
		/// assignment writes in FillLineItemListView.
		/// </summary>
		private bool bLoading;
        private ZALDETIA.ApplicationObject.clsApplicationObject AppObject;
		/// <summary>
		/// Process configuration whose Steps (static mode) or DynamicSteps (dynamic mode) feed the
		/// filter combo; it is also passed to the edit, view and mass-change dialogs.
		/// </summary>
		private ZALDETIA.ApplicationConfiguration.CustomProcess.CustomProcessConfiguration cpc;
        /// <summary>
        /// Copied from SpecialOrderShowSearch. When true, the search panel replaces the status
        /// panel, loads request status -1, and the comments context menu is available.
        /// </summary>
        private bool m_ShowAllEngineerQuoteStatuses;
        private ListViewColumnSorter lvwColumnSorter;
        private ListViewColumnSorter lvwQuoteColumnSorter;
        /// <summary>
        /// Set in the constructor from the first process step; it lets edit and view go ahead even
        /// when CheckLocking reports the quote as held, and it hides the mass-change button.
        /// </summary>
        private bool m_ReadOnly;
        /// <summary>
        /// Controls whether the ordered and order-date quote columns and the Ordered search combo
        /// are shown and used.
        /// </summary>
        private bool m_SpecialOrderEngineerApprovalOnOrder;

        /// <summary>
        /// Index of the line last right-clicked in the comments column, -1 until such a click. Both
        /// menu handlers check it against the current item count, because the list can be refilled
        /// between the click and the menu choice.
        /// </summary>
        private int m_iIndexForCommentUpdates;
        private WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints;
        /// <summary>
        /// User cache keyed by ID. ProcessInitialLoad first adds a null placeholder for each ID it
        /// sees and then fills in the users the server returns. A null value therefore makes
        /// GetUserName ask the server instead.
        /// </summary>
        private SortedDictionary<Guid, ZALDETIA.User.clsUser> m_oUserInfo;
        /// <summary>
        /// Client cache filled like the user cache. Here GetClientName reports a null wrapper as
        /// "Does not exist" rather than asking the server.
        /// </summary>
        private SortedDictionary<Guid, UserClientDataWrapper> m_oClientInfo;

        /// <summary>
        /// Pairs a client record with a display name cut from its clientName field, for the quote
        /// list's client column.
        /// </summary>
        private class UserClientDataWrapper
        {
            private UserClientData oUserClientData;
            private string sClientName;

            public UserClientDataWrapper(UserClientData Source)
            {
                oUserClientData = Source;
                ComputeClientName();
            }

            /// <summary>
            /// Keeps the text before the last " - " separator, so "North Depot - 17" becomes "North
            /// Depot". If there is no separator, or it sits at position 0, the name stays empty.
            /// </summary>
            public void ComputeClientName()
            {
                sClientName = "";
                string sField = oUserClientData.clientName;
                int iPlace = sField.LastIndexOf(" - ", sField.Length);
                if (iPlace > 0)
                    sClientName = sField.Substring(0, iPlace);
            } 
            public UserClientData UserClientData
            {
                get { return oUserClientData; }
            }

            public string LiteralClientName
            {
                get { return sClientName; }
            }
        }

        /// <summary>
        /// IComparer used as a ListView's item sorter. How a column is compared comes from a
        /// delegate that is called whenever SortColumn is set, so the comparison mode follows the
        /// clicked column.
        /// </summary>
        private class ListViewColumnSorter : System.Collections.IComparer
        {
            public enum ListViewColumnSorterColumnType { StringColumn, NumberColumn, DateTimeColumn };
            /// <summary>
            /// Maps a column index to the comparison mode used for that column.
            /// </summary>
            public delegate ListViewColumnSorterColumnType DetermineColumnTypeFunction(int Column);

            private int ColumnToSort;
            private SortOrder OrderOfSort;
            private CaseInsensitiveComparer ObjectCompare;
            private DetermineColumnTypeFunction DetermineColumnType;
            private ListViewColumnSorterColumnType CurrentColumnType;

            /// <summary>
            /// Order starts as None, so Compare returns 0 for every pair until a column click sets
            /// a direction. SortColumn is assigned through the property so that the type of column
            /// 0 is resolved at once.
            /// </summary>
            public ListViewColumnSorter(DetermineColumnTypeFunction ColumnTypeFxn)
            {
                DetermineColumnType = ColumnTypeFxn;

                SortColumn = 0;
                OrderOfSort = SortOrder.None;
                ObjectCompare = new CaseInsensitiveComparer();
            }

            /// <summary>
            /// Returns a negative, zero or positive result for the two ListViewItems on the current
            /// column, then applies the sort direction.
            /// </summary>
            public int Compare(object x, object y)
            {
                int CompareResult;
                ListViewItem listviewX, listviewY;

                listviewX = (ListViewItem)x;
                listviewY = (ListViewItem)y;

                if (CurrentColumnType == ListViewColumnSorterColumnType.StringColumn)
                {
                    // Text columns use CaseInsensitiveComparer, so "abc" and "ABC" compare as
                    // equal.
                    CompareResult = ObjectCompare.Compare(listviewX.SubItems[ColumnToSort].Text, listviewY.SubItems[ColumnToSort].Text);
                }
                else if (CurrentColumnType == ListViewColumnSorterColumnType.DateTimeColumn)
                {
                    // Date columns compare the DateTime kept in the sub-item Tag, not the
                    // displayed text. CreateDateBasedSubItem puts it there, and a sub-item without
                    // a DateTime Tag would fail this cast.
                    CompareResult = ((DateTime)listviewX.SubItems[ColumnToSort].Tag).CompareTo((DateTime)listviewY.SubItems[ColumnToSort].Tag);
                }
                else
                {
                    // Number columns hold "master-line" text or a plain number and are compared on
                    // the master first, then on the line. For example, "12-3" against "12-10" has
                    // equal masters, and 3 < 10 gives -1, whereas a text comparison would put
                    // "12-10" first.
                    int iXsplitterPos = 0, iYsplitterPos = 0;
                    string sXMaster = "", sXLine = "", sYMaster = "", sYLine = "";

                    string SubItemX = listviewX.SubItems[ColumnToSort].Text;
                    string SubItemY = listviewY.SubItems[ColumnToSort].Text;

                    // A hyphen at index 0 is not treated as a separator, so text such as "-5" is
                    // taken whole as the master and the line becomes 0.
                    iXsplitterPos = SubItemX.IndexOf("-");
                    if (iXsplitterPos > 0)
                    {
                        sXMaster = SubItemX.Substring(0, iXsplitterPos);
                        // The length argument equals the count of characters after the hyphen, so
                        // "12-3" yields master "12" and line "3".
                        sXLine = SubItemX.Substring(iXsplitterPos + 1, SubItemX.Length - sXMaster.Length - 1);
                    }
                    else
                    {
                        sXMaster = SubItemX;
                        sXLine = "0";
                    }
                    iYsplitterPos = SubItemY.IndexOf("-");
                    if (iYsplitterPos > 0)
                    {
                        sYMaster = SubItemY.Substring(0, iYsplitterPos);
                        sYLine = SubItemY.Substring(iYsplitterPos + 1, SubItemY.Length - sYMaster.Length - 1);
                    }
                    else
                    {
                        sYMaster = SubItemY;
                        sYLine = "0";
                    }

                    int iXMaster = 0, iYMaster = 0, iXLine = 0, iYLine = 0;
                    // If a parse fails, that value and any not yet parsed stay 0. When the X
                    // master fails, the Y master is never parsed, so non-numeric text compares as
                    // 0.
                    try
                    {
                        iXMaster = int.Parse(sXMaster);
                        iYMaster = int.Parse(sYMaster);
                    }
                    catch
                    {
                        //not convertible
                    }
                    try
                    {
                        iXLine = int.Parse(sXLine);
                        iYLine = int.Parse(sYLine);
                    }
                    catch
                    {
                        //not convertible
                    }
                    CompareResult = 0;
                    if (iXMaster == iYMaster)
                    {
                        if (iXLine == iYLine)
                        {
                            CompareResult = 0;
                        }
                        else if (iXLine < iYLine)
                        {
                            CompareResult = -1;
                        }
                        else if (iXLine > iYLine)
                        {
                            CompareResult = 1;
                        }
                    }
                    else if (iXMaster < iYMaster)
                    {
                        CompareResult = -1;
                    }
                    else if (iXMaster > iYMaster)
                    {
                        CompareResult = 1;
                    }
                } //end else to to not a date column

                                
                // Descending negates the result, and None returns 0 for every pair.
                if (OrderOfSort == SortOrder.Ascending)
                    return CompareResult;
                else if (OrderOfSort == SortOrder.Descending)
                    return (-CompareResult);
                else
                    return 0;
            }

            /// <summary>
            /// Setting the column also re-resolves its comparison type through the delegate;
            /// setting Order alone keeps the current type.
            /// </summary>
            public int SortColumn
            {
                set
                {
                    ColumnToSort = value;
                    CurrentColumnType = DetermineColumnType(value);
                }
                get
                {
                    return ColumnToSort;
                }
            }

            public SortOrder Order
            {
                set
                {
                    OrderOfSort = value;
                }
                get
                {
                    return OrderOfSort;
                }
            }
        } //end class ListViewColumnSorter

        /// <summary>
        /// Sub-item indexes of lstvQuote; they must match the designer column order and the order
        /// in which FillQuoteListView adds sub-items.
        /// </summary>
        private const int QUOTE_QUOTE_NUMBER_COLUMN = 0;
        private const int QUOTE_CLIENT_COLUMN = 1;
        private const int QUOTE_SUBMISSION_DATE_COLUMN = 2;
        private const int QUOTE_OWNER_COLUMN = 3;
        private const int QUOTE_ASSIGNED_TO_COLUMN = 4;
        /// <summary>
        /// This column shows the quote Token. When orders are not tracked, the constructor widens
        /// it to take the width of the two hidden order columns.
        /// </summary>
        private const int QUOTE_BRAND_COLUMN = 5;
        private const int QUOTE_ORDERED_COLUMN = 6;
        private const int QUOTE_ORDER_DATE_COLUMN = 7;
        private const int QUOTE_ORIG_SUBMISSION_DATE_COLUMN = 8;
        private const int QUOTE_TERRITORY_COLUMN = 9;
        /// <summary>
        /// When more distinct IDs than this (4 × 54 = 216) are cached, ProcessInitialLoad fetches
        /// the full user or client list instead of querying by an ID list.
        /// </summary>
        private const int MAXIMUM_ALLOWABLE_LIST_RETRIEVAL = (4 * 54);

        /// <summary>
        /// Multicast delegate gathered through the ordering interface; it stays null if nothing
        /// registered and is passed on as it is.
        /// </summary>
        private OnQuoteReadyForOrder m_oOrderDelegate;
        #endregion

        #region Interface Methods
        /// <summary>
        /// Combines with any handlers already registered, so registering the same handler twice
        /// makes it run twice.
        /// </summary>
        void ISpecialOrderForOrdering.AddEventOnQuoteReadyForOrder(OnQuoteReadyForOrder oOrderDelegate)
        {
            m_oOrderDelegate += oOrderDelegate;
        }
        #endregion

        #region Constructor
        /// <summary>
        /// Order matters here: controls must exist before anything touches them, and cpc must be
        /// built before the filter loaders walk its steps. Columns are resized before the sorters
        /// are attached, and the caches exist before the Load event runs LoadItems.
        /// </summary>
        public FormSpecialOrderList(ZALDETIA.ApplicationObject.clsApplicationObject appObject, WeltaRia.ProgrammingPoints.AProgrammingPoints ProgrammingPoints)
		{
			InitializeComponent();
            m_iIndexForCommentUpdates = -1;
            this.AppObject = appObject;
            this.Icon = appObject.AppConfig.ApplicationIconActual;
            m_oProgrammingPoints = ProgrammingPoints;

			if (AppObject.AppConfig.UseDynamicSpecialOrderStatus)
			{
				// Dynamic mode builds the configuration with these arguments and loads the dynamic
				// step list into comboFilter.
				cpc = new ZALDETIA.ApplicationConfiguration.CustomProcess.CustomProcessConfiguration(null, true);
				LoadFilterListDynamic();
			}
			else
			{
				cpc = new ZALDETIA.ApplicationConfiguration.CustomProcess.CustomProcessConfiguration();
				LoadFilterList();
			}
			// Fills and shows or hides the search controls from configuration flags; this must run
			// before the territory text is used by the first load.
			LoadSearchCriteria();

            m_ShowAllEngineerQuoteStatuses = appObject.AppConfig.SpecialOrderShowSearch;
            pnlStatus.Visible = !m_ShowAllEngineerQuoteStatuses;
            pnlSearch.Visible = m_ShowAllEngineerQuoteStatuses;
            if (!m_ShowAllEngineerQuoteStatuses)
            {
                // With the search panel hidden, columns 3–5 (status, approval, comments) are set
                // to width 0 and their widths are added to column 2, so the list keeps its total
                // width. The form also shrinks by the hidden panel's height.
                listItems.Columns[2].Width += listItems.Columns[3].Width + listItems.Columns[4].Width + listItems.Columns[5].Width;
                listItems.Columns[3].Width = 0;
                listItems.Columns[4].Width = 0;
                listItems.Columns[5].Width = 0;
                this.Height -= pnlSearch.Height;
            }
            // Repositions the lists now that panel visibility and form height have changed.
            RecomputeListPosition();

            m_SpecialOrderEngineerApprovalOnOrder = appObject.AppConfig.SpecialOrderEngineerApprovalOnOrder;
            if (!m_SpecialOrderEngineerApprovalOnOrder)
            {
                // Moves the widths of the ordered and order-date columns into the token column and
                // hides those two columns when engineer approval on order is off.
                lstvQuote.Columns[QUOTE_BRAND_COLUMN].Width += (lstvQuote.Columns[QUOTE_ORDERED_COLUMN].Width + lstvQuote.Columns[QUOTE_ORDER_DATE_COLUMN].Width);
                lstvQuote.Columns[QUOTE_ORDERED_COLUMN].Width = 0;
                lstvQuote.Columns[QUOTE_ORDER_DATE_COLUMN].Width = 0;
            }
			// Only the first configured step decides read-only mode. An empty or failing lookup is
			// swallowed, leaving cpsCheck null and m_ReadOnly false.
			ZALDETIA.ApplicationConfiguration.CustomProcess.CustomProcessStep cpsCheck = null;
			try
			{
				cpsCheck = (ZALDETIA.ApplicationConfiguration.CustomProcess.CustomProcessStep) cpc.Steps.GetByIndex(0);
			}
			catch {}
			if (cpsCheck != null)
            {
                // With engineer-group security, the user is read-only without the Engineer right.
                // Otherwise a listed user is read-only if flagged so or not an engineer, and when
                // the lookup yields null, m_ReadOnly stays false.
                if (cpsCheck.UseEngineerGroupForSecurity)
                    m_ReadOnly = !AppObject.User.ValidateSecurity("Engineer");
                else
                {
                    ZALDETIA.ApplicationConfiguration.CustomProcess.CustomProcessUser cpu = cpsCheck.Users[appObject.User.UserName];
                    if (cpu != null)
                        m_ReadOnly = cpu.ReadOnlyView || !AppObject.User.ValidateSecurity("Engineer");
                }
            }

            // Each list gets its own sorter: the line list treats columns 0–1 as numbers, and the
            // quote list adds date columns that compare by the Tag values.
            lvwColumnSorter = new ListViewColumnSorter(new ListViewColumnSorter.DetermineColumnTypeFunction(ItemsListViewFunction));
            listItems.ListViewItemSorter = lvwColumnSorter;
            lvwQuoteColumnSorter = new ListViewColumnSorter(new ListViewColumnSorter.DetermineColumnTypeFunction(QuotesListViewFunction));
            lstvQuote.ListViewItemSorter = lvwQuoteColumnSorter;

            // Caps every date picker at the moment the form is built, so no future date can be
            // chosen.
            dtProjectStartFrom.MaxDate = DateTime.Now;
            dtProjectStartTo.MaxDate = DateTime.Now;
            dtpSubmissionDateFrom.MaxDate = DateTime.Now;
            dtpSubmissionDateTo.MaxDate = DateTime.Now;
            dtpOriginalSubmissionDateTo.MaxDate = DateTime.Now;
            dtpOriginalSubmissionDateFrom.MaxDate = DateTime.Now;
            // Caches start empty and are filled by ProcessInitialLoad during the first LoadItems.
            m_oClientInfo = new SortedDictionary<Guid, UserClientDataWrapper>();
            m_oUserInfo = new SortedDictionary<Guid, ZALDETIA.User.clsUser>();
            this.MinimumSize = new Size(200, 200);
		}
        #endregion Constructor

        #region Events
        /// <summary>
        /// The first load passes InitialLoad = true, which skips the search criteria and fills the
        /// caches and, in search mode, the user and customer combos.
        /// </summary>
        private void FormSpecialOrderList_Load(object sender, System.EventArgs e)
		{
			this.LoadItems(true);
		}

		/// <summary>
		/// Filter changes made by the loaders while bLoading is true do not trigger a load; the
		/// first load is left to the Load event.
		/// </summary>
		private void comboFilter_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if (!bLoading)
			{
				this.LoadItems(false);
			}
		}

		/// <summary>
		/// Also bound to double click on the line list. It locks the quote, opens the configured
		/// edit form for the one selected line, then either saves, reloads or unlocks depending on
		/// how the form closes.
		/// </summary>
		private void butEdit_Click(object sender, System.EventArgs e)
		{
			if (listItems.SelectedItems.Count == 1)
			{
                ZALDETIA.CommonLibrary.SpecialOrderLineData lineInfo = (ZALDETIA.CommonLibrary.SpecialOrderLineData)listItems.SelectedItems[0].Tag;
                int iSelectedIndex = listItems.SelectedIndices[0];
                // The lock is requested before CheckLocking, so a free quote then reads as locked
                // by the current user. A read-only user continues even when the check fails.
                AppObject.RemoteDataAccessSQL.LockQuoteOrContinueLock(lineInfo.QuoteID, AppObject.User.UserID);
                if (CheckLocking(lineInfo.QuoteID) || m_ReadOnly)
                {
                    // The line is marked as opened before the schema check, so this is recorded
                    // even when that check returns early.
                    AppObject.RemoteDataAccessSQL.UpdateSpecialOrderOpened(lineInfo.LineItemID, true);

                    ZALDETIA.CommonLibrary.Quotation.QuoteRowSchemaVersions iQuoteVersion = AppObject.RemoteDataAccessSQL.GetQuoteSchemaVersion(lineInfo.QuoteID);
                    // When the latest schema is required, quotes in any other schema version are
                    // refused, and the lock just taken is released before returning.
                    if (AppObject.AppConfig.SwitchToLatestDBSchemaVersion && iQuoteVersion != ZALDETIA.CommonLibrary.Quotation.QuoteRowSchemaVersions.SMARTLINEITEM)
                    {
                        MessageBox.Show(WeltaRia.CenterpointResources.Strings.MustConvertQuoteToLatestSchema, WeltaRia.CenterpointResources.Strings.SpecialOrder);
                        AppObject.RemoteDataAccessSQL.UnlockQuote(lineInfo.QuoteID, AppObject.User.UserID);
                        return;
                    }
                    ZALDETIA.CommonLibrary.Quotation.clsLineItem lineInfoItem = AppObject.RemoteDataAccessSQL.LoadLineItem(lineInfo.LineItemID, iQuoteVersion);
                    ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lineInfoMaster = AppObject.RemoteDataAccessSQL.LoadLineItemMaster(lineInfo.LineItemMasterID);
                    ZALDETIA.CommonLibrary.Quotation.clsQuotation quoteInfo = LoadQuote(lineInfo.QuoteID);

                    // The security XML for the quote's client is placed on the shared user object
                    // before the form is initialized with it.
                    AppObject.User.ConfiguratorSecurityXML = AppObject.RemoteDataAccessSQL.GetUserClientSecurity(quoteInfo.ClientID);
                    ICustomProcess c;
                    c = CreateCustomForm();
                    // A custom form does not have to implement the ordering interface. A failed
                    // cast throws and is swallowed, so only forms that implement it receive the
                    // delegate.
                    try
                    {
                        ICustomProcessForOrdering oForOrdering = (ICustomProcessForOrdering)c;
                        if (oForOrdering != null)
                            oForOrdering.AddEventOnQuoteReadyForOrder(m_oOrderDelegate);
                    }
                    catch
                    { }
                    Form form = (Form)c;
					ZALDETIA.ApplicationConfiguration.CustomProcess.CustomProcessStep cpStep;
					ZALDETIA.ApplicationConfiguration.CustomProcess.CustomProcessStepDynamic cpStepDynamic;
					// The step passed to the form comes from the current filter entry, cast to the
					// type matching the configured mode.
					if (AppObject.AppConfig.UseDynamicSpecialOrderStatus)
					{
						cpStep = null;
						cpStepDynamic = ((StatusDataDynamic)comboFilter.SelectedItem).Step;
					}
					else
					{
						cpStep = ((StatusData)comboFilter.SelectedItem).Step;
						cpStepDynamic = null;
					}
					// Sub-item 1 supplies the "item-line" text and the item Text supplies the
					// quote number.
					c.Initialize(AppObject, lineInfoItem, lineInfo.LineItemMasterID, listItems.SelectedItems[0].SubItems[1].Text, listItems.SelectedItems[0].Text, lineInfo.ClientID, lineInfo.QuoteID, lineInfo.UserID, cpStep, cpc, m_ReadOnly, ref lineInfoMaster, quoteInfo, cpStepDynamic, m_oProgrammingPoints);
                    // A save happens only on OK when the form did not place an order. An ordered
                    // quote just triggers a reload, and any other close releases the lock.
                    if (form.ShowDialog(this) == DialogResult.OK && !c.QuoteOrdered)
                    {
                        Cursor.Current = Cursors.WaitCursor;
                        lineInfoMaster = c.LineItemMaster;
                        // SaveLineItemChange unlocks the quote and, in quote view, rewrites the
                        // selected quote's owner and assignee cells, so it has to run before
                        // LoadItems clears the lists.
                        SaveLineItemChange(lineInfoMaster, c.UpdateQuoteStatus, quoteInfo, lineInfo);
                        if (AppObject.AppConfig.SpecialOrderShowQuoteListView)
                        {
                            // The selected quote's index and the quote count are read before
                            // reloading; this lookup needs a selected quote.
                            int iSelectedQuote = lstvQuote.SelectedIndices[0];
                            int iQuoteCount = lstvQuote.Items.Count;
                            LoadItems(false);
                            //only reselect the quote if it still exists in the displayed list
                            if (lstvQuote.Items.Count == iQuoteCount)
                            {
                                // The quote is reselected only when the count is unchanged, and it
                                // is assumed to sit at the same index. Setting bLoading makes the
                                // refill caused by the selection skip the owner and assignment
                                // writes.
                                bLoading = true;
                                lstvQuote.Items[iSelectedQuote].Selected = true;
                                lstvQuote.SelectedItems[0].EnsureVisible();
                                bLoading = false;
                            }
                            // The line at the previous index is restored when it still exists;
                            // otherwise the first line is selected.
                            if (listItems.Items.Count > 0 && listItems.SelectedItems.Count == 0)
                            {
                                if (listItems.Items.Count > iSelectedIndex)
                                    listItems.Items[iSelectedIndex].Selected = true;
                                else
                                    listItems.Items[0].Selected = true;
                            }
                        }
                        else
                            LoadItems(false);
                        Cursor.Current = Cursors.Default;
                    }
                    else
                    {
                        if (c.QuoteOrdered)
                            LoadItems(false);
                        else
                            AppObject.RemoteDataAccessSQL.UnlockQuote(lineInfo.QuoteID, AppObject.User.UserID);
                    }
                    // The dialog is disposed on both the save path and the cancel path.
                    form.Dispose();
                }
			}
		}

		/// <summary>
		/// Runs a non-initial load, so RetrieveSearchCriteria applies the current controls, while
		/// the caches and combos stay as they are.
		/// </summary>
		private void btnSearch_Click(object sender, System.EventArgs e)
		{
			if (!bLoading)
			{
                Cursor.Current = Cursors.WaitCursor;
                LoadItems(false);
                Cursor.Current = Cursors.Default;
            }
		}

		/// <summary>
		/// Resets the search controls only; the lists keep their rows until the next search. An
		/// unchecked date picker adds no date condition.
		/// </summary>
		private void btnClearSearch_Click(object sender, System.EventArgs e)
		{
			txtProject.Text = "";
			cboCustomer.SelectedItem = null;
			txtQuoteNumber.Text = "";
			cboUser.SelectedItem = null;
			dtProjectStartFrom.Checked = false;
			dtProjectStartTo.Checked = false;
			cboOrdered.SelectedItem = null;
			cboStatus.SelectedItem = null;
			dtpSubmissionDateFrom.Checked = false;
			cboAssignedTo.SelectedItem = null;
            cboOwner.SelectedItem = null;
			txtToken.Text = "";
			dtpOriginalSubmissionDateTo.Checked = false;
			dtpOriginalSubmissionDateFrom.Checked = false;
			txtTerritory.Text = "";
			cboApprovalStatus.SelectedItem = null;
			dtpSubmissionDateFrom.Checked = false;
			dtpSubmissionDateTo.Checked = false;
		}

		/// <summary>
		/// Collects three parallel arrays in selection order, where index i of each array refers to
		/// the same line, and passes them to the mass-change dialog.
		/// </summary>
		private void btnMassChange_Click(object sender, System.EventArgs e)
		{
			int iLength = listItems.SelectedItems.Count;
			if (iLength == 0)
				return;

			Guid[] LineItemID = new Guid[iLength];
			Guid[] LineItemMasterID = new Guid[iLength];
			Guid[] QuoteID = new Guid[iLength];
			for (int i = 0; i < listItems.SelectedItems.Count; i++)
			{
                ZALDETIA.CommonLibrary.SpecialOrderLineData lineInfo = (ZALDETIA.CommonLibrary.SpecialOrderLineData)listItems.SelectedItems[i].Tag;
                LineItemID[i] = lineInfo.LineItemID;
                LineItemMasterID[i] = lineInfo.LineItemMasterID;
                QuoteID[i] = lineInfo.QuoteID;
			}
			// The dialog receives the order delegate and the step of the current filter entry; the
			// lists reload only when it returns OK.
			frmSpecialOrderMassChange c = new frmSpecialOrderMassChange();
            c.AddEventOnQuoteReadyForOrder(m_oOrderDelegate);
			ZALDETIA.ApplicationConfiguration.CustomProcess.CustomProcessStep cpStep;
			ZALDETIA.ApplicationConfiguration.CustomProcess.CustomProcessStepDynamic cpStepDynamic;
			if (AppObject.AppConfig.UseDynamicSpecialOrderStatus)
			{
				cpStep = null;
				cpStepDynamic = ((StatusDataDynamic)comboFilter.SelectedItem).Step;
			}
			else
			{
				cpStep = ((StatusData)comboFilter.SelectedItem).Step;
				cpStepDynamic = null;
			}
			c.Initialize(this.Icon, AppObject, ref LineItemID, ref LineItemMasterID, ref QuoteID, cpStep, cpStepDynamic, cpc);
            c.ShowDialog(this);
			if (c.DialogResult == DialogResult.OK) 
			{
				Cursor.Current = Cursors.WaitCursor;
                LoadItems(false);
                Cursor.Current = Cursors.Default;
            }
		}

		/// <summary>
		/// Clicking the current sort column flips its direction, and a new column starts ascending.
		/// SortColumn is set before Order so that the column type is re-resolved first.
		/// </summary>
		private void listItems_ColumnClick(object sender, System.Windows.Forms.ColumnClickEventArgs e)
		{
			if (e.Column == lvwColumnSorter.SortColumn)
			{
				// Reverse the current sort direction for this column.
				if (lvwColumnSorter.Order == SortOrder.Ascending)
				{
					lvwColumnSorter.Order = SortOrder.Descending;
				}
				else
				{
					lvwColumnSorter.Order = SortOrder.Ascending;
				}
			}
			else
			{
				// Set the column number that is to be sorted; default to ascending.
				lvwColumnSorter.SortColumn = e.Column;
				lvwColumnSorter.Order = SortOrder.Ascending;
			}

            // Perform the sort with these new sort options.
			this.listItems.Sort();
		}

		/// <summary>
		/// Reports OK and hides the form instead of disposing it, leaving its lists, caches and
		/// sort state intact.
		/// </summary>
		private void btnClose_Click(object sender, System.EventArgs e)
		{
			DialogResult = DialogResult.OK;
			this.Hide();
		}

		/// <summary>
		/// Edit and view need exactly one selected line, while mass change and print need at least
		/// one.
		/// </summary>
		private void listItems_SelectedIndexChanged(object sender, System.EventArgs e)
		{
            butEdit.Enabled = !(listItems.SelectedItems.Count != 1);
            btnMassChange.Enabled = !(listItems.SelectedItems.Count == 0);
            btnView.Enabled = listItems.SelectedItems.Count == 1;
            btnPrintComment.Enabled = listItems.SelectedItems.Count > 0;
		}

        /// <summary>
        /// Follows the same lock flow as editing but opens the read-only form and skips the schema
        /// check. It releases the lock after the form closes and reloads the lists on OK.
        /// </summary>
        private void btnView_Click(object sender, EventArgs e)
        {
            if (listItems.SelectedItems.Count == 1)
            {
                ZALDETIA.CommonLibrary.SpecialOrderLineData lineInfo = (ZALDETIA.CommonLibrary.SpecialOrderLineData)listItems.SelectedItems[0].Tag;
                AppObject.RemoteDataAccessSQL.LockQuoteOrContinueLock(lineInfo.QuoteID, AppObject.User.UserID);
                if (CheckLocking(lineInfo.QuoteID) || m_ReadOnly)
                {
                    AppObject.RemoteDataAccessSQL.UpdateSpecialOrderOpened(lineInfo.LineItemID, true);

                    ZALDETIA.CommonLibrary.Quotation.QuoteRowSchemaVersions iQuoteVersion = AppObject.RemoteDataAccessSQL.GetQuoteSchemaVersion(lineInfo.QuoteID);
                    ZALDETIA.CommonLibrary.Quotation.clsLineItem li = AppObject.RemoteDataAccessSQL.LoadLineItem(lineInfo.LineItemID, iQuoteVersion);
                    ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lim = AppObject.RemoteDataAccessSQL.LoadLineItemMaster(lineInfo.LineItemMasterID);
                    ZALDETIA.CommonLibrary.Quotation.clsQuotation q = LoadQuote(lineInfo.QuoteID);
                    ICustomProcessReadOnly c;
                    c = CreateCustomFormReadOnly();
                    Form form = (Form)c;
                    ZALDETIA.ApplicationConfiguration.CustomProcess.CustomProcessStep cpStep;
                    ZALDETIA.ApplicationConfiguration.CustomProcess.CustomProcessStepDynamic cpStepDynamic;
                    if (AppObject.AppConfig.UseDynamicSpecialOrderStatus)
                    {
                        cpStep = null;
                        cpStepDynamic = ((StatusDataDynamic)comboFilter.SelectedItem).Step;
                    }
                    else
                    {
                        cpStep = ((StatusData)comboFilter.SelectedItem).Step;
                        cpStepDynamic = null;
                    }
                    c.Initialize(q, li, ref lim, AppObject, m_oProgrammingPoints, cpc);
                    if (form.ShowDialog(this) == DialogResult.OK)
                    {
                        Cursor.Current = Cursors.WaitCursor;
                        LoadItems(false);
                        Cursor.Current = Cursors.Default;
                    }
                    form.Dispose();
                    AppObject.RemoteDataAccessSQL.UnlockQuote(lineInfo.QuoteID, AppObject.User.UserID);
                }
                }
        }

        /// <summary>
        /// With one quote and some lines selected, it reports the selected lines from the line list
        /// text. With quotes selected otherwise, it reports every cached row of each selected
        /// quote. With no quote selected, it shows a message.
        /// </summary>
        private void btnPrintComment_Click(object sender, EventArgs e)
        {
            if (lstvQuote.SelectedItems.Count == 1 && listItems.SelectedItems.Count > 0)
            {
                SpecialOrderReportViewer sorv = new SpecialOrderReportViewer();
                StringBuilder sb = new StringBuilder();
                // Writes root / SpecialOrderList / SpecialOrder elements, each holding
                // QuoteNumber, LineNumber and Comments; GenerateXmlFromQuoteView writes the same
                // shape for the report viewer.
                XmlWriter w = XmlWriter.Create(sb, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());
                w.WriteStartElement("root");
                {
                    w.WriteStartElement("SpecialOrderList");
                    for (int i = 0; i < listItems.SelectedItems.Count; i++)
                    {
                        w.WriteStartElement("SpecialOrder");
                        w.WriteStartElement("QuoteNumber");
                        w.WriteString("Quote number: " + listItems.SelectedItems[i].SubItems[0].Text);
                        w.WriteEndElement();
                        w.WriteStartElement("LineNumber");
                        w.WriteString("Line number: " + listItems.SelectedItems[i].SubItems[1].Text);
                        w.WriteEndElement();
                        w.WriteStartElement("Comments");
                        // Sub-item 5 is the comments column.
                        w.WriteString(listItems.SelectedItems[i].SubItems[5].Text);
                        w.WriteEndElement();
                        w.WriteEndElement();
                    }
                    w.WriteEndElement();
                }
                w.WriteEndElement();
                // The writer is flushed and closed before the builder is read, so every element is
                // present in the string.
                w.Flush();
                w.Close();
                string sXML = sb.ToString();
                sorv.DisplayReport(sXML, Icon, AppObject);
                sorv.ShowDialog();
            }
            else if (lstvQuote.SelectedItems.Count > 0) //produce a report for every quote and every line in the quote
            {
                GenerateXmlFromQuoteView();
            }
            else
                MessageBox.Show(WeltaRia.CenterpointResources.Strings.NoSpecialOrderLinesAreSelected, WeltaRia.CenterpointResources.Strings.SpecialOrder);
        }
        #endregion 

        #region 
        /// <summary>
        /// Refills the line list from the rows cached in the first selected quote's Tag, without
        /// querying the server. When no quote is selected, the line list is emptied.
        /// </summary>
        private void lstvQuote_SelectedIndexChanged(object sender, EventArgs e)
        {
            btnPrintComment.Enabled = lstvQuote.SelectedItems.Count > 0;
            if (lstvQuote.SelectedItems.Count > 0)
            {
                FillLineItemListView((ZALDETIA.CommonLibrary.SpecialOrderDisplayList)lstvQuote.SelectedItems[0].Tag, false);
            }
            else
            {
                listItems.BeginUpdate();
                listItems.Items.Clear();
                listItems.EndUpdate();
            }
        }

        /// <summary>
        /// The menu opens only in search mode and only for a right click on sub-item 5 of an
        /// existing line. The item index is stored for the menu handlers.
        /// </summary>
        private void listItems_MouseClick(object sender, MouseEventArgs e)
        {
            if ((e.Button == MouseButtons.Right) && (m_ShowAllEngineerQuoteStatuses))
            {
                ListViewItem lviTest = listItems.GetItemAt(e.Location.X, e.Location.Y);
                if (lviTest != null)
                {
                    ListViewItem.ListViewSubItem lvsiTest = lviTest.GetSubItemAt(e.Location.X, e.Location.Y);
                    if (lvsiTest != null && lviTest.SubItems.IndexOf(lvsiTest) == 5)
                    {
                        m_iIndexForCommentUpdates = listItems.Items.IndexOf(lviTest);
                        mnuListItems.Show(listItems, e.Location);
                    }
                }
            }
        }

        /// <summary>
        /// Opens the comment updater over all lines, seeded with the clicked line's comments. Each
        /// index it reports gets the new text, and in quote view the cached row at that same index
        /// of the selected quote's list is updated too.
        /// </summary>
        private void loadFormToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (m_iIndexForCommentUpdates > -1 && listItems.Items.Count > m_iIndexForCommentUpdates)
            {
                FormUpdateSpecialOrderComments Updater = new FormUpdateSpecialOrderComments(AppObject);
                Updater.Initialize(listItems.Items);
                ListViewItem lviSelected = listItems.Items[m_iIndexForCommentUpdates];
                Updater.Comments = lviSelected.SubItems[5].Text;
                if (Updater.ShowDialog() == DialogResult.OK)
                {
                    foreach (int iIndex in Updater.UpdatedItems)
                    {
                        listItems.Items[iIndex].SubItems[5].Text = Updater.Comments;
                        if (AppObject.AppConfig.SpecialOrderShowQuoteListView)
                            ((ZALDETIA.CommonLibrary.SpecialOrderDisplayList)lstvQuote.SelectedItems[0].Tag)[iIndex].UserComments = Updater.Comments;
                    }
                }
                // The updater is closed whatever result it returned.
                Updater.Close();
            }
        }

        /// <summary>
        /// Copies the clicked line's comments to every line in the list and writes each one to the
        /// database: compressed bytes into the special-order-unit table under the latest schema,
        /// plain text into LineItems otherwise.
        /// </summary>
        private void setAllToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (m_iIndexForCommentUpdates > -1 && listItems.Items.Count > m_iIndexForCommentUpdates)
            {
                ListViewItem lviSelected = listItems.Items[m_iIndexForCommentUpdates];
                string sComments = lviSelected.SubItems[5].Text;
                for (int i = 0; i < listItems.Items.Count; i++)
                {
                    listItems.Items[i].SubItems[5].Text = sComments;
                    if (AppObject.AppConfig.SwitchToLatestDBSchemaVersion)
                        AppObject.RemoteDataAccessSQL.SetFieldForTable("LineItemsSpecialOrderUnit", "LineItemID", ((ZALDETIA.CommonLibrary.SpecialOrderLineData)listItems.Items[i].Tag).LineItemID.ToString(), "SpecialOrderChangesDocumentComp", ZALDETIA.CommonLibrary.Zip.ZipData(sComments), typeof(byte[]));
                    else
                        AppObject.RemoteDataAccessSQL.SetFieldForTable("LineItems", "LineItemID", ((ZALDETIA.CommonLibrary.SpecialOrderLineData)listItems.Items[i].Tag).LineItemID.ToString(), "SpecialOrderChangesDocument", sComments, typeof(String));
                }
                //refresh with the complete listing of the data
                if (AppObject.AppConfig.SpecialOrderShowQuoteListView)
                {
                    // In quote view the cached rows of the selected quote receive the same text,
                    // so selecting the quote again shows it; this requires a selected quote.
                    ZALDETIA.CommonLibrary.SpecialOrderDisplayList oLines = (ZALDETIA.CommonLibrary.SpecialOrderDisplayList)lstvQuote.SelectedItems[0].Tag;
                    for (int i = 0; i < oLines.Count; i++)
                        oLines[i].UserComments = sComments;
                }
            }
        }

        private void listItems_MouseMove(object sender, MouseEventArgs e)
        {
        }

        /// <summary>
        /// Same toggle-or-start-ascending logic as the line list, using the quote sorter and its
        /// column types.
        /// </summary>
        private void lstvQuote_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            if (e.Column == lvwQuoteColumnSorter.SortColumn)
            {
                // Reverse the current sort direction for this column.
                if (lvwQuoteColumnSorter.Order == SortOrder.Ascending)
                {
                    lvwQuoteColumnSorter.Order = SortOrder.Descending;
                }
                else
                {
                    lvwQuoteColumnSorter.Order = SortOrder.Ascending;
                }
            }
            else
            {
                // Set the column number that is to be sorted; default to ascending.
                lvwQuoteColumnSorter.SortColumn = e.Column;
                lvwQuoteColumnSorter.Order = SortOrder.Ascending;
            }

            // Perform the sort with these new sort options.
            lstvQuote.Sort();
        }

        /// <summary>
        /// Sizes the wrapping bottom panel to its visible controls: the largest Top plus the
        /// tallest Height. For example, tops 0 and 27 with a tallest control of 21 give 48. The
        /// buttons go 6 px below it and the search panel is resized, and the lists are repositioned
        /// only when that panel's height actually changed.
        /// </summary>
        private void flpBottom_Paint(object sender, PaintEventArgs e)
        {
            int iStartHeight = 0;
            int iElementHeight = 0;
            foreach (Control item in flpBottom.Controls)
            {
                if (item.Visible == true)
                {
                    if (item.Top > iStartHeight)
                        iStartHeight = item.Top;
                    if (item.Height > iElementHeight)
                        iElementHeight = item.Height;
                }
            }
            flpBottom.Height = iStartHeight + iElementHeight;
            btnPrintComment.Top = flpBottom.Top + flpBottom.Height + 6;
            btnSearch.Top = btnPrintComment.Top;
            btnClearSearch.Top = btnPrintComment.Top;
            int iOldPanelHeight = pnlSearch.Height;
            pnlSearch.Height = btnPrintComment.Top + btnPrintComment.Height + 6 - pnlSearch.Top;
            if (iOldPanelHeight != pnlSearch.Height)
                RecomputeListPosition();
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Doubles each single quote so the value stays inside a quoted SQL literal; for example,
        /// O'Neil becomes O''Neil.
        /// </summary>
        private static string EscapeSqlLiteral(string Value)
        {
            return Value.Replace("'", "''");
        }

        /// <summary>
        /// Returns a SQL fragment in which every clause starts with AND, plus six date parameters
        /// in pairs (0–1 creation, 2–3 engineering, 4–5 first sent); an unused slot stays
        /// DateTime.MinValue.
        /// </summary>
        private string RetrieveSearchCriteria(out DateTime[] DateParameters)
		{
			DateParameters = new DateTime[6];
			for (int i = 0; i < 6; i++)
                DateParameters[i] = DateTime.MinValue;
			string s = "";
			if (txtProject.Text.Length > 0)
			{
                // A '*' turns the filter into a LIKE with '%' wildcards, so "Tower*" becomes LIKE
                // 'Tower%'; text without '*' must match exactly.
                if (txtProject.Text.Contains("*"))
                {
                    string v = txtProject.Text;
                    v = v.Replace('*', '%');
                    s = s + " and quotes.ProjectName LIKE '" + EscapeSqlLiteral(v) + "' ";
                }
                else
                    s = s + " and quotes.ProjectName = '" + EscapeSqlLiteral(txtProject.Text) + "' ";
			}
			if (txtToken.Text.Length > 0)
			{
                if (txtToken.Text.Contains("*"))
                {
                    string v = txtToken.Text;
                    v = v.Replace('*', '%');
                    s = s + " and Quotes.Token LIKE '" + EscapeSqlLiteral(v) + "' ";
                }
                else
                    s = s + " and Quotes.Token = '" + EscapeSqlLiteral(txtToken.Text) + "' ";
			}
			if (txtTerritory.Text.Length > 0)
			{
                if (txtTerritory.Text.Contains("*"))
                {
                    string v = txtTerritory.Text;
                    v = v.Replace('*', '%');
                    // The territory column name comes from configuration and is placed into the
                    // SQL unquoted.
                    s = s + " AND Clients." + AppObject.AppConfig.TerritoryColumnInClientsTable + " LIKE '" + EscapeSqlLiteral(v) + "' ";
                }
                else
                    s = s + " AND Clients." + AppObject.AppConfig.TerritoryColumnInClientsTable + " = '" + EscapeSqlLiteral(txtTerritory.Text) + "' ";
			}
			if (txtQuoteNumber.Text.Length > 0)
			{
				s = s + " and quotes.QuoteNumber = '" + EscapeSqlLiteral(txtQuoteNumber.Text) + "' ";
			}
			// Each combo's blank first entry has an empty ID, so choosing it adds no condition.
			if (cboUser.SelectedItem != null && ((ZALDETIA.User.clsUser)cboUser.SelectedItem).UserID != Guid.Empty)
			{
				s = s + " and quotes.UserID = '" + ((ZALDETIA.User.clsUser)cboUser.SelectedItem).UserID.ToString() + "' ";
            }
            // The assigned-to filter applies only under the latest schema, while the owner filter
            // is added in both schemas.
            if (AppObject.AppConfig.SwitchToLatestDBSchemaVersion && cboAssignedTo.SelectedItem != null && ((ZALDETIA.User.clsUser)cboAssignedTo.SelectedItem).UserID != Guid.Empty)
            {
                s = s + " AND Quotes.SpecialOrderAssignedToUserID = '" + ((ZALDETIA.User.clsUser)cboAssignedTo.SelectedItem).UserID.ToString() + "' ";
            }
            if (cboOwner.SelectedItem != null && ((ZALDETIA.User.clsUser)cboOwner.SelectedItem).UserID != Guid.Empty)
            {
                s = s + " AND Quotes.SpecialOrderOwnerUserID = '" + ((ZALDETIA.User.clsUser)cboOwner.SelectedItem).UserID.ToString() + "' ";
            }
			if (cboCustomer.SelectedItem != null && ((UserClientData)cboCustomer.SelectedItem).ClientID != Guid.Empty)
			{
				s = s + " and quotes.ClientID = '" + ((UserClientData)cboCustomer.SelectedItem).ClientID.ToString() + "' ";
			}
			// With both ends checked, the range runs from From's date to <= To's date at midnight.
			// With only From, it becomes the single day [D, D+1). With only To, the To day D gives
			// [D, D+1) in the branch below.
			if (dtProjectStartFrom.Checked && dtProjectStartFrom.Value != DateTime.MinValue)
			{
				DateParameters[0] = dtProjectStartFrom.Value.Date;
				s = s + " and quotes.CreationDate >= @StartCreationDate and quotes.CreationDate ";
				if (dtProjectStartTo.Checked && dtProjectStartTo.Value != DateTime.MinValue)
				{
					DateParameters[1] = dtProjectStartTo.Value.Date;
					s += "<=";
				}
				else
				{
					DateParameters[1] = dtProjectStartFrom.Value.AddDays(1).Date;
					s += "<";
				}
				s += " @EndCreationDate ";
			}
			else if (dtProjectStartTo.Checked && dtProjectStartTo.Value != DateTime.MinValue)
			{
				DateParameters[0] = dtProjectStartTo.Value.Date;
				DateParameters[1] = dtProjectStartTo.Value.AddDays(1).Date;
				s = s + " and quotes.CreationDate >= @StartCreationDate and quotes.CreationDate < @EndCreationDate ";
			}
			if (AppObject.AppConfig.SwitchToLatestDBSchemaVersion)
			{
				// The engineering range is half-open, and its end is the day after To, or after
				// From when To is unchecked, so the whole end day is included. Values equal to the
				// SQL smalldatetime minimum count as unset.
				if (dtpSubmissionDateFrom.Checked && dtpSubmissionDateFrom.Value != DateTime.MinValue && dtpSubmissionDateFrom.Value != ZALDETIA.CommonLibrary.SQLHelper.GetMinSmallDateTime())  
				{
					DateParameters[2] = dtpSubmissionDateFrom.Value.Date;
					s += " AND Quotes.EngineeringDate >= @StartEngineeringDate AND Quotes.EngineeringDate < @EndEngineeringDate ";
					if (dtpSubmissionDateTo.Checked && dtpSubmissionDateTo.Value != DateTime.MinValue && dtpSubmissionDateTo.Value != ZALDETIA.CommonLibrary.SQLHelper.GetMinSmallDateTime())  
						DateParameters[3] = dtpSubmissionDateTo.Value.AddDays(1).Date;
					else
						DateParameters[3] = dtpSubmissionDateFrom.Value.AddDays(1).Date;
				}
				else if (dtpSubmissionDateTo.Checked && dtpSubmissionDateTo.Value != DateTime.MinValue && dtpSubmissionDateTo.Value != ZALDETIA.CommonLibrary.SQLHelper.GetMinSmallDateTime()) 
				{
					DateParameters[2] = dtpSubmissionDateTo.Value.Date;
					DateParameters[3] = dtpSubmissionDateTo.Value.AddDays(1).Date;
					s += " AND Quotes.EngineeringDate >= @StartEngineeringDate AND Quotes.EngineeringDate < @EndEngineeringDate ";
				}
				// The first-sent range follows the same rules as the engineering range, using
				// parameter slots 4 and 5.
				if (dtpOriginalSubmissionDateFrom.Checked && dtpOriginalSubmissionDateFrom.Value != DateTime.MinValue && dtpOriginalSubmissionDateFrom.Value != ZALDETIA.CommonLibrary.SQLHelper.GetMinSmallDateTime())
				{
					DateParameters[4] = dtpOriginalSubmissionDateFrom.Value.Date;
					s += " AND Quotes.FirstSentToEngineeringDate >= @StartFirstEngineeringDate AND Quotes.FirstSentToEngineeringDate < @EndFirstEngineeringDate ";
					if (dtpOriginalSubmissionDateTo.Checked && dtpOriginalSubmissionDateTo.Value != DateTime.MinValue && dtpOriginalSubmissionDateTo.Value != ZALDETIA.CommonLibrary.SQLHelper.GetMinSmallDateTime()) 
						DateParameters[5] = dtpOriginalSubmissionDateTo.Value.AddDays(1).Date;
					else
						DateParameters[5] = dtpOriginalSubmissionDateFrom.Value.AddDays(1).Date;
				}
				else if (dtpOriginalSubmissionDateTo.Checked && dtpOriginalSubmissionDateTo.Value != DateTime.MinValue && dtpOriginalSubmissionDateTo.Value != ZALDETIA.CommonLibrary.SQLHelper.GetMinSmallDateTime()) 
				{
					DateParameters[4] = dtpOriginalSubmissionDateTo.Value.Date;
					DateParameters[5] = dtpOriginalSubmissionDateTo.Value.AddDays(1).Date;
					s += " AND Quotes.FirstSentToEngineeringDate >= @StartFirstEngineeringDate AND Quotes.FirstSentToEngineeringDate < @EndFirstEngineeringDate ";
				}
			}
			
			// The blank status entry added by LoadSearchCriteria has ID -1 and adds no condition.
			if (AppObject.AppConfig.UseDynamicSpecialOrderStatus)
			{
				ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatusDynamic stStatus = (ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatusDynamic)cboStatus.SelectedItem;
				if (stStatus != null && stStatus.ID != -1)
					s += " AND lineitems.SpecialOrderStatusID = " + stStatus.ID.ToString();
			}
            // The combo index follows the order "", "No", "Yes". Index 1 matches 0 or NULL, index
            // 2 matches 1, and index 0 adds nothing.
            if (m_SpecialOrderEngineerApprovalOnOrder)
            {
                if (cboOrdered.SelectedIndex == 1)
                    s += " AND (quotes.SpecialOrderEngineerOnOrder = 0 OR quotes.SpecialOrderEngineerOnOrder IS NULL)";
                else if (cboOrdered.SelectedIndex == 2)
                    s += " AND quotes.SpecialOrderEngineerOnOrder = 1 ";
            }
			// Approval uses the same index mapping, and the table name depends on the schema
			// setting.
			if (AppObject.AppConfig.SwitchToLatestDBSchemaVersion)
			{
				if (cboApprovalStatus.SelectedIndex == 1)
					s += " AND LineItemsSpecialOrderUnit.SpecialOrderApproval = 0 ";
				else if (cboApprovalStatus.SelectedIndex == 2)
					s += " AND LineItemsSpecialOrderUnit.SpecialOrderApproval = 1 ";
			}
			else 
			{
				if (cboApprovalStatus.SelectedIndex == 1)
					s += " AND LineItems.SpecialOrderApproval = 0 ";
				else if (cboApprovalStatus.SelectedIndex == 2)
					s += " AND LineItems.SpecialOrderApproval = 1 ";
			}
			return s;
		}

		/// <summary>
		/// Refreshes both lists for the current filter entry. With InitialLoad set it fills the
		/// caches and skips the search controls; otherwise it applies them.
		/// </summary>
		private void LoadItems(bool InitialLoad)
		{
            bool DoTerritoryFiltering = false;
			string SubQuery = "";
			// Mass change is shown only when allowed and the user is not read-only; when it is
			// hidden, the edit button takes its position.
			btnMassChange.Visible = AppObject.AppConfig.SpecialOrderAllowMultipleChange && !m_ReadOnly;
			if (!btnMassChange.Visible)
				butEdit.Left = btnMassChange.Left;
			// With no filter entry (no step available to this user), nothing is fetched and the
			// lists keep their rows.
			if (comboFilter.SelectedItem != null)
			{
				string sCriteria = "";
				DateTime[] DateParameters = null;
				if (AppObject.AppConfig.SpecialOrderShowSearch)
				{
					if (AppObject.AppConfig.ShowTerritoryFieldInSpecialOrderForm)
					{
						DoTerritoryFiltering = true;
                        SubQuery = " Clients." + AppObject.AppConfig.TerritoryColumnInClientsTable + " AS TerritoryID,";
					}
					// The initial load ignores the search controls, so DateParameters stays null
					// and sCriteria empty.
					if (!InitialLoad)
						sCriteria = RetrieveSearchCriteria(out DateParameters);
				}
				int statusID;
				// Search mode requests status -1; otherwise the status comes from the selected
				// filter entry.
				if (m_ShowAllEngineerQuoteStatuses)
				{
					statusID = -1;
				}
				else if (AppObject.AppConfig.UseDynamicSpecialOrderStatus)
				{
					statusID = ((StatusDataDynamic) comboFilter.SelectedItem).status;
				}
				else
				{
					statusID = Convert.ToInt32(((StatusData) comboFilter.SelectedItem).status);
                }

                ZALDETIA.CommonLibrary.SpecialOrderDisplayList alSpecialOrderDisplay;
				if (AppObject.AppConfig.UseDynamicSpecialOrderStatus)
					alSpecialOrderDisplay = AppObject.RemoteDataAccessSQL.GetSpecialOrderLinesDynamic(statusID, null, sCriteria, DoTerritoryFiltering, SubQuery, DateParameters);
				else
					alSpecialOrderDisplay = AppObject.RemoteDataAccessSQL.GetSpecialOrderLines(statusID, sCriteria, DateParameters);
                bool PopulateTerritories = false;
                // The first load fills the caches from the returned rows, and in search mode also
                // the combos. Because the initial query carries no criteria, a prefilled territory
                // is applied client-side by the fill methods instead.
                if (InitialLoad && (m_ShowAllEngineerQuoteStatuses || AppObject.AppConfig.SpecialOrderShowQuoteListView))
                {
                    ProcessInitialLoad(alSpecialOrderDisplay, m_ShowAllEngineerQuoteStatuses);
                    if (m_ShowAllEngineerQuoteStatuses)
                        PopulateTerritories = txtTerritory.Text.Length > 0;
                }
                // Quote view shows both panes and fills quotes; otherwise the quote pane is
                // collapsed and lines are filled directly.
                if (AppObject.AppConfig.SpecialOrderShowQuoteListView)
                {
                    splSplitQuotesLines.Panel1Collapsed = false;
                    FillQuoteListView(alSpecialOrderDisplay, PopulateTerritories);
                }
                else
                {
                    splSplitQuotesLines.Panel1Collapsed = true;
                    FillLineItemListView(alSpecialOrderDisplay, PopulateTerritories);
                }
			}
		}

        /// <summary>
        /// Rebuilds the line list from display rows, optionally dropping rows whose territory
        /// differs from the text box, then may claim owner and assignee for the selected quote.
        /// </summary>
        private void FillLineItemListView(ZALDETIA.CommonLibrary.SpecialOrderDisplayList alSpecialOrderDisplay, bool DoTerritoryFiltering)
        {
            // DoColoring stays true only while every added row shares the first row's status ID,
            // and it gates the assignment claim below.
            bool DoColoring = false;
            int iTypeID = -1;
            if (alSpecialOrderDisplay.Count > 0)
            {
                DoColoring = true;
                iTypeID = alSpecialOrderDisplay[0].SpecialOrderStatusID;
            }
            listItems.BeginUpdate();
            listItems.Items.Clear();
            foreach (ZALDETIA.CommonLibrary.SpecialOrderDisplay displayItem in alSpecialOrderDisplay)
            {
                // The territory comparison is an exact, case-sensitive match against the text box,
                // and rows with no territory are dropped.
                if (DoTerritoryFiltering && (displayItem.TerritoryID == null || !displayItem.TerritoryID.Equals(txtTerritory.Text)))
                    continue;
                ListViewItem item = new ListViewItem(displayItem.QuoteNumber);
                string sItemPirny;
                // The item part comes from the alternative ID or the master number and is shown as
                // "item-line", which the number sorter splits at the hyphen.
                if (AppObject.AppConfig.UseAlternativeItemID)
                    sItemPirny = displayItem.ItemID.ToString();
                else
                    sItemPirny = displayItem.MasterNumber.ToString();
                string lineNumber = displayItem.LineNumber.ToString();
                string sStatus = "";
                if (!AppObject.AppConfig.UseDynamicSpecialOrderStatus)
                    sStatus = displayItem.SpecialOrderStatus.ToString();
                else
                    sStatus = AppObject.SpecialOrderStatuses.FindSpecialOrderName(displayItem.SpecialOrderStatusID);
                string description = displayItem.Description;
                string sApprovalStatus = "";
                if (displayItem.Approval == 1)
                    sApprovalStatus = "Yes";
                else
                    sApprovalStatus = "No";
                // Sub-items land at indexes 1–5 (item-line, description, status, approval,
                // comments), matching the indexes used elsewhere.
                item.SubItems.Add(sItemPirny + "-" + lineNumber);
                item.SubItems.Add(description);
                item.SubItems.Add(sStatus);
                item.SubItems.Add(sApprovalStatus);
                item.SubItems.Add(displayItem.UserComments);

                // The Tag carries the IDs needed by edit, view, mass change and the comment
                // writes.
                ZALDETIA.CommonLibrary.SpecialOrderLineData sold = new ZALDETIA.CommonLibrary.SpecialOrderLineData();
                sold.LineItemID = displayItem.LineItemID;
                sold.QuoteID = displayItem.QuoteID;
                sold.LineItemMasterID = displayItem.LineItemMasterID;
                sold.QuoteNumber = displayItem.QuoteNumber;
                sold.ClientID = displayItem.ClientID;
                sold.UserID = displayItem.UserID;
                item.Tag = sold;
                listItems.Items.Add(item);
                if (DoColoring)
                    DoColoring = iTypeID == displayItem.SpecialOrderStatusID;
            }
            listItems.EndUpdate();
            // Claims happen only with a selected quote, at least one row, and bLoading false. A
            // quote whose owner cell shows "None" gets the current user as owner when the server
            // call returns true.
            if (AppObject.AppConfig.SpecialOrderShowQuoteListView && lstvQuote.SelectedItems.Count > 0 && alSpecialOrderDisplay.Count > 0)
            {
                if (!bLoading && lstvQuote.SelectedItems[0].SubItems[QUOTE_OWNER_COLUMN].Text.Equals("None"))
                {
                    //only set ownership on a quote without an owner
                    if (AppObject.RemoteDataAccessSQL.SetSpecialOrderAssignment(alSpecialOrderDisplay[0].QuoteID, alSpecialOrderDisplay[0].AssignedToUserID, AppObject.User.UserID))
                        lstvQuote.SelectedItems[0].SubItems[QUOTE_OWNER_COLUMN].Text = AppObject.User.UserName;
                }
                // The assignee is claimed only when all rows share one status and the cell shows
                // "None"; that status is then recorded against the current user.
                if (!bLoading && DoColoring && lstvQuote.SelectedItems[0].SubItems[QUOTE_ASSIGNED_TO_COLUMN].Text.Equals("None"))
                {
                    //only set assignment on an unassigned quote
                    if (AppObject.RemoteDataAccessSQL.SetSpecialOrderAssignment(alSpecialOrderDisplay[0].QuoteID, AppObject.User.UserID))
                    {
                        lstvQuote.SelectedItems[0].SubItems[QUOTE_ASSIGNED_TO_COLUMN].Text = AppObject.User.UserName;
                        AppObject.RemoteDataAccessSQL.SetSpecialOrderStatusAssignment(alSpecialOrderDisplay[0].QuoteID, iTypeID, AppObject.User.UserID);
                    }
                }
            }
        }

        /// <summary>
        /// Clears the line list, then groups consecutive rows with the same quote number under one
        /// quote item whose Tag collects them. Rows must arrive grouped by quote, since rows for
        /// Q1, Q1, Q2, Q1 produce three items.
        /// </summary>
        private void FillQuoteListView(ZALDETIA.CommonLibrary.SpecialOrderDisplayList alSpecialOrderDisplay, bool DoTerritoryFiltering)
        {
            listItems.BeginUpdate();
            listItems.Items.Clear();
            listItems.EndUpdate();
            lstvQuote.BeginUpdate();
            lstvQuote.Items.Clear();
            ListViewItem oCurrent = null;
            foreach (ZALDETIA.CommonLibrary.SpecialOrderDisplay displayItem in alSpecialOrderDisplay)
            {
                if (DoTerritoryFiltering && (displayItem.TerritoryID == null || !displayItem.TerritoryID.Equals(txtTerritory.Text)))
                    continue;
                if (oCurrent != null && oCurrent.Text.Equals(displayItem.QuoteNumber))
                    ((ZALDETIA.CommonLibrary.SpecialOrderDisplayList)oCurrent.Tag).Add(displayItem);
                else
                {
                    ListViewItem item = new ListViewItem(displayItem.QuoteNumber);
                    string sClientName = GetClientName(displayItem.ClientID);
                    string sAssignedToName = GetUserName(displayItem.AssignedToUserID);
                    string sOwnerName = GetUserName(displayItem.OwnerUserID);
                    string sTerritoryID = displayItem.TerritoryID;
                    item.SubItems.Add(sClientName);
                    item.SubItems.Add(CreateDateBasedSubItem(displayItem.EngineeringDate));
                    item.SubItems.Add(sOwnerName);
                    item.SubItems.Add(sAssignedToName);
                    item.SubItems.Add(displayItem.Token);
                    item.SubItems.Add(displayItem.OrderPending ? "Yes" : "No");
                    // A pending order shows N/A in the order-date column.
                    item.SubItems.Add(CreateDateBasedSubItem(displayItem.OrderPending ? DateTime.MinValue : displayItem.OrderDate));
                    item.SubItems.Add(CreateDateBasedSubItem(displayItem.FirstSentToEngineeringDate));
                    item.SubItems.Add(sTerritoryID);
                    ZALDETIA.CommonLibrary.SpecialOrderDisplayList subitems = new ZALDETIA.CommonLibrary.SpecialOrderDisplayList();
                    subitems.Add(displayItem);
                    item.Tag = subitems;
                    oCurrent = lstvQuote.Items.Add(item);
                }
            }
            lstvQuote.EndUpdate();
        }

        /// <summary>
        /// An empty ID gives "None", the text FillLineItemListView tests for. A cached non-null
        /// user gives the cached name, and anything else is looked up on the server each time.
        /// </summary>
        private string GetUserName(Guid UserID)
        {
            if (UserID == Guid.Empty)
                return "None";
            if (m_oUserInfo.ContainsKey(UserID) && m_oUserInfo[UserID] != null)
                return m_oUserInfo[UserID].UserName;
            else
                return AppObject.RemoteDataAccessSQL.GetUserName(UserID);
        }

        /// <summary>
        /// An empty ID gives "None". An ID that was seen but never returned by the client list
        /// gives "Does not exist", and an uncached ID is looked up on the server.
        /// </summary>
        private string GetClientName(Guid ClientID)
        {
            if (ClientID == Guid.Empty)
                return "None";
            if (m_oClientInfo.ContainsKey(ClientID))
            {
                UserClientDataWrapper oWrapper = m_oClientInfo[ClientID];
                if (oWrapper != null)
                    return oWrapper.LiteralClientName;
                return "Does not exist";
            }
            return AppObject.RemoteDataAccessSQL.GetClientName(ClientID);
        }

		/// <summary>
		/// Saves the edited master. When asked, it moves the quote status on: it posts the
		/// engineering-finished message for quotes in SPECIALORDERSENT, then sets SENTTOADMIN if
		/// the quote has a first order date and RECEIVEDFROMADMIN otherwise.
		/// </summary>
		private void SaveLineItemChange(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLM, bool UpdateQuoteStatus, ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote, ZALDETIA.CommonLibrary.SpecialOrderLineData ld)
		{
			AppObject.RemoteDataAccessSQL.AddSmartLineItemMaster(oQuote.QuotationID, oLM, Guid.Empty, false, null, null, oQuote.HashCodeTypeVersion);
			if (UpdateQuoteStatus)
			{
				if (oQuote.Status == ZALDETIA.CommonLibrary.Quotation.QuoteStatus.SPECIALORDERSENT)
					AppObject.RemoteDataAccessSQL.PostEngineeringFinishedMessage(oQuote);
					
				if (oQuote.FirstOrderDate != DateTime.MinValue)
				{
                    AppObject.RemoteDataAccessSQL.UpdateQuoteStatus(ld.QuoteID, ZALDETIA.CommonLibrary.Quotation.QuoteStatus.SENTTOADMIN);
				}
				else
				{
                    AppObject.RemoteDataAccessSQL.UpdateQuoteStatus(ld.QuoteID, ZALDETIA.CommonLibrary.Quotation.QuoteStatus.RECEIVEDFROMADMIN);
				}
			}
            // After the status update it stamps the update time, releases the lock and optionally
            // posts the download message.
            AppObject.RemoteDataAccessSQL.SetLastUpdateTime(ld.QuoteID, DateTime.MaxValue, "SaveLineItemChange");
            AppObject.RemoteDataAccessSQL.UnlockQuote(ld.QuoteID, AppObject.User.UserID);
			if (AppObject.AppConfig.SpecialOrderPostDownload)
				AppObject.RemoteDataAccessSQL.PostDownloadQuoteMessage(ld.QuoteID, ld.QuoteNumber);
		    // In quote view it writes owner and assignee back and refreshes the selected quote's
		    // cells, which requires a selected quote.
		    if (AppObject.AppConfig.SpecialOrderShowQuoteListView)
                {
                    AppObject.RemoteDataAccessSQL.SetSpecialOrderAssignment(oQuote.QuotationID, oQuote.SpecialOrderAssignedToUserID, oQuote.SpecialOrderOwnerUserID); 
                    lstvQuote.SelectedItems[0].SubItems[QUOTE_OWNER_COLUMN].Text = GetUserName(oQuote.SpecialOrderOwnerUserID);
                    lstvQuote.SelectedItems[0].SubItems[QUOTE_ASSIGNED_TO_COLUMN].Text = GetUserName(oQuote.SpecialOrderAssignedToUserID);
                }
        }

		/// <summary>
		/// Loads the configured assembly by name and creates the class, with the name lookup made
		/// case-insensitive by the second argument. A type that exists but does not implement
		/// ICustomProcess throws on the cast and is swallowed too.
		/// </summary>
		private ICustomProcess CreateCustomForm()
		{
			ICustomProcess c = null;
			//load special order form from the assembly and class that were specified in the psxml file
			//instantiate a pointer to that type.
			if (AppObject.AppConfig.SpecialOrderAssembly.Length > 0 && AppObject.AppConfig.SpecialOrderClass.Length > 0)
			{
				try
				{
					string sAssembly = AppObject.AppConfig.SpecialOrderAssembly;
					string sClass = AppObject.AppConfig.SpecialOrderClass;
					Assembly oAssembly = Assembly.Load(sAssembly);
					if (oAssembly != null)
						c =(ICustomProcess) oAssembly.CreateInstance(sClass, true);
				}
				catch
				{}
			}
			//if an assembly/class is not specified in the psxml file or there was an error loading it 
			//use the default special order form (FormSpecialOrder)
			if (c == null)
				c = new FormSpecialOrder();
			return c;
		}
		
		/// <summary>
		/// Mirrors CreateCustomForm but uses the read-only class name and the
		/// ICustomProcessReadOnly interface.
		/// </summary>
		private ICustomProcessReadOnly CreateCustomFormReadOnly()
		{
			ICustomProcessReadOnly c = null;
			//load special order form from the assembly and class that were specified in the psxml file
			//instantiate a pointer to that type.
			if (AppObject.AppConfig.SpecialOrderAssembly.Length > 0 && AppObject.AppConfig.SpecialOrderReadOnlyClass.Length > 0)
			{
				try
				{
					string sAssembly = AppObject.AppConfig.SpecialOrderAssembly;
					string sClass = AppObject.AppConfig.SpecialOrderReadOnlyClass;
					Assembly oAssembly = Assembly.Load(sAssembly);
					if (oAssembly != null)
						c =(ICustomProcessReadOnly) oAssembly.CreateInstance(sClass, true);
				}
				catch
				{}
			}
			//if an assembly/class is not specified in the psxml file or there was an error loading it 
			//use the default read-only special order form (FormSpecialOrderReadOnly)
			if (c == null)
				c = new FormSpecialOrderReadOnly();
			return c;
		}

		/// <summary>
		/// Loads the quote and attaches all of its line item masters, so forms receive a complete
		/// quote.
		/// </summary>
		private ZALDETIA.CommonLibrary.Quotation.clsQuotation LoadQuote(Guid QuoteID)
		{
            ZALDETIA.CommonLibrary.Quotation.clsQuotation oToReturn = AppObject.RemoteDataAccessSQL.LoadQuote(QuoteID);
			foreach(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLineItemMaster in AppObject.RemoteDataAccessSQL.GetAllLineItemMasters(oToReturn.QuotationID))
                oToReturn.AddLineItemMaster(oLineItemMaster);
			return oToReturn;
		}

		/// <summary>
		/// Returns true only when the quote is locked by the current user. A lock by another user
		/// shows that user's name and lock time, and every other reason shows the processing
		/// notice.
		/// </summary>
		private bool CheckLocking(Guid QuoteID)
		{
            bool rtnValue = true;
			ZALDETIA.IDataAccess.LockReason iLock = AppObject.RemoteDataAccessSQL.QuoteLocked(QuoteID);
			switch (iLock)
			{
				case ZALDETIA.IDataAccess.LockReason.LockedByCurrentUser:
					break;
				case ZALDETIA.IDataAccess.LockReason.LockedByAnotherUser:
                    {
                        rtnValue = false;
                        string sUsername = AppObject.RemoteDataAccessSQL.GetLockUserName(QuoteID);
                        DateTime dtlockTime = AppObject.RemoteDataAccessSQL.GetLockTime(QuoteID);
                        ZALDETIA.CommonLibrary.ZALDETIABox.Show(WeltaRia.CenterpointResources.Strings.ThisQuoteIsBeingEditedBy + sUsername + WeltaRia.CenterpointResources.Strings.ItWasLockedAt + dtlockTime.ToString() + ".\n", WeltaRia.CenterpointResources.Strings.Locked);
                    }
					break;
				case ZALDETIA.IDataAccess.LockReason.LOCKED_BY_3PP:
				case ZALDETIA.IDataAccess.LockReason.LOCKED_UPDATE_PENDING:
				case ZALDETIA.IDataAccess.LockReason.LockedForProcessing:
				default:
                    {
                        rtnValue = false;
                        ZALDETIA.CommonLibrary.ZALDETIABox.Show(WeltaRia.CenterpointResources.Strings.TheQuoteIsBeingProcessedOrHasBeenQueuedForProcessingPleaseTryAgainInAFewMoments, WeltaRia.CenterpointResources.Strings.Notification);
                    }
					break;
			}
			return rtnValue;
		}

		/// <summary>
		/// Returns true when no other special-order line in the quote is still open. Lines of the
		/// given master are read from oLIM (the edited copy) and the rest from the quote, with the
		/// line LineItemID skipped.
		/// </summary>
		private bool NoLinesNeedEngineering(Guid LineItemID, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLIM, ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote)
		{
			bool rtnValue = true;
			foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLineItemMaster in oQuote.LineItemMasters)
			{
				if (oLineItemMaster.LineItemMasterID == oLIM.LineItemMasterID)
				{
					foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem oLineItem in oLIM.LineItems)
					{
						if (oLineItem.LineItemID != LineItemID)
						{
							// A line counts as open when its status is neither Error nor final,
							// using dynamic IDs or static values depending on the mode.
							if (oLineItem.SpecialOrderUnit && AppObject.AppConfig.UseDynamicSpecialOrderStatus)
							{
								if (oLineItem.SpecialOrderStatusID != AppObject.SpecialOrderStatuses.FindSpecialOrderID("Error") && oLineItem.SpecialOrderStatusID != AppObject.SpecialOrderStatuses.FinalStatusID)
								{
									rtnValue = false;
									break;
								}
							}
							else if (oLineItem.SpecialOrderUnit && oLineItem.specialOrderStatus != ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatus.Error && oLineItem.specialOrderStatus != ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatus.Finished) 
							{
								rtnValue = false;
								break;
							}
							// An approved line with an expiry date set and on or before today also
							// counts as open; for example, an expiry of today fails.
							if (oLineItem.SpecialOrderUnit && oLineItem.SpecialOrderApproval && oLineItem.SpecialOrderExpireDate != DateTime.MinValue && oLineItem.SpecialOrderExpireDate <= DateTime.Today)
							{
								rtnValue = false;
								break;
							}
						}
					}
					// Leaves the outer loop as soon as an open line is found.
					if (!rtnValue)
						break;
				}
				else
				{
					foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem oLineItem in oLineItemMaster.LineItems)
					{
						if (oLineItem.LineItemID != LineItemID)
						{
							if (oLineItem.SpecialOrderUnit && AppObject.AppConfig.UseDynamicSpecialOrderStatus)
							{
								if (oLineItem.SpecialOrderStatusID != AppObject.SpecialOrderStatuses.FindSpecialOrderID("Error") && oLineItem.SpecialOrderStatusID != AppObject.SpecialOrderStatuses.FinalStatusID)
								{
									rtnValue = false;
									break;
								}
							}
							else if (oLineItem.SpecialOrderUnit && oLineItem.specialOrderStatus != ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatus.Error && oLineItem.specialOrderStatus != ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatus.Finished) 
							{
								rtnValue = false;
								break;
							}
							if (oLineItem.SpecialOrderUnit && oLineItem.SpecialOrderApproval && oLineItem.SpecialOrderExpireDate != DateTime.MinValue && oLineItem.SpecialOrderExpireDate <= DateTime.Today)
							{
								rtnValue = false;
								break;
							}
						}
					}
					if (!rtnValue)
						break;
				}
			}
			return rtnValue;
		}

        /// <summary>
        /// Column 0 (quote number) and column 1 (item-line) compare as numbers, and the other
        /// columns as text.
        /// </summary>
        private ListViewColumnSorter.ListViewColumnSorterColumnType ItemsListViewFunction(int column)
        {
            if (column <= 1)         //Line # is sorted as a number
                return ListViewColumnSorter.ListViewColumnSorterColumnType.NumberColumn;
            else
                return ListViewColumnSorter.ListViewColumnSorterColumnType.StringColumn;
        }

        /// <summary>
        /// The quote number compares as a number, the three date columns by their DateTime Tags,
        /// and the rest as text.
        /// </summary>
        private ListViewColumnSorter.ListViewColumnSorterColumnType QuotesListViewFunction(int column)
        {
            if (column == QUOTE_QUOTE_NUMBER_COLUMN)      //Quote number is sorted as a number
                return ListViewColumnSorter.ListViewColumnSorterColumnType.NumberColumn;
            else if ((column == QUOTE_SUBMISSION_DATE_COLUMN) || (column == QUOTE_ORDER_DATE_COLUMN) || (column == QUOTE_ORIG_SUBMISSION_DATE_COLUMN))
                return ListViewColumnSorter.ListViewColumnSorterColumnType.DateTimeColumn;
            else
                return ListViewColumnSorter.ListViewColumnSorterColumnType.StringColumn;
        }

        /// <summary>
        /// Records every non-empty client, user, owner and assignee ID as a null placeholder,
        /// fetches users and clients either by ID list or in full when above the limit, and fills
        /// only the cache entries for IDs it saw. When asked, it rebuilds the search combos from
        /// the same data.
        /// </summary>
        private void ProcessInitialLoad(ZALDETIA.CommonLibrary.SpecialOrderDisplayList alList, bool PopulateComboBoxes)
        {
            Guid ID;
            foreach (ZALDETIA.CommonLibrary.SpecialOrderDisplay disp in alList)
            {
                ID = disp.ClientID;
                if (ID != Guid.Empty)
                {
                    if (!m_oClientInfo.ContainsKey(ID))
                        m_oClientInfo[ID] = null;
                }
                ID = disp.UserID;
                if (ID != Guid.Empty)
                {
                    if (!m_oUserInfo.ContainsKey(ID))
                        m_oUserInfo[ID] = null;
                }
                ID = disp.OwnerUserID;
                if (ID != Guid.Empty)
                {
                    if (!m_oUserInfo.ContainsKey(ID))
                        m_oUserInfo[ID] = null;
                }
                ID = disp.AssignedToUserID;
                if (ID != Guid.Empty)
                {
                    if (!m_oUserInfo.ContainsKey(ID))
                        m_oUserInfo[ID] = null;
                }
            }

            ZALDETIA.User.clsUserList alUsers;
            if (m_oUserInfo.Keys.Count > MAXIMUM_ALLOWABLE_LIST_RETRIEVAL)
                alUsers = AppObject.RemoteDataAccessSQL.GetAllUsers();
            else
                alUsers = AppObject.RemoteDataAccessSQL.GetUsersFromIDs(new List<Guid>(m_oUserInfo.Keys));
            UserClientDataList alClients;
            if (m_oClientInfo.Keys.Count > MAXIMUM_ALLOWABLE_LIST_RETRIEVAL)
                alClients = AppObject.RemoteDataAccessSQL.GetClientListForUser(AppObject.User.UserID, AppObject.User.Manufacturer);
            else
                alClients = AppObject.RemoteDataAccessSQL.GetClientListForUserFromClientIDs(AppObject.User.UserID, AppObject.User.Manufacturer, new List<Guid>(m_oClientInfo.Keys));
            bool DisplayAssignedButtons = false;
            if (PopulateComboBoxes)
            {
                DisplayAssignedButtons = AppObject.AppConfig.ShowAssignedToFieldInSpecialOrderForm;
                cboUser.BeginUpdate();
                cboUser.Items.Clear();
                // One blank user heads all three user combos; its empty UserID makes
                // RetrieveSearchCriteria skip that filter.
                ZALDETIA.User.clsUser user = new ZALDETIA.User.clsUser();
                this.cboUser.Items.Add(user);
                if (DisplayAssignedButtons)
                {
                    this.cboAssignedTo.BeginUpdate();
                    this.cboAssignedTo.Items.Clear();
                    this.cboAssignedTo.Items.Add(user);
                    this.cboOwner.BeginUpdate();
                    this.cboOwner.Items.Clear();
                    this.cboOwner.Items.Add(user);
                }
            }
            foreach (ZALDETIA.User.clsUser user in alUsers)
            {
                if (m_oUserInfo.ContainsKey(user.UserID))
                {
                    if (PopulateComboBoxes)
                    {
                        cboUser.Items.Add(user);
                        // The assigned-to and owner combos list only users flagged as engineers,
                        // while cboUser lists every matched user.
                        if (DisplayAssignedButtons && user.Engineer)
                        {
                            this.cboAssignedTo.Items.Add(user);
                            this.cboOwner.Items.Add(user);
                        }
                    }
                    m_oUserInfo[user.UserID] = user;
                }
            }
            if (PopulateComboBoxes)
            {
                cboUser.EndUpdate();
                if (DisplayAssignedButtons)
                {
                    cboAssignedTo.EndUpdate();
                    this.cboOwner.EndUpdate();
                }
                cboCustomer.BeginUpdate();
                cboCustomer.Items.Clear();
                // A blank client heads the customer combo, and its empty ClientID means no
                // customer filter.
                UserClientData clnt = new UserClientData();
                cboCustomer.Items.Add(clnt);
            }
            foreach (UserClientData clnt in alClients)
            {
                if (m_oClientInfo.ContainsKey(clnt.ClientID))
                {
                    if (PopulateComboBoxes)
                        cboCustomer.Items.Add(clnt);
                    m_oClientInfo[clnt.ClientID] = new UserClientDataWrapper(clnt);
                }
            }
            if (PopulateComboBoxes)
                cboCustomer.EndUpdate();
        }

		/// <summary>
		/// Fills the search combos and hides fields, and zero-width columns, that configuration
		/// turns off. The "", "No", "Yes" order of the approval and ordered combos is the index
		/// mapping used by RetrieveSearchCriteria.
		/// </summary>
		private void LoadSearchCriteria()
		{
			cboApprovalStatus.Items.Add("");
			cboApprovalStatus.Items.Add("No");
			cboApprovalStatus.Items.Add("Yes");
            if (!AppObject.AppConfig.ShowAssignedToFieldInSpecialOrderForm)
            {
                this.lblAssignedTo.Visible = false;
                this.cboAssignedTo.Visible = false;
                this.lblOwner.Visible = false;
                this.cboOwner.Visible = false;
            }
			if (!AppObject.AppConfig.ShowBrandFieldInSpecialOrderForm)
			{
				lblToken.Visible = false;
				txtToken.Visible = false;
				chToken.Width = 0;
			}
			if (!AppObject.AppConfig.ShowTerritoryFieldInSpecialOrderForm)
			{
				lblTerritory.Visible = false;
				txtTerritory.Visible = false;
				chTerritoryID.Width = 0;
			}
			else
			{
				// The prefilled territory also drives the client-side territory filtering of the
				// first load in LoadItems.
				txtTerritory.Text = AppObject.RemoteDataAccessSQL.GetUserTerritory(AppObject.User.UserName, AppObject.AppConfig.TerritoryColumnInUsersTable);
			}
			if (!AppObject.AppConfig.ShowOriginalSubmissionFieldInSpecialOrderForm)
			{
				lblOrigSub.Visible = false;
				dtpOriginalSubmissionDateFrom.Visible = false;
				dtpOriginalSubmissionDateTo.Visible = false;
				label2.Visible = false;
				chOrigSubmissionDate.Width = 0;
			}
			else
			{
				// The earliest date that can be picked is the SQL smalldatetime minimum, which
				// RetrieveSearchCriteria also treats as unset.
				dtpOriginalSubmissionDateFrom.MinDate = ZALDETIA.CommonLibrary.SQLHelper.GetMinSmallDateTime();
				dtpOriginalSubmissionDateTo.MinDate = ZALDETIA.CommonLibrary.SQLHelper.GetMinSmallDateTime();
			}
            if (AppObject.AppConfig.SpecialOrderEngineerApprovalOnOrder)
            {
                cboOrdered.Items.Add("");
                cboOrdered.Items.Add("No");
                cboOrdered.Items.Add("Yes");
            }
            else
            {
                cboOrdered.Visible = false;
                lblOrdered.Visible = false;
            }
			if (AppObject.AppConfig.UseDynamicSpecialOrderStatus)
			{
				cboStatus.BeginUpdate();
				cboStatus.Items.Clear();
				// A blank entry with ID -1 comes first and means no status filter; a status named
				// "Error" is left out of the list.
				ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatusDynamic statusUndefined = new ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatusDynamic();
				statusUndefined.ID = -1;
				statusUndefined.Name = "";
				cboStatus.Items.Add(statusUndefined);
				foreach (ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatusDynamic sotStatus in AppObject.SpecialOrderStatuses)
				{
					if (sotStatus.Name != "Error")
						cboStatus.Items.Add(sotStatus);
				}
				cboStatus.EndUpdate();
			}
			else
			{
				lblStatus.Visible = false;
				cboStatus.Visible = false;
			}
		}

        /// <summary>
        /// Adds each static step the user may use: engineer-group steps for users with the Engineer
        /// right, or steps whose Users contain the hash code of the lower-cased user name. The last
        /// final step added is preselected, or the first entry if there is none.
        /// </summary>
        private void LoadFilterList()
        {
            // bLoading keeps the selection changes made here from starting a load.
            bLoading = true;
            comboFilter.BeginUpdate();
            comboFilter.Items.Clear();
            foreach (DictionaryEntry item in cpc.Steps)
            {
                ZALDETIA.ApplicationConfiguration.CustomProcess.CustomProcessStep cps = (ZALDETIA.ApplicationConfiguration.CustomProcess.CustomProcessStep)item.Value;
                if ((cps.UseEngineerGroupForSecurity && AppObject.User.ValidateSecurity("Engineer")) || cps.Users.Contains(AppObject.User.UserName.ToLower().GetHashCode()))
                {
                    StatusData status = new StatusData();
                    status.status = cps.WaitingStatus;
                    status.name = cps.WaitingName;
                    status.Step = cps;
                    comboFilter.Items.Add(status);
                    if ((status.Step).FinalStep)
                    {
                        comboFilter.SelectedItem = status;
                    }
                }
            }
            if (comboFilter.Items.Count > 0 && comboFilter.SelectedItem == null)
                comboFilter.SelectedIndex = 0;
            comboFilter.EndUpdate();
            bLoading = false;
        }

		/// <summary>
		/// Same access rule as LoadFilterList over the dynamic steps, but with no final-step
		/// preference: the first entry is selected.
		/// </summary>
		private void LoadFilterListDynamic()
		{
			bLoading = true;
			comboFilter.BeginUpdate();
			comboFilter.Items.Clear();
			foreach (KeyValuePair<int, ZALDETIA.ApplicationConfiguration.CustomProcess.CustomProcessStepDynamic> DynamicStep in cpc.DynamicSteps)
			{
				ZALDETIA.ApplicationConfiguration.CustomProcess.CustomProcessStepDynamic cps = DynamicStep.Value;
				if ((cps.UseEngineerGroupForSecurity && AppObject.User.ValidateSecurity("Engineer")) || cps.Users.Contains(AppObject.User.UserName.ToLower().GetHashCode()))
				{
					StatusDataDynamic status = new StatusDataDynamic();
					status.status = cps.WaitingStatus;
					status.name = cps.WaitingName;
					status.Step = cps;
					comboFilter.Items.Add(status);
				}
			}
			if (comboFilter.Items.Count > 0)
				comboFilter.SelectedIndex = 0;
			comboFilter.EndUpdate();
			bLoading = false;
		}

        /// <summary>
        /// Places the list panel under whichever top panel is visible and stretches it down to the
        /// OK/Cancel panel. The height is clamped to 0 when the form is too short.
        /// </summary>
        private void RecomputeListPosition()
        {
            if (m_ShowAllEngineerQuoteStatuses)
            {
                pnlQuoteAndItemsLists.Top = pnlSearch.Height;
            }
            else
            {
                pnlQuoteAndItemsLists.Top = pnlStatus.Height;
            }
            int iPanelHeight = (pnlOkCancel.Top - pnlQuoteAndItemsLists.Top);
            if (iPanelHeight < 0)
                iPanelHeight = 0;
            pnlQuoteAndItemsLists.Height = iPanelHeight;
        }

        /// <summary>
        /// Text is the short date or "N/A", and the Tag keeps a DateTime for the date sorter, so
        /// ascending order lists real dates oldest first with N/A entries last.
        /// </summary>
        private ListViewItem.ListViewSubItem CreateDateBasedSubItem(DateTime DateTimeValue)
        {
            ListViewItem.ListViewSubItem item = new ListViewItem.ListViewSubItem();
            string sText;
            if (DateTimeValue == DateTime.MinValue || DateTimeValue == ZALDETIA.CommonLibrary.SQLHelper.GetMinSmallDateTime())
            {
                sText = "N/A";
                DateTimeValue = DateTime.MaxValue; //need the max value so that Min Date/NA/Actual date all sort in expected ascending/descending order
            }
            else
                sText = DateTimeValue.ToShortDateString();
            item.Text = sText;
            item.Tag = DateTimeValue;
            return item;
        }

        /// <summary>
        /// Builds the same report XML as the print handler, but from the cached rows of every
        /// selected quote, rebuilding "item-line" the same way FillLineItemListView does.
        /// </summary>
        private void GenerateXmlFromQuoteView()
        {
            SpecialOrderReportViewer sorv = new SpecialOrderReportViewer();
            StringBuilder sb = new StringBuilder();
            XmlWriter w = XmlWriter.Create(sb, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());
            w.WriteStartElement("root");
            {
                w.WriteStartElement("SpecialOrderList");
                for (int i = 0; i < lstvQuote.SelectedItems.Count; i++)
                {
                    foreach (ZALDETIA.CommonLibrary.SpecialOrderDisplay sodLine in (ZALDETIA.CommonLibrary.SpecialOrderDisplayList)lstvQuote.SelectedItems[i].Tag)
                    {
                        w.WriteStartElement("SpecialOrder");
                        w.WriteStartElement("QuoteNumber");
                        w.WriteString("Quote number: " + sodLine.QuoteNumber);
                        w.WriteEndElement();
                        w.WriteStartElement("LineNumber");
                        string sItemPirny;
                        if (AppObject.AppConfig.UseAlternativeItemID)
                            sItemPirny = sodLine.ItemID.ToString();
                        else
                            sItemPirny = sodLine.MasterNumber.ToString();
                        w.WriteString("Line number: " + sItemPirny + "-" + sodLine.LineNumber.ToString());
                        w.WriteEndElement();
                        w.WriteStartElement("Comments");
                        w.WriteString(sodLine.UserComments);
                        w.WriteEndElement();
                        w.WriteEndElement();
                    }
                }
                w.WriteEndElement();
            }
            w.WriteEndElement();
            w.Flush();
            w.Close();
            string sXML = sb.ToString();
            sorv.DisplayReport(sXML, this.Icon, AppObject);
            sorv.ShowDialog();
        }
        #endregion
    }
}
