/*
 * Lists the purchased parts for one line item in twelve columns, filtered by a work-order combo
 * and an assembly combo that each start with an "All" entry. Initialize stores the data-access
 * object and the starting IDs, then fills the work-order combo, the assembly combo and finally the
 * list. bLoading blocks the combo handlers while this happens. gWorkOrderID holds the chosen work
 * order as text, and UseFENMEROSchema decides whether combo items carry int or GUID IDs. LoadParts
 * turns each PurchasePartView into a row, and header clicks re-sort the rows through
 * ListViewItemComparer.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;

namespace ZALDETIA.SchedulerNET
{
	public class WorkOrderPurchasePartsControl : System.Windows.Forms.UserControl
	{
		#region POStatus enum
		/// <summary>
		/// Integer codes stored in PurchasePartView.Status. LoadParts shows each code by its name,
		/// except Received, which it shows as "Closed".
		/// </summary>
		private enum POStatus : int
		{
			None = 0,
			Ordered = 1,
			Received = 2,
			Cancelled = 3,
			PartiallyReceived = 4
		}
		#endregion

		#region Member Variables
		private int m_iColumn;
		private SortOrder m_eSortOrder;
		/// <summary>
		/// Entries are indexed by display position, not by header field name. For example,
		/// columnHeader7 sits at index 1 (int) and columnHeader12 at index 4. Cost at index 9 is a
		/// double, and indexes 5, 6, 10 and 11 are dates. The twelve entries must follow the column
		/// order set in InitializeComponent.
		/// </summary>
		private Type[] m_oTypes;
		private WindowAssemblyDataList m_oWindowAssemblyDataList;
		private string sSchedulerConnection;
		private string sCenterpointConnection;
		private WorkOrderEditDataAccess oDA;
		/// <summary>
		/// Set while Initialize runs, so the SelectedIndexChanged handlers do not call LoadParts
		/// midway.
		/// </summary>
		private bool bLoading;
		private string gLineItemID;
		/// <summary>
		/// Holds an int or GUID ID as text. "0" or the empty GUID string means the whole line item.
		/// </summary>
		private string gWorkOrderID;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.ComboBox comboAssembly;
		private System.Windows.Forms.ComboBox comboWorkOrder;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.ListView listView1;
		private System.Windows.Forms.ColumnHeader columnHeader1;
		private System.Windows.Forms.ColumnHeader columnHeader2;
		private System.Windows.Forms.ColumnHeader columnHeader3;
		private System.Windows.Forms.ColumnHeader columnHeader4;
		private System.Windows.Forms.ColumnHeader columnHeader5;
		private System.Windows.Forms.ColumnHeader columnHeader6;
		private System.Windows.Forms.ColumnHeader columnHeader7;
		private System.Windows.Forms.ColumnHeader columnHeader8;
		private System.Windows.Forms.ColumnHeader columnHeader9;
		private System.Windows.Forms.ColumnHeader columnHeader10;
		private System.Windows.Forms.ColumnHeader columnHeader11;
		private System.Windows.Forms.ColumnHeader columnHeader12;
		private System.ComponentModel.Container components;
		#endregion

		#region Initialization
		public WorkOrderPurchasePartsControl()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

			m_iColumn = 0;
			m_eSortOrder = SortOrder.Ascending;
			m_oTypes = new Type[12];
			m_oTypes[0] = typeof(string);
			m_oTypes[1] = typeof(int);
			m_oTypes[2] = typeof(string);
			m_oTypes[3] = typeof(string);
			m_oTypes[4] = typeof(string);
			m_oTypes[5] = typeof(DateTime);
			m_oTypes[6] = typeof(DateTime);
			m_oTypes[7] = typeof(string);
			m_oTypes[8] = typeof(string);
			m_oTypes[9] = typeof(double);
			m_oTypes[10] = typeof(DateTime);
			m_oTypes[11] = typeof(DateTime);

			this.listView1.ColumnClick += new ColumnClickEventHandler(this.listView1_ColumnClick);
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

		#region Initialization Method
		/// <summary>
		/// Must run before any loader or handler, since they read oDA. LoadAssemblies must run
		/// before LoadParts, which casts comboAssembly.SelectedItem.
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
			this.LoadWorkOrders();
			this.LoadAssemblies();
			this.LoadParts();
			this.bLoading = false;
		}
		#endregion

		#region Control Methods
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
			this.columnHeader7 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader12 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader5 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader6 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader8 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader9 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader11 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader10 = new System.Windows.Forms.ColumnHeader();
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
			this.panel1.Location = new System.Drawing.Point(0, 0);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(672, 64);
			this.panel1.TabIndex = 0;
			// 
			// comboAssembly
			// 
			this.comboAssembly.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboAssembly.Location = new System.Drawing.Point(88, 32);
			this.comboAssembly.Name = "comboAssembly";
			this.comboAssembly.Size = new System.Drawing.Size(256, 21);
			this.comboAssembly.TabIndex = 7;
			this.comboAssembly.SelectedIndexChanged += new System.EventHandler(this.comboAssembly_SelectedIndexChanged);
			// 
			// comboWorkOrder
			// 
			this.comboWorkOrder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboWorkOrder.Location = new System.Drawing.Point(88, 8);
			this.comboWorkOrder.Name = "comboWorkOrder";
			this.comboWorkOrder.Size = new System.Drawing.Size(256, 21);
			this.comboWorkOrder.TabIndex = 6;
			this.comboWorkOrder.SelectedIndexChanged += new System.EventHandler(this.comboWorkOrder_SelectedIndexChanged);
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(8, 32);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(72, 16);
			this.label2.TabIndex = 5;
			this.label2.Text = "Assembly :";
			this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(8, 8);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(72, 16);
			this.label1.TabIndex = 4;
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
			this.panel2.Size = new System.Drawing.Size(672, 216);
			this.panel2.TabIndex = 1;
			// 
			// listView1
			// 
			this.listView1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																						this.columnHeader1,
																						this.columnHeader7,
																						this.columnHeader2,
																						this.columnHeader3,
																						this.columnHeader12,
																						this.columnHeader4,
																						this.columnHeader5,
																						this.columnHeader6,
																						this.columnHeader8,
																						this.columnHeader9,
																						this.columnHeader11,
																						this.columnHeader10});
			this.listView1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.listView1.FullRowSelect = true;
			this.listView1.Location = new System.Drawing.Point(0, 0);
			this.listView1.MultiSelect = false;
			this.listView1.Name = "listView1";
			this.listView1.Size = new System.Drawing.Size(672, 216);
			this.listView1.TabIndex = 0;
			this.listView1.UseCompatibleStateImageBehavior = false;
			this.listView1.View = System.Windows.Forms.View.Details;
			// 
			// columnHeader1
			// 
			this.columnHeader1.Text = "Part Code";
			this.columnHeader1.Width = 100;
			// 
			// columnHeader7
			// 
			this.columnHeader7.Text = "Part Sequence #";
			this.columnHeader7.Width = 103;
			// 
			// columnHeader2
			// 
			this.columnHeader2.Text = "Assembly Name";
			this.columnHeader2.Width = 90;
			// 
			// columnHeader3
			// 
			this.columnHeader3.Text = "PO Status";
			this.columnHeader3.Width = 68;
			// 
			// columnHeader12
			// 
			this.columnHeader12.Text = "PO #";
			this.columnHeader12.Width = 70;
			// 
			// columnHeader4
			// 
			this.columnHeader4.Text = "Purchase Date";
			this.columnHeader4.Width = 90;
			// 
			// columnHeader5
			// 
			this.columnHeader5.Text = "Expected Date";
			this.columnHeader5.Width = 90;
			// 
			// columnHeader6
			// 
			this.columnHeader6.Text = "Description";
			this.columnHeader6.Width = 140;
			// 
			// columnHeader8
			// 
			this.columnHeader8.Text = "Comment";
			// 
			// columnHeader9
			// 
			this.columnHeader9.Text = "Cost";
			// 
			// columnHeader11
			// 
			this.columnHeader11.Text = "Actual Received Date";
			this.columnHeader11.Width = 90;
			// 
			// columnHeader10
			// 
			this.columnHeader10.Text = "Last Received Date";
			this.columnHeader10.Width = 90;
			// 
			// WorkOrderPurchasePartsControl
			// 
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.panel2,
																		  this.panel1});
			this.Name = "WorkOrderPurchasePartsControl";
			this.Size = new System.Drawing.Size(672, 280);
			this.panel1.ResumeLayout(false);
			this.panel2.ResumeLayout(false);
			this.ResumeLayout(false);

		}

		/// <summary>
		/// A click on a new column sorts it ascending, and a repeat click on the same column flips
		/// the order. m_iColumn and m_eSortOrder survive a reload. So after LoadParts drops the
		/// sorter, one click on the column sorted before flips from its last order instead of
		/// starting ascending.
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
		#endregion

		#region Load Methods
		/// <summary>
		/// Chooses one of four queries: either the chosen work order or the whole line item, each
		/// for all assemblies or for one. For example, with GUID IDs, an empty-GUID gWorkOrderID
		/// and assembly "All" call GetPurchasePartsForLineItem(gLineItemID).
		/// </summary>
		private void LoadParts()
		{
			this.listView1.BeginUpdate();
			// Dropping the sorter adds rows in the order the query returns them, not re-sorted as
			// they are added.
			this.listView1.ListViewItemSorter = null;
			listView1.Items.Clear();

			PurchasePartViewList oParts;

			if(oDA.SchedulerConfiguration.UseFENMEROSchema)
			{
				NameInt oAssembly = (NameInt)this.comboAssembly.SelectedItem;

				if(gWorkOrderID != "0")
				{
					//All Assemblies
					if(oAssembly.ID == 0)
					{
						oParts = oDA.GetPurchasePartsForWorkOrder(gWorkOrderID);
					}
					//Specific Assembly
					else
					{
						oParts = oDA.GetPurchasePartsForWorkOrder(gWorkOrderID, oAssembly.ID.ToString());
					}
				}
				else
				{
					if(oAssembly.ID != 0)
					{
						oParts = oDA.GetPurchasePartsForLineItem(gLineItemID,
							oAssembly.ID.ToString());
					}
					else
					{
						oParts = oDA.GetPurchasePartsForLineItem(gLineItemID);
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
						oParts = oDA.GetPurchasePartsForWorkOrder(gWorkOrderID);
					}
					//Specific Assembly
					else
					{
						oParts = oDA.GetPurchasePartsForWorkOrder(gWorkOrderID, oAssembly.ID.ToString());
					}
				}
				else
				{
					if(oAssembly.ID != Guid.Empty)
					{
						oParts = oDA.GetPurchasePartsForLineItem(gLineItemID,
							oAssembly.ID.ToString());
					}
					else
					{
						oParts = oDA.GetPurchasePartsForLineItem(gLineItemID);
					}

				}
			}

			foreach(PurchasePartView oPart in oParts)
			{
				ListViewItem oItem = new ListViewItem();
				oItem.Text = oPart.PartNumber;
				oItem.SubItems.Add(oPart.PartSequence.ToString());
				oItem.SubItems.Add(oPart.Assembly);
				// For example, code 4 shows as "PartiallyReceived", and a code outside the enum
				// shows as its number.
				if(oPart.Status != (int)POStatus.Received)
					oItem.SubItems.Add(((POStatus)oPart.Status).ToString());
				else
					oItem.SubItems.Add("Closed");
				oItem.SubItems.Add(oPart.PONum);
				// DateTime.MinValue marks a missing date and becomes an empty cell. Real dates use
				// the current culture's short date format. The same rule applies to the other
				// three date columns.
				if(oPart.PurchaseDate != DateTime.MinValue)
					oItem.SubItems.Add(oPart.PurchaseDate.ToShortDateString());
				else
					oItem.SubItems.Add("");

				if(oPart.ExpectedDate != DateTime.MinValue)
					oItem.SubItems.Add(oPart.ExpectedDate.ToShortDateString());
				else
					oItem.SubItems.Add("");

				oItem.SubItems.Add(oPart.Description);
				oItem.SubItems.Add(oPart.Comment);
				oItem.SubItems.Add(oPart.Cost.ToString());
				if(oPart.ActualReceivedDate != DateTime.MinValue)
					oItem.SubItems.Add(oPart.ActualReceivedDate.ToShortDateString());
				else
					oItem.SubItems.Add("");

				if(oPart.LastReceivedDate != DateTime.MinValue)
					oItem.SubItems.Add(oPart.LastReceivedDate.ToShortDateString());
				else
					oItem.SubItems.Add("");
				
				
				oItem.Tag = oPart;

				this.listView1.Items.Add(oItem);
			}

			listView1.EndUpdate();
		}

		/// <summary>
		/// Adds "All" (ID 0 or Guid.Empty) and then the line item's work orders, selecting the one
		/// whose ID text exactly equals gWorkOrderID. A GUID only matches in Guid.ToString()'s
		/// lowercase form with hyphens.
		/// </summary>
		private void LoadWorkOrders()
		{
			this.comboWorkOrder.BeginUpdate();
			this.comboWorkOrder.Items.Clear();

			if(oDA.SchedulerConfiguration.UseFENMEROSchema)
			{
				NameIntList oWorkOrders = (NameIntList)oDA.GetAllWorkOrders(this.gLineItemID);

				// Add an "All" option to the Work Orders
				NameInt oWorkOrder = new NameInt();
				oWorkOrder.ID = 0;
				oWorkOrder.Name = "All";
				this.comboWorkOrder.Items.Add(oWorkOrder);

				foreach(NameInt oEntry in oWorkOrders)
				{
					this.comboWorkOrder.Items.Add(oEntry);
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
				// With no match, the combo selects "All" and gWorkOrderID is reset to the schema's
				// sentinel, so LoadParts queries the whole line item.
				this.comboWorkOrder.SelectedIndex = 0;
				this.gWorkOrderID = oDA.SchedulerConfiguration.UseFENMEROSchema ? "0" : Guid.Empty.ToString();
			}

			this.comboWorkOrder.EndUpdate();
		}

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

			// Every reload resets the selection to "All", which discards any earlier assembly
			// choice.
			this.comboAssembly.SelectedIndex = 0;
			this.comboAssembly.EndUpdate();
		}
		#endregion

		#region Private Methods
		/// <summary>
		/// Casts the selected item to NameInt or NameGUID according to the schema flag, stores its
		/// ID as text, and then reloads the parts.
		/// </summary>
		private void comboWorkOrder_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if(!bLoading)
			{
				if(oDA.SchedulerConfiguration.UseFENMEROSchema)
				{
					this.gWorkOrderID = ((NameInt)this.comboWorkOrder.SelectedItem).ID.ToString();
				}
				else
				{
					this.gWorkOrderID = ((NameGUID)this.comboWorkOrder.SelectedItem).ID.ToString();
				}

				this.LoadParts();
			}
		}

		private void comboAssembly_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if(!bLoading)
				this.LoadParts();
		}
		#endregion
	}
}
