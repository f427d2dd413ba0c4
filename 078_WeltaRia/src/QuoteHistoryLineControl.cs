/*
 * Presents the change history of a quote in three linked panes: a tree of major line numbers with
 * their minor line-item numbers, a list of history entries for the selected node, and a tab
 * control of detail headers for the selected entry. DisplayQuote loads the line numbers and
 * PopulateTreeviewThreadsafe builds the tree. Selecting a node in treeViewLines_AfterSelect
 * fetches either the whole-line or the single-item history into listViewLines, and choosing a list
 * row passes its detail headers to QuoteHistoryDetailHeaderControl. Manufacturer users read data
 * through RemoteDataAccessSQL, while other users with the ShowHistoryTabExternal right read
 * through RemoteDataAccess. Methods that touch controls re-invoke themselves on the UI thread when
 * called from another thread.
 */
using System;
using System.ComponentModel;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.CenterpointQuoteControls;


namespace WeltaRia
{
	public class QuoteHistoryLineControl : System.Windows.Forms.UserControl
	{
        private QuoteHistoryLookupCache		m_oQuoteHistoryLookupCache;
        /// <summary>
        /// Column the list was last sorted on and its direction; listViewLines_ColumnClick uses
        /// them to toggle between ascending and descending.
        /// </summary>
        private int m_iLineColumn;
        private System.Windows.Forms.SortOrder m_eLineSortOrder;
        /// <summary>
        /// Value type per list column, indexed by column number and passed to the comparer; index 1
        /// is DateTime because that column holds the entry date.
        /// </summary>
        private System.Type[] m_oLineTypes;
        /// <summary>
        /// Quote whose QuotationID keys every history lookup in this control.
        /// </summary>
        private ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote;
        private ZALDETIA.ApplicationObject.clsApplicationObject oAppObject;
		private System.Windows.Forms.GroupBox groupBoxHistory;
		private System.Windows.Forms.GroupBox groupBoxLines;
		private System.Windows.Forms.ListView listViewLines;
		private System.Windows.Forms.ColumnHeader columnHeader1;
		private System.Windows.Forms.ColumnHeader columnHeader2;
		private System.Windows.Forms.ColumnHeader columnHeader3;
		private System.Windows.Forms.ColumnHeader columnHeader4;
		private System.Windows.Forms.GroupBox groupBoxDetail;
		private QuoteHistoryDetailHeaderControl quoteHistoryDetailHeaderControl1;
		private System.Windows.Forms.ColumnHeader columnHeaderImage;
		private System.Windows.Forms.ImageList imageListDetails;
        private TreeView treeViewLines;
		private SplitContainer splitContainerLinesAndHistory;
		private SplitContainer splitContainerHistoryAndDetails;
        private ColumnHeader columnHeader5;
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

		public QuoteHistoryLineControl()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();


            // Store line item sorts
            m_iLineColumn = 0;
            // Starting at column 0 Descending means the first click on column 0 sorts ascending.
            m_eLineSortOrder = SortOrder.Descending;

            listViewLines.ColumnClick += new ColumnClickEventHandler(this.listViewLines_ColumnClick);

            // Line Item Sort Comparer
            m_oLineTypes = new Type[6];
            m_oLineTypes[0] = System.Type.GetType("System.String");
            m_oLineTypes[1] = System.Type.GetType("System.DateTime");
            m_oLineTypes[2] = System.Type.GetType("System.String");
            m_oLineTypes[3] = System.Type.GetType("System.String");
            m_oLineTypes[4] = System.Type.GetType("System.String");
            m_oLineTypes[5] = System.Type.GetType("System.String");
		}

