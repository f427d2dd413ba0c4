/*
 * A WinForms control that searches an externally supplied TreeView for projects and quotes and
 * lists the hits in a ListView. The search button empties the list, reads the chosen filter and
 * the lowercased query, and walks the tree recursively through SearchNodes under a wait cursor. A
 * project that passes the filter is handed to SearchProject, which lists its direct quote children
 * as "project.quote". A quote-name search adds matching quotes directly. The static project field
 * carries the current project name through the walk, and the tree must be assigned through the
 * TreeView property before any search.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data.SqlClient;
using System.Resources;

namespace WeltaRia
{
	public class ProjectControlSearch : System.Windows.Forms.UserControl
	{
		#region SearchTag Class
		/// <summary>
		/// Pairs a search type with its display text; ToString returns that text so the ComboBox
		/// shows it.
		/// </summary>
		private class SearchTag
		{
			public SearchTypes eType;
			public string sDisplay;
			public SearchTag(SearchTypes eType, string sDisplay)
			{
				this.eType = eType;
				this.sDisplay = sDisplay;
			}

			public override string ToString()
			{
				return this.sDisplay;
			}
		}
		#endregion

		#region Enums
		private enum SearchTypes
		{
			NoFilter,
			QuoteName,
			ProjectName,
			PurchaseOrder
		}
		#endregion

		#region Variables
		private System.Windows.Forms.TreeView treeView1;
		private System.Windows.Forms.TextBox BoxQuery;
		private System.Windows.Forms.Button BtnSearch;
		private System.Windows.Forms.ComboBox BoxFilter;
		private System.Windows.Forms.ListView ListViewResults;
		private System.Windows.Forms.Label lQuery;
		private System.Windows.Forms.Label lFilter;
		/// <summary>
		/// Name of the project node most recently visited, used as the prefix of quote results;
		/// being static, it is shared by every instance.
		/// </summary>
		private static string project;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		#endregion

		#region Constructor
		public ProjectControlSearch()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

			this.BoxFilter.Items.Add(new SearchTag( SearchTypes.NoFilter, "(No Filter)" ));
			this.BoxFilter.Items.Add(new SearchTag( SearchTypes.ProjectName, "project name" ));
			this.BoxFilter.Items.Add(new SearchTag( SearchTypes.QuoteName, "quote name" ));
			this.BoxFilter.Items.Add(new SearchTag( SearchTypes.PurchaseOrder, "purchase order number" ));
		
			// Index 0 is NoFilter, so a search with the combo untouched lists every project.
			BoxFilter.SelectedIndex = 0;
	
		}
		#endregion

		#region Dispose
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
		#endregion
		

		/// <summary>
		/// If the project node has no children, adds one untagged "project - No quotes" item.
		/// Otherwise each direct child tagged as a quote becomes "project.quote" tagged with its
		/// ID; grandchildren are not visited here.
		/// </summary>
		private void SearchProject(TreeNode qNodes)
		{
			TreeNode node;
			ListViewItem item = new ListViewItem();

			project = qNodes.Text;

			if (qNodes.Nodes.Count == 0)
			{
				item.Text = project + " - No quotes";
				this.ListViewResults.Items.Add(item);
			}
			for (int j = 0; j < qNodes.Nodes.Count; j++)
			{
				node = qNodes.Nodes[j];
				// Every node's Tag must hold a ProjectControlNodeStruct, or this cast throws.
				ProjectControlNodeStruct nodeStruct = (ProjectControlNodeStruct)node.Tag;
				if (nodeStruct.eZALDETIANodeType == ZALDETIAProjectTreeNodeType.QuoteName)
				{
					item = new ListViewItem();
					item.Text = project + "." + node.Text;
					item.Tag = nodeStruct.ID;

					this.ListViewResults.Items.Add(item);
				}
			}
		}

		private void SearchNodes(TreeNodeCollection nodes, SearchTypes eType, string sQuery)
		{
			ListViewItem item;

			for (int i = 0; i < nodes.Count; i++)
			{
				TreeNode node = nodes[i];
				ProjectControlNodeStruct nodeStruct = (ProjectControlNodeStruct)node.Tag;
				// Set before the switch so quotes reached deeper in the walk get this name, e.g.
				// project "Alpha" with quote "Q1" and query "q" yields "Alpha.Q1".
				if (nodeStruct.eZALDETIANodeType == ZALDETIAProjectTreeNodeType.ProjectName)
					project = node.Text;
				switch (nodeStruct.eZALDETIANodeType)
				{
					case ZALDETIAProjectTreeNodeType.ProjectName:
						// sQuery arrives lowercased, so this is a case-insensitive substring test;
						// NoFilter ignores the query.
						if ((eType == SearchTypes.NoFilter) || ((eType == SearchTypes.ProjectName) && (node.Text.ToLower().IndexOf(sQuery) != -1)))
						{
							SearchProject(node);
						}
					break;
					case ZALDETIAProjectTreeNodeType.QuoteName:
						switch (eType)
						{
							case SearchTypes.QuoteName:
							{
								if (node.Text.ToLower().ToString().IndexOf(sQuery) != -1)
								{
									item = new ListViewItem();
									item.Text = project + "." + node.Text;
									item.Tag = nodeStruct.ID;

									this.ListViewResults.Items.Add(item);
								}
							}
							break;
						}
					break;
				}
				// Recursion runs whether or not the node matched, so quotes nested under any
				// project are still reached.
				if (node.Nodes.Count > 0)
					SearchNodes(node.Nodes, eType, sQuery);
			}
			// Checked only when the top-level call finishes, so the notice is added once the whole
			// tree has been searched with an empty list.
			if (object.ReferenceEquals(nodes, treeView1.Nodes) && (this.ListViewResults.Items.Count <= 0))
			{
				item = new ListViewItem();
				item.Text = "No matches were found";
				// Guid.Empty in the Tag marks this item as the notice rather than a quote.
				item.Tag = System.Guid.Empty;

				this.ListViewResults.Items.Add(item);
			}
			
		}
		#region TreeView Accessor
		/// <summary>
		/// Write-only, and read by BtnSearch_Click through treeView1.Nodes, so it must be set
		/// before the first search.
		/// </summary>
		public TreeView TreeView
		{
			set
			{
				treeView1 = value;
			}
		}
		#endregion

		#region InitializeComponent
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ProjectControlSearch));
			this.BoxQuery = new System.Windows.Forms.TextBox();
			this.lQuery = new System.Windows.Forms.Label();
			this.ListViewResults = new System.Windows.Forms.ListView();
			this.BoxFilter = new System.Windows.Forms.ComboBox();
			this.lFilter = new System.Windows.Forms.Label();
			this.BtnSearch = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// BoxQuery
			// 
			resources.ApplyResources(this.BoxQuery, "BoxQuery");
			this.BoxQuery.Name = "BoxQuery";
			this.BoxQuery.TextChanged += new System.EventHandler(this.BoxQuery_Changed);
			// 
			// lQuery
			// 
			resources.ApplyResources(this.lQuery, "lQuery");
			this.lQuery.Name = "lQuery";
			// 
			// ListViewResults
			// 
			resources.ApplyResources(this.ListViewResults, "ListViewResults");
			this.ListViewResults.AutoArrange = false;
			this.ListViewResults.MultiSelect = false;
			this.ListViewResults.Name = "ListViewResults";
			this.ListViewResults.UseCompatibleStateImageBehavior = false;
			this.ListViewResults.View = System.Windows.Forms.View.List;
			// 
			// BoxFilter
			// 
			resources.ApplyResources(this.BoxFilter, "BoxFilter");
			this.BoxFilter.DropDownWidth = 280;
			this.BoxFilter.Name = "BoxFilter";
			this.BoxFilter.SelectedIndexChanged += new System.EventHandler(this.BoxFilter_SelectedIndexChanged);
			// 
			// lFilter
			// 
			resources.ApplyResources(this.lFilter, "lFilter");
			this.lFilter.Name = "lFilter";
			// 
			// BtnSearch
			// 
			resources.ApplyResources(this.BtnSearch, "BtnSearch");
			this.BtnSearch.Name = "BtnSearch";
			this.BtnSearch.Click += new System.EventHandler(this.BtnSearch_Click);
			this.BtnSearch.Enter += new System.EventHandler(this.BtnSearch_Click);
			// 
			// ProjectControlSearch
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.ListViewResults);
			this.Controls.Add(this.BtnSearch);
			this.Controls.Add(this.BoxFilter);
			this.Controls.Add(this.lFilter);
			this.Controls.Add(this.BoxQuery);
			this.Controls.Add(this.lQuery);
			this.Name = "ProjectControlSearch";
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

		#region BoxQuery_Changed
		private void BoxQuery_Changed(object sender, System.EventArgs e)
		{
			
			if (BoxQuery.Text != string.Empty)
			{
				BtnSearch.Enabled = true;
			}
			else
			{
				BtnSearch.Enabled = false;
			}
		}
		#endregion

		#region BtnSearch_Click
		/// <summary>
		/// Also wired to the button's Enter event, so tabbing onto the button runs a search.
		/// </summary>
		private void BtnSearch_Click(object sender, System.EventArgs e)
		{
			int nListCount = this.ListViewResults.Items.Count;
			// The count is captured first because RemoveAt(0) shrinks the list; removing the head
			// that many times empties it.
			for (int i = 0; i < nListCount; i++)
			{
				this.ListViewResults.Items.RemoveAt(0);
			}

			// Falls back to NoFilter when nothing is selected.
			SearchTag SearchItem = ((BoxFilter.SelectedItem != null) ? (SearchTag)BoxFilter.SelectedItem : new SearchTag(SearchTypes.NoFilter, "") );
			string sQuery = BoxQuery.Text.ToLower();

			Cursor localCursor = Cursor.Current;
			Cursor.Current = Cursors.WaitCursor;

			// Starting at the root collection is what lets SearchNodes recognise the top-level
			// call and add the no-match notice.
			SearchNodes(treeView1.Nodes, SearchItem.eType, sQuery);

			Cursor.Current = localCursor;
		}
		#endregion

		#region BoxFilter_SelectedIndexChanged
		/// <summary>
		/// With the four items added in the constructor, index 3 is the purchase order entry.
		/// </summary>
		private void BoxFilter_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Make the Query box ReadOnly if it's a PO Search.
			if ((BoxFilter.SelectedIndex == 3) || (BoxFilter.SelectedIndex == 4))
			{
				BoxQuery.ReadOnly = true;
			}
			else
			{
				BoxQuery.ReadOnly = false;
			}
		}
		#endregion
	}
}
