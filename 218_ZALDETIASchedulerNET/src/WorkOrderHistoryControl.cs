/*
 * Shows the history entries for one line item in a list, filtered by a work-order combo and an
 * assembly combo that each start with an "All" entry. Initialize stores the data-access object and
 * the starting IDs, then fills the work-order combo, then the assembly combo, and finally the
 * list. That order matters because LoadHistory reads the assembly combo's selected item. The
 * chosen work order is kept as text in gWorkOrderID, and the flag UseFENMEROSchema decides whether
 * every ID is an int or a GUID. Changing either combo reloads the list, and clicking a header
 * re-sorts it.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;

namespace ZALDETIA.SchedulerNET
{
	public class WorkOrderHistoryControl : System.Windows.Forms.UserControl
	{
		#region Member Variables
		/// <summary>
		/// Index of the column sorted last. Together with m_eSortOrder it decides whether the next
		/// header click flips the order or starts ascending.
		/// </summary>
		private int m_iColumn;
		private SortOrder m_eSortOrder;
		/// <summary>
		/// Gives the value type of each column by its index and is handed to the comparer, so Date
		/// (index 0) sorts as DateTime and the rest sort as strings. It needs one entry per column,
		/// six in all.
		/// </summary>
		private Type[] m_oTypes;
		private WindowAssemblyDataList m_oWindowAssemblyDataList;
		private string sSchedulerConnection;
		private string sCenterpointConnection;
		private WorkOrderEditDataAccess oDA;
		/// <summary>
		/// True while Initialize fills the combos, so the SelectedIndexChanged handlers do not
		/// reload the list before the assembly combo is ready.
		/// </summary>
		private bool bLoading;
		private string gLineItemID;
		/// <summary>
		/// Holds an int or GUID ID as text. "0" or the empty GUID string means all work orders of
		/// the line item.
		/// </summary>
		private string gWorkOrderID;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.ListView listView1;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.ComboBox comboWorkOrder;
		private System.Windows.Forms.ComboBox comboAssembly;
		private System.Windows.Forms.ColumnHeader columnHeader1;
		private System.Windows.Forms.ColumnHeader columnHeader2;
		private System.Windows.Forms.ColumnHeader columnHeader3;
		private System.Windows.Forms.ColumnHeader columnHeader4;
		private System.Windows.Forms.ColumnHeader columnHeader5;
		private System.Windows.Forms.ColumnHeader columnHeader6;
		private System.ComponentModel.Container components;
		#endregion

		#region Initialization
		public WorkOrderHistoryControl()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

			m_iColumn = 0;
			m_eSortOrder = SortOrder.Ascending;
			m_oTypes = new Type[6];
			m_oTypes[0] = typeof(DateTime);
			m_oTypes[1] = typeof(string);
			m_oTypes[2] = typeof(string);
			m_oTypes[3] = typeof(string);
			m_oTypes[4] = typeof(string);
			m_oTypes[5] = typeof(string);

			this.listView1.ColumnClick += new ColumnClickEventHandler(this.listView1_ColumnClick);
		}

		/// <summary>
		/// Must run before the control is used, because the loaders and handlers read oDA, which is
		/// only set here.
		/// </summary>
		public void Initialize(BaseDataAccess DataAccess, SchedulerConfiguration config,
			string LineItemID, string WorkOrderID, WindowAssemblyDataList oWindowAssemblyDataList)
		{
			m_oWindowAssemblyDataList = oWindowAssemblyDataList;
			this.bLoading = true;
			this.sSchedulerConnection = DataAccess.CalnovioConnectionString;
			this.sCenterpointConnection = DataAccess.CenterpointConnectionString;
			gLineItemID = LineItemID;
			gWorkOrderID = WorkOrderID;
			this.oDA = new WorkOrderEditDataAccess(DataAccess, config);
			// LoadWorkOrders may reset gWorkOrderID, so it runs first. LoadAssemblies must run
			// before LoadHistory, which casts comboAssembly.SelectedItem.
			this.LoadWorkOrders();
			this.LoadAssemblies();
			this.LoadHistory();
			this.bLoading = false;
		}
		#endregion

		#region Dispose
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

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.panel1 = new System.Windows.Forms.Panel();
			this.comboAssembly = new System.Windows.Forms.ComboBox();
			this.comboWorkOrder = new System.Windows.Forms.ComboBox();
			this.label2 = new System.Windows.Forms.Label();
			this.label1 = new System.Windows.Forms.Label();
			this.panel2 = new System.Windows.Forms.Panel();
			this.listView1 = new System.Windows.Forms.ListView();
			this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader5 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader6 = new System.Windows.Forms.ColumnHeader();
			this.panel1.SuspendLayout();
			this.panel2.SuspendLayout();
			this.SuspendLayout();
			// 
			// panel1
			// 
			this.panel1.Controls.AddRange(new System.Windows.Forms.Control[] {
																				 this.comboAssembly,
																				 this.comboWorkOrder,
																				 this.label2,
																				 this.label1});
			this.panel1.Dock = System.Windows.Forms.DockStyle.Top;
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(600, 64);
			this.panel1.TabIndex = 0;
			// 
			// comboAssembly
			// 
			this.comboAssembly.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboAssembly.Location = new System.Drawing.Point(88, 32);
			this.comboAssembly.Name = "comboAssembly";
			this.comboAssembly.Size = new System.Drawing.Size(256, 21);
			this.comboAssembly.TabIndex = 3;
			this.comboAssembly.SelectedIndexChanged += new System.EventHandler(this.comboAssembly_SelectedIndexChanged);
			// 
			// comboWorkOrder
			// 
			this.comboWorkOrder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboWorkOrder.Location = new System.Drawing.Point(88, 8);
			this.comboWorkOrder.Name = "comboWorkOrder";
			this.comboWorkOrder.Size = new System.Drawing.Size(256, 21);
			this.comboWorkOrder.TabIndex = 2;
			this.comboWorkOrder.SelectedIndexChanged += new System.EventHandler(this.comboWorkOrder_SelectedIndexChanged);
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(8, 32);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(72, 16);
			this.label2.TabIndex = 1;
			this.label2.Text = "Assembly :";
			this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(8, 8);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(72, 16);
			this.label1.TabIndex = 0;
			this.label1.Text = "Work Order :";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// panel2
			// 
			this.panel2.Controls.AddRange(new System.Windows.Forms.Control[] {
																				 this.listView1});
			this.panel2.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panel2.Location = new System.Drawing.Point(0, 64);
			this.panel2.Name = "panel2";
			this.panel2.Size = new System.Drawing.Size(600, 192);
			this.panel2.TabIndex = 1;
			// 
			// listView1
			// 
			this.listView1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																						this.columnHeader1,
																						this.columnHeader2,
																						this.columnHeader3,
																						this.columnHeader4,
																						this.columnHeader5,
																						this.columnHeader6});
			this.listView1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.listView1.FullRowSelect = true;
			this.listView1.MultiSelect = false;
			this.listView1.Name = "listView1";
			this.listView1.Size = new System.Drawing.Size(600, 192);
			this.listView1.TabIndex = 0;
			this.listView1.View = System.Windows.Forms.View.Details;
			// 
			// columnHeader1
			// 
			this.columnHeader1.Text = "Date";
			this.columnHeader1.Width = 83;
			// 
			// columnHeader2
			// 
			this.columnHeader2.Text = "Title";
			this.columnHeader2.Width = 160;
			// 
			// columnHeader3
			// 
			this.columnHeader3.Text = "Message";
			this.columnHeader3.Width = 120;
			// 
			// columnHeader4
			// 
			this.columnHeader4.Text = "Source";
			this.columnHeader4.Width = 90;
			// 
			// columnHeader5
			// 
			this.columnHeader5.Text = "UserName";
			this.columnHeader5.Width = 90;
			// 
			// columnHeader6
			// 
			this.columnHeader6.Text = "Machine";
			this.columnHeader6.Width = 110;
			// 
			// WorkOrderHistoryControl
			// 
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.panel2,
																		  this.panel1});
			this.Name = "WorkOrderHistoryControl";
			this.Size = new System.Drawing.Size(600, 256);
			this.panel1.ResumeLayout(false);
			this.panel2.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		#region LoadControl Methods
		private void LoadWorkOrders()
		{
			this.comboWorkOrder.BeginUpdate();
			this.comboWorkOrder.Items.Clear();

			if(oDA.SchedulerConfiguration.UseFENMEROSchema)
			{
				// The list type returned follows the schema flag, and this cast relies on the two
				// agreeing.
				NameIntList oWorkOrders = (NameIntList)oDA.GetAllWorkOrders(this.gLineItemID);

				// Add an "All" option to the Work Orders
				NameInt oWorkOrder = new NameInt();
				oWorkOrder.ID = 0;
				oWorkOrder.Name = "All";
				this.comboWorkOrder.Items.Add(oWorkOrder);

				foreach(NameInt oEntry in oWorkOrders)
				{
					this.comboWorkOrder.Items.Add(oEntry);
					// Matching uses exact text. Guid.ToString() gives lowercase text with hyphens,
					// so a GUID in gWorkOrderID only matches in that form. If several entries
					// match, the last one stays selected.
					if(oEntry.ID.ToString() == this.gWorkOrderID)
					{
						this.comboWorkOrder.SelectedItem = oEntry;
					}
				}
			}
			else
			{
				NameGUIDList oWorkOrders = (NameGUIDList)oDA.GetAllWorkOrders(this.gLineItemID);

				// Add an "All" option to the Work Orders
				NameGUID oWorkOrder = new NameGUID();
				oWorkOrder.ID = Guid.Empty;
				oWorkOrder.Name = "All";
				this.comboWorkOrder.Items.Add(oWorkOrder);

				foreach(NameGUID oEntry in oWorkOrders)
				{
					this.comboWorkOrder.Items.Add(oEntry);
					if(oEntry.ID.ToString() == this.gWorkOrderID)
					{
						this.comboWorkOrder.SelectedItem = oEntry;
					}
				}
			}


			// This is to ensure that an item gets selected in the list
			if(this.comboWorkOrder.SelectedIndex == -1)
			{
				// With no match, including an empty list, the combo falls back to "All" and
				// gWorkOrderID is reset to the sentinel, so LoadHistory queries the whole line
				// item.
				this.comboWorkOrder.SelectedIndex = 0;
				this.gWorkOrderID = oDA.SchedulerConfiguration.UseFENMEROSchema ? "0" : Guid.Empty.ToString();
			}

			this.comboWorkOrder.EndUpdate();
		}

		/// <summary>
		/// Adds "All" and then the assemblies returned for the line item and window assembly list.
		/// Every reload resets the selection to "All".
		/// </summary>
		private void LoadAssemblies()
		{
			this.comboAssembly.BeginUpdate();
			this.comboAssembly.Items.Clear();

			if(oDA.SchedulerConfiguration.UseFENMEROSchema)
			{
				// Add an "All" option to the Pickable Assemblies
				NameIntList oAssemblies = (NameIntList)oDA.GetAllAssemblies(this.gLineItemID,
																			m_oWindowAssemblyDataList);

				NameInt oAssembly = new NameInt();
				oAssembly.ID = 0;
				oAssembly.Name = "All";
				this.comboAssembly.Items.Add(oAssembly);

				foreach(NameInt oEntry in oAssemblies)
				{
					this.comboAssembly.Items.Add(oEntry);
				}
			}
			else
			{
				// Add an "All" option to the Pickable Assemblies
				NameGUIDList oAssemblies = (NameGUIDList)oDA.GetAllAssemblies(this.gLineItemID,
					m_oWindowAssemblyDataList);

				NameGUID oAssembly = new NameGUID();
				oAssembly.ID = Guid.Empty;
				oAssembly.Name = "All";
				this.comboAssembly.Items.Add(oAssembly);

				foreach(NameGUID oEntry in oAssemblies)
				{
					this.comboAssembly.Items.Add(oEntry);
				}
			}

			this.comboAssembly.SelectedIndex = 0;
			this.comboAssembly.EndUpdate();

		}

		/// <summary>
		/// Chooses one of four queries: either the chosen work order or the whole line item, each
		/// for all assemblies or for one. For example, gWorkOrderID "0" with assembly ID 12 calls
		/// GetHistoryForLineItem(gLineItemID, "12").
		/// </summary>
		private void LoadHistory()
		{
			listView1.BeginUpdate();
			listView1.Items.Clear();

			HistoryEntryList oEntries;
			if(oDA.SchedulerConfiguration.UseFENMEROSchema)
			{
				NameInt oAssembly = (NameInt)this.comboAssembly.SelectedItem;

				if(gWorkOrderID != "0")
				{
					//All Assemblies
					if(oAssembly.ID == 0)
					{
						oEntries = oDA.GetHistoryForWorkOrder(gWorkOrderID);
					}
					//Specific Assembly
					else
					{
						oEntries = oDA.GetHistoryForWorkOrder(gWorkOrderID, oAssembly.ID.ToString());
					}
				}
				else
				{
					if(oAssembly.ID != 0)
					{
						oEntries = oDA.GetHistoryForLineItem(gLineItemID,
							oAssembly.ID.ToString());
					}
					else
					{
						oEntries = oDA.GetHistoryForLineItem(gLineItemID);
					}

				}
			}
			else
			{
				NameGUID oAssembly = (NameGUID)this.comboAssembly.SelectedItem;

				if(gWorkOrderID != Guid.Empty.ToString())
				{
					//All Assemblies
					if(oAssembly.ID == Guid.Empty)
					{
						oEntries = oDA.GetHistoryForWorkOrder(gWorkOrderID);
					}
					//Specific Assembly
					else
					{
						oEntries = oDA.GetHistoryForWorkOrder(gWorkOrderID, oAssembly.ID.ToString());
					}
				}
				else
				{
					if(oAssembly.ID != Guid.Empty)
					{
						oEntries = oDA.GetHistoryForLineItem(gLineItemID,
							oAssembly.ID.ToString());
					}
					else
					{
						oEntries = oDA.GetHistoryForLineItem(gLineItemID);
					}

				}
			}

			foreach(HistoryEntry oEntry in oEntries)
			{
				ListViewItem oItem = new ListViewItem();
				// The date text uses DateTime.ToString() in the current culture. Each row keeps
				// its HistoryEntry in Tag.
				oItem.Text = oEntry.DateEntered.ToString();
				oItem.SubItems.Add(oEntry.Title);
				oItem.SubItems.Add(oEntry.Message);
				oItem.SubItems.Add(oEntry.Source.ToString());
				oItem.SubItems.Add(oEntry.UserName);
				oItem.SubItems.Add(oEntry.MachineName);
				oItem.Tag = oEntry;
				listView1.Items.Add(oItem);
			}
			listView1.EndUpdate();
		}
		#endregion

		/// <summary>
		/// Because m_iColumn starts at 0 with ascending order, the first click on Date sorts it
		/// descending. Assigning ListViewItemSorter makes the ListView re-sort at once.
		/// </summary>
		private void listView1_ColumnClick(object sender, ColumnClickEventArgs e)
		{
			Type oType = m_oTypes[e.Column];
			if(e.Column != m_iColumn)
			{
				//if it is not the same column, then reset sort to ascending
				m_iColumn = e.Column;
				m_eSortOrder = SortOrder.Ascending;
			} 
			else 
			{
				//if it is the same column then reverse the sort order
				if(m_eSortOrder == SortOrder.Ascending)
					m_eSortOrder = SortOrder.Descending;
				else
					m_eSortOrder = SortOrder.Ascending;
			}

			this.listView1.ListViewItemSorter = new ListViewItemComparer(e.Column, 
				m_eSortOrder, oType);
		}

		/// <summary>
		/// Casts the selected item to NameInt or NameGUID according to the schema flag, stores its
		/// ID as text, and then reloads the list.
		/// </summary>
		private void comboWorkOrder_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if(!bLoading)
			{
				if(oDA.SchedulerConfiguration.UseFENMEROSchema)
				{
					gWorkOrderID = ((NameInt)this.comboWorkOrder.SelectedItem).ID.ToString();
				}
				else
				{
					gWorkOrderID = ((NameGUID)this.comboWorkOrder.SelectedItem).ID.ToString();
				}
				this.LoadHistory();
			}
		}

		private void comboAssembly_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if(!bLoading)
				this.LoadHistory();
		}
	}
}