        #region Method: DisplayQuote
        /// <summary>
        /// Stores the quote and cache, then loads the line-number tree; AppObject must already be
        /// set, since loading reads oAppObject.User.
        /// </summary>
        public void DisplayQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, QuoteHistoryLookupCache cache)
        {
            oQuote = quote;
            m_oQuoteHistoryLookupCache = cache;

            LoadLinesThreadSafe();
        }
        #endregion

        #region Property: AppObject
        public ZALDETIA.ApplicationObject.clsApplicationObject AppObject
        {
            set
            {
                oAppObject = value;
                // Passed through to the detail header control, which hands it to every detail tab
                // it builds.
                quoteHistoryDetailHeaderControl1.AppObject = value;
            }
        }
        #endregion

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(QuoteHistoryLineControl));
            this.splitContainerLinesAndHistory = new System.Windows.Forms.SplitContainer();
            this.splitContainerHistoryAndDetails = new System.Windows.Forms.SplitContainer();
            this.groupBoxLines = new System.Windows.Forms.GroupBox();
            this.treeViewLines = new System.Windows.Forms.TreeView();
            this.groupBoxHistory = new System.Windows.Forms.GroupBox();
            this.listViewLines = new System.Windows.Forms.ListView();
            this.columnHeaderImage = new System.Windows.Forms.ColumnHeader();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader5 = new System.Windows.Forms.ColumnHeader();
            this.imageListDetails = new System.Windows.Forms.ImageList(this.components);
            this.groupBoxDetail = new System.Windows.Forms.GroupBox();
            this.quoteHistoryDetailHeaderControl1 = new WeltaRia.QuoteHistoryDetailHeaderControl();
            this.groupBoxLines.SuspendLayout();
            this.groupBoxHistory.SuspendLayout();
            this.groupBoxDetail.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerLinesAndHistory)).BeginInit();
            this.splitContainerLinesAndHistory.Panel1.SuspendLayout();
            this.splitContainerLinesAndHistory.Panel2.SuspendLayout();
            this.splitContainerLinesAndHistory.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerHistoryAndDetails)).BeginInit();
            this.splitContainerHistoryAndDetails.Panel1.SuspendLayout();
            this.splitContainerHistoryAndDetails.Panel2.SuspendLayout();
            this.splitContainerHistoryAndDetails.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBoxLines
            // 
            this.groupBoxLines.Controls.Add(this.treeViewLines);
            resources.ApplyResources(this.groupBoxLines, "groupBoxLines");
            this.groupBoxLines.Name = "groupBoxLines";
            this.groupBoxLines.TabStop = false;
            // 
            // treeViewLines
            // 
            resources.ApplyResources(this.treeViewLines, "treeViewLines");
            this.treeViewLines.FullRowSelect = true;
            this.treeViewLines.HideSelection = false;
            this.treeViewLines.Name = "treeViewLines";
            this.treeViewLines.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.treeViewLines_AfterSelect);
            // 
            // groupBoxHistory
            // 
            this.groupBoxHistory.Controls.Add(this.listViewLines);
            resources.ApplyResources(this.groupBoxHistory, "groupBoxHistory");
            this.groupBoxHistory.Name = "groupBoxHistory";
            this.groupBoxHistory.TabStop = false;
            // 
            // listViewLines
            // 
            this.listViewLines.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeaderImage,
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3,
            this.columnHeader4,
            this.columnHeader5});
            resources.ApplyResources(this.listViewLines, "listViewLines");
            this.listViewLines.FullRowSelect = true;
            this.listViewLines.HideSelection = false;
            this.listViewLines.LargeImageList = this.imageListDetails;
            this.listViewLines.MultiSelect = false;
            this.listViewLines.Name = "listViewLines";
            this.listViewLines.SmallImageList = this.imageListDetails;
            this.listViewLines.UseCompatibleStateImageBehavior = false;
            this.listViewLines.View = System.Windows.Forms.View.Details;
            this.listViewLines.SelectedIndexChanged += new System.EventHandler(this.listViewLines_SelectedIndexChanged);
            // 
            // columnHeaderImage
            // 
            resources.ApplyResources(this.columnHeaderImage, "columnHeaderImage");
            // 
            // columnHeader1
            // 
            resources.ApplyResources(this.columnHeader1, "columnHeader1");
            // 
            // columnHeader2
            // 
            resources.ApplyResources(this.columnHeader2, "columnHeader2");
            // 
            // columnHeader3
            // 
            resources.ApplyResources(this.columnHeader3, "columnHeader3");
            // 
            // columnHeader4
            // 
            resources.ApplyResources(this.columnHeader4, "columnHeader4");
            // 
            // columnHeader5
            // 
            resources.ApplyResources(this.columnHeader5, "columnHeader5");
            // 
            // imageListDetails
            // 
            this.imageListDetails.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageListDetails.ImageStream")));
            this.imageListDetails.TransparentColor = System.Drawing.Color.Transparent;
            this.imageListDetails.Images.SetKeyName(0, "XPInfo.ico");
            // 
            // groupBoxDetail
            // 
            this.groupBoxDetail.Controls.Add(this.quoteHistoryDetailHeaderControl1);
            resources.ApplyResources(this.groupBoxDetail, "groupBoxDetail");
            this.groupBoxDetail.Name = "groupBoxDetail";
            this.groupBoxDetail.TabStop = false;
            // 
            // quoteHistoryDetailHeaderControl1
            // 
            resources.ApplyResources(this.quoteHistoryDetailHeaderControl1, "quoteHistoryDetailHeaderControl1");
            this.quoteHistoryDetailHeaderControl1.Name = "quoteHistoryDetailHeaderControl1";
            // 
            // splitContainerLinesAndHistory
            // 
            resources.ApplyResources(this.splitContainerLinesAndHistory, "splitContainerLinesAndHistory");
            this.splitContainerLinesAndHistory.Name = "splitContainerLinesAndHistory";
            // 
            // splitContainerLinesAndHistory.Panel1
            // 
            this.splitContainerLinesAndHistory.Panel1.Controls.Add(this.groupBoxLines);
            // 
            // splitContainerLinesAndHistory.Panel2
            // 
            this.splitContainerLinesAndHistory.Panel2.Controls.Add(this.splitContainerHistoryAndDetails);
            // 
            // splitContainerHistoryAndDetails
            // 
            resources.ApplyResources(this.splitContainerHistoryAndDetails, "splitContainerHistoryAndDetails");
            this.splitContainerHistoryAndDetails.Name = "splitContainerHistoryAndDetails";
            // 
            // splitContainerHistoryAndDetails.Panel1
            // 
            this.splitContainerHistoryAndDetails.Panel1.Controls.Add(this.groupBoxHistory);
            // 
            // splitContainerHistoryAndDetails.Panel2
            // 
            this.splitContainerHistoryAndDetails.Panel2.Controls.Add(this.groupBoxDetail);
            // 
            // QuoteHistoryLineControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitContainerLinesAndHistory);
            this.Name = "QuoteHistoryLineControl";
            this.groupBoxLines.ResumeLayout(false);
            this.groupBoxHistory.ResumeLayout(false);
            this.groupBoxDetail.ResumeLayout(false);
            this.splitContainerLinesAndHistory.Panel1.ResumeLayout(false);
            this.splitContainerLinesAndHistory.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerLinesAndHistory)).EndInit();
            this.splitContainerLinesAndHistory.ResumeLayout(false);
            this.splitContainerHistoryAndDetails.Panel1.ResumeLayout(false);
            this.splitContainerHistoryAndDetails.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerHistoryAndDetails)).EndInit();
            this.splitContainerHistoryAndDetails.ResumeLayout(false);
            this.ResumeLayout(false);

		}
		#endregion

        #region Method: Clear
        /// <summary>
        /// Empties the history list and the detail tabs and removes any column sort, but leaves the
        /// line-number tree as it is.
        /// </summary>
        private void Clear()
        {
            listViewLines.BeginUpdate();
            listViewLines.Items.Clear();
            listViewLines.ListViewItemSorter = null;
            listViewLines.EndUpdate();

            quoteHistoryDetailHeaderControl1.ClearMe();
        }
        #endregion

        #region Method LoadLinesThreadSafe()
        /// <summary>
        /// Threadsafe population of the line number treeview
        /// </summary>
        private void LoadLinesThreadSafe()
        {
            LineItemMasterLineNumbers lstLineNumbers = null;

            // If the user is neither a manufacturer nor has ShowHistoryTabExternal, no data source
            // is called and lstLineNumbers stays null.
            if (oAppObject.User.Manufacturer)
            {
                lstLineNumbers = this.oAppObject.RemoteDataAccessSQL.GetLineItemHistoryLineNumbers(oQuote.QuotationID);
            }
            else if (oAppObject.User.ValidateSecurity(Security.SecurityOptions.ShowHistoryTabExternal))
            {
                this.oAppObject.RemoteDataAccess.GetLineItemHistoryLineNumbers(oQuote.QuotationID, out lstLineNumbers);
            }

            PopulateTreeviewThreadsafe(lstLineNumbers);
        }
        #endregion

        private void PopulateTreeviewThreadsafe(LineItemMasterLineNumbers lstLineNumbers)
        {
            // Off the UI thread, the call is marshalled onto it with the same list and this
            // invocation returns; if the handle is not yet created, the code falls through and
            // updates the tree on the calling thread.
            if (treeViewLines.InvokeRequired && treeViewLines.IsHandleCreated)
            {
                treeViewLines.Invoke(
                    new Action<LineItemMasterLineNumbers>(PopulateTreeviewThreadsafe),
                    new object[] { lstLineNumbers });

                return;
            }

            treeViewLines.BeginUpdate();
            // Nodes from the previous quote are removed before rebuilding, even when the user has
            // no history access.
            treeViewLines.Nodes.Clear();

            if (oAppObject.User.Manufacturer || oAppObject.User.ValidateSecurity("ShowHistoryTabExternal"))
            {
                foreach (LineItemMasterLineNumber lineNo in lstLineNumbers)
                {
                    TreeNode majorNode = new TreeNode();
                    majorNode.Text = lineNo.LineNumber.ToString();
                    majorNode.Tag = lineNo.LineNumber;

                    foreach (int minorNo in lineNo.LineItemNumbers)
                    {
                        TreeNode minorNode = new TreeNode();
                        minorNode.Text = minorNo.ToString();
                        minorNode.Tag = minorNo;
                        majorNode.Nodes.Add(minorNode);
                    }

                    treeViewLines.Nodes.Add(majorNode);
                }

                if (treeViewLines.Nodes.Count > 0)
                {
                    // Selecting the first major line can raise AfterSelect, so that line's history
                    // is shown without a click.
                    treeViewLines.SelectedNode = treeViewLines.Nodes[0];
                }
                treeViewLines.ExpandAll();
            }

            treeViewLines.EndUpdate();
        }


        #region Method LoadLineItemMasterHistoryThreadSafe()
        /// <summary>
        /// Threadsafe population of the listview and quote history
        /// </summary>
        private void LoadLineItemMasterHistoryThreadSafe(int majorNumber)
        {
            HistoryEntryList alList = null;

            // Fetches history for a whole major line, choosing the data source by user type in the
            // same way as LoadLinesThreadSafe.
            if (oAppObject.User.Manufacturer)
            {
                alList = this.oAppObject.RemoteDataAccessSQL.LoadLineItemMasterHistory(oQuote.QuotationID, majorNumber);
            }
            else if (oAppObject.User.ValidateSecurity(Security.SecurityOptions.ShowHistoryTabExternal))
            {
                this.oAppObject.RemoteDataAccess.LoadLineItemMasterHistory(oQuote.QuotationID, majorNumber, out alList);
            }

            LoadLineItemMasterListViewThreadSafe(alList);

        }
        #endregion

        #region Method LoadLineItemMasterListViewThreadSafe()
        private void LoadLineItemMasterListViewThreadSafe(HistoryEntryList alList)
        {
            // Same UI-thread marshalling as PopulateTreeviewThreadsafe.
            if (listViewLines.InvokeRequired && listViewLines.IsHandleCreated)
            {
                listViewLines.Invoke(
                    new Action<HistoryEntryList>(LoadLineItemMasterListViewThreadSafe),
                    new object[] { alList });

                return;
            }

            listViewLines.BeginUpdate();
            listViewLines.Items.Clear();
            listViewLines.ListViewItemSorter = null; // Prevents a column click from being fired during load

            if (oAppObject.User.Manufacturer || oAppObject.User.ValidateSecurity("ShowHistoryTabExternal"))
            {    
                foreach (HistoryEntryLineItem oEntry in alList)
                {
                    // Column 0 holds no text, only the icon; sub-items follow the column order
                    // date, user, machine, action, note, matching the types in m_oLineTypes.
                    ListViewItem item = item = new ListViewItem();

                    item.Text = "";
                    item.SubItems.Add(oEntry.EntryDate.ToString());
                    item.SubItems.Add(oEntry.UserName);
                    // Machine IDs are turned into names through the lookup cache, so DisplayQuote
                    // must have supplied one.
                    item.SubItems.Add(m_oQuoteHistoryLookupCache.GetMachineName(oEntry.MachineID));
                    // BEGIN UI compressivity changes
                    if (oEntry.HistoryAction == HistoryAction.ReNumber)
                    {
                        // ReNumber is shown as the word Renumber, and every other action shows its
                        // enum name.
                        item.SubItems.Add("Renumber");
                    }
                    else
                    {
                        item.SubItems.Add(oEntry.HistoryAction.ToString());
                    }
                    // END UI compressivity changes
                    item.SubItems.Add(oEntry.Note);

                    if (oEntry.HistoryEntryDetailHeaderList.Count > 0)
                    {
                        // The icon marks entries that have detail headers to show in the lower
                        // pane.
                        item.ImageIndex = 0;
                    }

                    // The entry is kept in Tag so listViewLines_SelectedIndexChanged can reach its
                    // detail headers.
                    item.Tag = oEntry;

                    listViewLines.Items.Add(item);
                }
            }

            listViewLines.EndUpdate();
        }
        #endregion

        #region Method LoadLineHistoryThreadSafe()
        /// <summary>
        /// Threadsafe population of the listview and quote history
        /// </summary>
        private void LoadLineHistoryThreadSafe(int majorNumber, int minorNumber)
        {
            HistoryEntryList alList = null;

            if (oAppObject.User.Manufacturer)
            {
                // Same as the master-line load, but narrowed to one minor line item within the
                // major line.
                alList = this.oAppObject.RemoteDataAccessSQL.LoadLineItemHistory(oQuote.QuotationID, majorNumber, minorNumber);
            }
            else if (oAppObject.User.ValidateSecurity(Security.SecurityOptions.ShowHistoryTabExternal))
            {
                this.oAppObject.RemoteDataAccess.LoadLineItemHistory(oQuote.QuotationID, majorNumber, minorNumber, out alList);
            }

            LoadLineHistoryThreadSafe(alList);

        }
        #endregion

        #region Method LoadLineHistoryThreadSafe()
        private void LoadLineHistoryThreadSafe(HistoryEntryList alList)
        {
            // Marshals to the UI thread in the same way as the other loaders, then builds the same
            // rows as LoadLineItemMasterListViewThreadSafe.
            if (listViewLines.InvokeRequired && listViewLines.IsHandleCreated)
            {
                listViewLines.Invoke(
                    new Action<HistoryEntryList>(LoadLineHistoryThreadSafe),
                    new object[] { alList });

                return;
            }

            listViewLines.BeginUpdate();
            listViewLines.Items.Clear();
            listViewLines.ListViewItemSorter = null; // Prevents a column click from being fired during load

            if (oAppObject.User.Manufacturer || oAppObject.User.ValidateSecurity(Security.SecurityOptions.ShowHistoryTabExternal))
            {
                foreach (HistoryEntryLineItem oEntry in alList)
                {
                    ListViewItem item = item = new ListViewItem();

                    item.Text = "";
                    item.SubItems.Add(oEntry.EntryDate.ToString());
                    item.SubItems.Add(oEntry.UserName);
                    item.SubItems.Add(m_oQuoteHistoryLookupCache.GetMachineName(oEntry.MachineID));
                    // BEGIN UI compressivity changes
                    if (oEntry.HistoryAction == HistoryAction.ReNumber)
                    {
                        item.SubItems.Add("Renumber");
                    }
                    else
                    {
                        item.SubItems.Add(oEntry.HistoryAction.ToString());
                    }
                    // END UI compressivity changes
                    item.SubItems.Add(oEntry.Note);

                    if (oEntry.HistoryEntryDetailHeaderList.Count > 0)
                    {
                        item.ImageIndex = 0;
                    }

                    item.Tag = oEntry;

                    listViewLines.Items.Add(item);
                }
            }

            listViewLines.EndUpdate();
        }
        #endregion

        #region event handler: listViewLines_ColumnClick
        private void listViewLines_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            // e.Column indexes m_oLineTypes, whose six entries match the six list columns.
            Type curType = m_oLineTypes[e.Column];

            // Determine sort order
            if (e.Column != m_iLineColumn)
            {
                m_iLineColumn = e.Column;
                m_eLineSortOrder = SortOrder.Ascending;
            }
            else if (m_eLineSortOrder == SortOrder.Ascending)
            {
                m_eLineSortOrder = SortOrder.Descending;
            }
            else
            {
                m_eLineSortOrder = SortOrder.Ascending;
            }

            // Assigning a new comparer makes the ListView re-sort its items by that column.
            listViewLines.ListViewItemSorter = new ListViewItemComparer(e.Column, m_eLineSortOrder, curType);
        }
        #endregion

        #region event handler: listViewLines_SelectedIndexChanged
        private void listViewLines_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            // MultiSelect is off, so the count is 0 or 1, and having no row selected clears the
            // detail tabs.
            if (listViewLines.SelectedItems.Count == 1)
            {
                LoadQuoteHistoryDetail(((HistoryEntry)listViewLines.SelectedItems[0].Tag).HistoryEntryDetailHeaderList);
            }
            else
            {
		        quoteHistoryDetailHeaderControl1.ClearMe();
            }
        }
        #endregion

        #region event handler: LoadQuoteHistoryDetail
        private void LoadQuoteHistoryDetail(HistoryEntryDetailHeaderList alList)
        {
            quoteHistoryDetailHeaderControl1.DisplayQuote(alList, m_oQuoteHistoryLookupCache);
        }
        #endregion

        private void treeViewLines_AfterSelect(object sender, TreeViewEventArgs e)
        {
            // A tagged node whose parent is absent or untagged is a major line, so its whole-line
            // history is loaded.
            if (treeViewLines.SelectedNode != null 
                &&
                (object.ReferenceEquals(treeViewLines.SelectedNode.Parent, null) || object.ReferenceEquals(treeViewLines.SelectedNode.Parent.Tag, null))
                && !object.ReferenceEquals(treeViewLines.SelectedNode.Tag, null)
                )
            {
                LoadLineItemMasterHistoryThreadSafe((int)treeViewLines.SelectedNode.Tag);
                // The list was just rebuilt with nothing selected, so the old entry's detail tabs
                // are cleared.
                quoteHistoryDetailHeaderControl1.ClearMe();
            }
            else if (treeViewLines.SelectedNode != null 
                    && (!object.ReferenceEquals(treeViewLines.SelectedNode.Parent, null) 
                        && !object.ReferenceEquals(treeViewLines.SelectedNode.Tag, null) 
                        && !object.ReferenceEquals(treeViewLines.SelectedNode.Parent.Tag, null)
                    )
                )
            {
                LoadLineHistoryThreadSafe((int)treeViewLines.SelectedNode.Parent.Tag, (int)treeViewLines.SelectedNode.Tag);
                quoteHistoryDetailHeaderControl1.ClearMe();
            }
            else
            {
                // Any other selection, including none, clears the list and the detail tabs.
                Clear();
            }
        }
	}
}
