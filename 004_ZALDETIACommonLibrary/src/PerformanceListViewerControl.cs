/*
 * User control that lists performance entries in a four-column details ListView and sorts them
 * when a header is clicked. Initialize deserializes the XML into a ParadigmPerformanceList, and
 * LoadData fills one row per entry. The column-click handler keeps the current sort column and
 * direction in fields, handing them with the column's value type to a ListViewItemComparer.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace ZALDETIA.CommonLibrary
{
	public class PerformanceListViewerControl : System.Windows.Forms.UserControl
	{
		private int m_iColumn;
		private SortOrder m_eSortOrder;
		/// <summary>
		/// Value type per column, indexed by column number; it must stay in step with the sub-items
		/// LoadData adds: Name, Description, Time, Created.
		/// </summary>
		private Type[] m_oTypes;
		private ParadigmPerformanceList ppl;

		#region Constructors
		public PerformanceListViewerControl()
		{
			InitializeComponent();
			this.m_iColumn = 0;
			this.m_eSortOrder = SortOrder.Ascending;
			this.m_oTypes = new Type[4];
			this.m_oTypes[0] = Type.GetType("System.String");
			this.m_oTypes[1] = Type.GetType("System.String");
			this.m_oTypes[2] = Type.GetType("System.Double");
			this.m_oTypes[3] = Type.GetType("System.DateTime");
			//Add a clickable header.
			this.listView1.ColumnClick += new ColumnClickEventHandler(listView1_ColumnClick); 
		}
		#endregion

		#region Windows Form Designer generated code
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

		#region Methods
		/// <summary>
		/// Null or blank input is ignored, leaving any earlier list and rows in place.
		/// </summary>
		public void Initialize(string sXML)
		{
			if((sXML != null) && (sXML.Trim().Length > 0))
			{
				this.ppl = new ParadigmPerformanceList();
				this.ppl.LoadSerialization(sXML);
				LoadData();
			}
		}
		#endregion

		#region Private Methods
		/// <summary>
		/// Load listview
		/// </summary>
		private void LoadData()
		{
			//Prevent the ListView from repainting until it's fully loaded.
			listView1.BeginUpdate();
			// Clearing first lets repeated Initialize calls replace rows instead of appending to
			// them.
			listView1.Items.Clear();
			foreach(ParadigmPerformance pp in this.ppl)
			{
				ListViewItem item = new ListViewItem();
				item.Text = pp.Name;
				item.SubItems.Add(pp.Description);
				// Three decimals, e.g. 1.23456 shows as "1.235"; the column is typed Double for
				// sorting.
				item.SubItems.Add(pp.Time.ToString("F3"));
				item.SubItems.Add(pp.Created.ToString());
				listView1.Items.Add(item);
			}

			// Auto-sizing is skipped for an empty list, so the headers keep their designer widths.
			if(this.ppl.Count > 0)
			{
				this.listView1.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent);
			}

			listView1.EndUpdate();
		}
		#endregion

		#region Events
		/// <summary>
		/// Code to sort the ListView by a column. 
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void listView1_ColumnClick(object sender, ColumnClickEventArgs e)
		{
			Type iType = this.m_oTypes[e.Column];

			// Clicking a new column sorts it ascending, and clicking the same column again toggles
			// the direction. Because the fields start at column 0, Ascending, the very first click
			// on column 0 sorts descending. Assigning the new sorter makes the ListView re-sort.
			if(e.Column != this.m_iColumn)
			{
				this.m_iColumn = e.Column;
				this.m_eSortOrder = SortOrder.Ascending;
			}
			else
			{
				// Determine what the last sort order was and change it.
				if(this.m_eSortOrder == SortOrder.Ascending)
					this.m_eSortOrder = SortOrder.Descending;
				else
					this.m_eSortOrder = SortOrder.Ascending;
			}
			// Call the sort method to manually sort.
			listView1.ListViewItemSorter = new ListViewItemComparer(e.Column, this.m_eSortOrder, iType); 
		}
		#endregion

		#region Windows Form Designer generated code
		private System.Windows.Forms.ListView listView1;
		private System.Windows.Forms.ColumnHeader columnHeader1;
		private System.Windows.Forms.ColumnHeader columnHeader2;
		private System.Windows.Forms.ColumnHeader columnHeader3;
		private System.Windows.Forms.ColumnHeader columnHeader4;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PerformanceListViewerControl));
			this.listView1 = new System.Windows.Forms.ListView();
			this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
			this.SuspendLayout();
			// 
			// listView1
			// 
			this.listView1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3,
            this.columnHeader4});
			resources.ApplyResources(this.listView1, "listView1");
			this.listView1.FullRowSelect = true;
			this.listView1.MultiSelect = false;
			this.listView1.Name = "listView1";
			this.listView1.UseCompatibleStateImageBehavior = false;
			this.listView1.View = System.Windows.Forms.View.Details;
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
			// PerformanceListViewerControl
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.listView1);
			this.Name = "PerformanceListViewerControl";
			this.ResumeLayout(false);

		}
		#endregion

	}
}
