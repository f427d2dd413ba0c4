/*
 * A Windows Forms dialog for looking up line items by quote number, listing the hash codes
 * recorded for a chosen line item, and comparing two of those records. Clicking Search fills the
 * left list, selecting an entry there fills the hash-code list, and the list's context menu opens
 * a HashCodeDiff dialog. Every lookup goes through the application object passed to the
 * constructor.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using CommonLibrary = ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    public class HashCodeLog : Form
    {
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/Server_Logs.htm";
        /// <summary>
        /// Set once in the constructor; its RemoteDataAccessSQL serves the line-item search, the
        /// hash-code lookup, and the diff dialog.
        /// </summary>
        ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;

        private System.ComponentModel.IContainer components;
        private Panel PanelTop;
        private Panel PanelMain;
        private Button buttonSearch;
        private TextBox textBoxQuoteNumber;
        private Label label1;
        private Splitter splitter1;
        private GroupBox groupBoxLines;
        private ListBox listBoxLineItems;
        private Panel panelHashes;
        private GroupBox groupBoxHashes;
        private ListView listViewHashCodes;
        private ColumnHeader colHashCode;
        private ColumnHeader colDate;
        private ContextMenuStrip contextMenuStripListView;
        private ToolStripMenuItem diffXMLToolStripMenuItem;
        private ColumnHeader columnHeader1;

        public HashCodeLog(Icon icon, ZALDETIA.ApplicationObject.clsApplicationObject AppObject)
        {
            // Creates the controls and wires the Search, selection and menu handlers before the
            // help and icon settings are applied.
            InitializeComponent();

            hpHelpProvider = new HelpProvider();

            // Shows the title-bar help button, which opens the given topic of the help file for
            // this form.
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            this.Icon = icon;
            m_oAppObject = AppObject;
        }

        private void buttonSearch_Click(object sender, EventArgs e)
        {
            // BeginUpdate and EndUpdate suspend repainting while the list is rebuilt.
            listBoxLineItems.BeginUpdate();
            listBoxLineItems.Items.Clear();
            // An empty quote number leaves the list cleared instead of running a query.
            if (textBoxQuoteNumber.Text.Length > 0)
            {
                foreach (CommonLibrary.Quotation.LineItemMasterLimited lim in m_oAppObject.RemoteDataAccessSQL.GetLimitedLineItemMasterInfo(textBoxQuoteNumber.Text))
                {
                    listBoxLineItems.Items.Add(lim);
                }
            }
            listBoxLineItems.EndUpdate();
        }

        private void listBoxLineItems_SelectedIndexChanged(object sender, EventArgs e)
        {
            listViewHashCodes.BeginUpdate();
            listViewHashCodes.Items.Clear();
            // With nothing selected, the hash-code list stays empty after the clear above.
            if (listBoxLineItems.SelectedItem != null)
            {
                foreach (CommonLibrary.Quotation.LineItemMasterHashCodeAudit li in m_oAppObject.RemoteDataAccessSQL.GetLineItemMasterHashCodes((listBoxLineItems.SelectedItem as CommonLibrary.Quotation.LineItemMasterLimited).LineItemMasterID))
                {
                    ListViewItem lvi = new ListViewItem();

                    lvi.Text = li.HashCode;
                    lvi.SubItems.Add(li.Date.ToString());
                    lvi.SubItems.Add(li.Note);                    
                    // Keeps the audit record on the row so the diff menu can read its ID later.
                    lvi.Tag = li;
                    listViewHashCodes.Items.Add(lvi);
                }
            }
            listViewHashCodes.EndUpdate();
        }

        private void diffXMLToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The diff needs exactly two selected rows; any other count does nothing.
            if (listViewHashCodes.SelectedItems.Count == 2)
            {
                HashCodeDiff hcd = new HashCodeDiff(Icon, m_oAppObject, (listViewHashCodes.SelectedItems[0].Tag as CommonLibrary.Quotation.LineItemMasterHashCodeAudit).ID, (listViewHashCodes.SelectedItems[1].Tag as CommonLibrary.Quotation.LineItemMasterHashCodeAudit).ID);
                hcd.ShowDialog(this);
            }
        }

        /// <summary>
        /// Disposing the designer container also releases the context menu created with it.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Text, sizes and docking come from the form's resources rather than from code.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(HashCodeLog));
            this.PanelTop = new Panel();
            this.buttonSearch = new Button();
            this.textBoxQuoteNumber = new TextBox();
            this.label1 = new Label();
            this.PanelMain = new Panel();
            this.panelHashes = new Panel();
            this.groupBoxHashes = new GroupBox();
            this.listViewHashCodes = new ListView();
            this.colHashCode = new ColumnHeader();
            this.colDate = new ColumnHeader();
            this.columnHeader1 = new ColumnHeader();
            this.contextMenuStripListView = new ContextMenuStrip(this.components);
            this.diffXMLToolStripMenuItem = new ToolStripMenuItem();
            this.splitter1 = new Splitter();
            this.groupBoxLines = new GroupBox();
            this.listBoxLineItems = new ListBox();
            this.PanelTop.SuspendLayout();
            this.PanelMain.SuspendLayout();
            this.panelHashes.SuspendLayout();
            this.groupBoxHashes.SuspendLayout();
            this.contextMenuStripListView.SuspendLayout();
            this.groupBoxLines.SuspendLayout();
            this.SuspendLayout();
            // 
            // PanelTop
            // 
            this.PanelTop.Controls.Add(this.buttonSearch);
            this.PanelTop.Controls.Add(this.textBoxQuoteNumber);
            this.PanelTop.Controls.Add(this.label1);
            resources.ApplyResources(this.PanelTop, "PanelTop");
            this.PanelTop.Name = "PanelTop";
            // 
            // buttonSearch
            // 
            resources.ApplyResources(this.buttonSearch, "buttonSearch");
            this.buttonSearch.Name = "buttonSearch";
            this.buttonSearch.UseVisualStyleBackColor = true;
            this.buttonSearch.Click += new EventHandler(this.buttonSearch_Click);
            // 
            // textBoxQuoteNumber
            // 
            resources.ApplyResources(this.textBoxQuoteNumber, "textBoxQuoteNumber");
            this.textBoxQuoteNumber.Name = "textBoxQuoteNumber";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // PanelMain
            // 
            this.PanelMain.Controls.Add(this.panelHashes);
            this.PanelMain.Controls.Add(this.splitter1);
            this.PanelMain.Controls.Add(this.groupBoxLines);
            resources.ApplyResources(this.PanelMain, "PanelMain");
            this.PanelMain.Name = "PanelMain";
            // 
            // panelHashes
            // 
            this.panelHashes.Controls.Add(this.groupBoxHashes);
            resources.ApplyResources(this.panelHashes, "panelHashes");
            this.panelHashes.Name = "panelHashes";
            // 
            // groupBoxHashes
            // 
            this.groupBoxHashes.Controls.Add(this.listViewHashCodes);
            resources.ApplyResources(this.groupBoxHashes, "groupBoxHashes");
            this.groupBoxHashes.Name = "groupBoxHashes";
            this.groupBoxHashes.TabStop = false;
            // 
            // listViewHashCodes
            // 
            this.listViewHashCodes.Columns.AddRange(new ColumnHeader[] {
            this.colHashCode,
            this.colDate,
            this.columnHeader1});
            this.listViewHashCodes.ContextMenuStrip = this.contextMenuStripListView;
            resources.ApplyResources(this.listViewHashCodes, "listViewHashCodes");
            this.listViewHashCodes.Name = "listViewHashCodes";
            this.listViewHashCodes.UseCompatibleStateImageBehavior = false;
            this.listViewHashCodes.View = View.Details;
            // 
            // colHashCode
            // 
            resources.ApplyResources(this.colHashCode, "colHashCode");
            // 
            // colDate
            // 
            resources.ApplyResources(this.colDate, "colDate");
            // 
            // columnHeader1
            // 
            resources.ApplyResources(this.columnHeader1, "columnHeader1");
            // 
            // contextMenuStripListView
            // 
            this.contextMenuStripListView.Items.AddRange(new ToolStripItem[] {
            this.diffXMLToolStripMenuItem});
            this.contextMenuStripListView.Name = "contextMenuStripListView";
            resources.ApplyResources(this.contextMenuStripListView, "contextMenuStripListView");
            // 
            // diffXMLToolStripMenuItem
            // 
            this.diffXMLToolStripMenuItem.Name = "diffXMLToolStripMenuItem";
            resources.ApplyResources(this.diffXMLToolStripMenuItem, "diffXMLToolStripMenuItem");
            this.diffXMLToolStripMenuItem.Click += new EventHandler(this.diffXMLToolStripMenuItem_Click);
            // 
            // splitter1
            // 
            resources.ApplyResources(this.splitter1, "splitter1");
            this.splitter1.Name = "splitter1";
            this.splitter1.TabStop = false;
            // 
            // groupBoxLines
            // 
            this.groupBoxLines.Controls.Add(this.listBoxLineItems);
            resources.ApplyResources(this.groupBoxLines, "groupBoxLines");
            this.groupBoxLines.Name = "groupBoxLines";
            this.groupBoxLines.TabStop = false;
            // 
            // listBoxLineItems
            // 
            resources.ApplyResources(this.listBoxLineItems, "listBoxLineItems");
            this.listBoxLineItems.FormattingEnabled = true;
            this.listBoxLineItems.Name = "listBoxLineItems";
            this.listBoxLineItems.SelectedIndexChanged += new EventHandler(this.listBoxLineItems_SelectedIndexChanged);
            // 
            // HashCodeLog
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.PanelMain);
            this.Controls.Add(this.PanelTop);
            this.Name = "HashCodeLog";
            this.PanelTop.ResumeLayout(false);
            this.PanelTop.PerformLayout();
            this.PanelMain.ResumeLayout(false);
            this.panelHashes.ResumeLayout(false);
            this.groupBoxHashes.ResumeLayout(false);
            this.contextMenuStripListView.ResumeLayout(false);
            this.groupBoxLines.ResumeLayout(false);
            this.ResumeLayout(false);
        }

    }

}
