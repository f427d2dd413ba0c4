/*
 * Browses and edits SG tables in either the local or the remote database, chosen at construction.
 * Picking a display name in cbTables makes LoadTable map it to a table name, fetch the DataTable
 * and its first adapter, wrap it in a DataView with edit limits, and fill the list view with
 * columns and thumbnails. Edit swaps the list panel for a grid bound to that view; Submit writes
 * through the adapter and reloads, while Cancel rejects pending edits. The form also acts as an
 * application-wide message filter that asks for confirmation before a Delete key press goes
 * through after a grid row header was clicked.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using System.Data.SqlClient;
using SortOrder = System.Windows.Forms.SortOrder;
using System.Data.OleDb;
using System.IO;

using WeltaRia;
using ZALDETIA.CommonLibrary;
using DorroTo.RenderControl;
using ZALRAZOResources = WeltaRia.DEC.DECResources;
using Message = System.Windows.Forms.Message;
namespace WeltaRia.DEC
{
	public class SGDatabase : System.Windows.Forms.Form, IMessageFilter
	{
		/// <summary>
		/// Windows message number for a key press, compared in PreFilterMessage.
		/// </summary>
		private const int 		WM_KEYDOWN = 0x100;			// from WinUser.h		 

		private DataTable 			oDataTable;
		private string				sSelectedName;
		private string				sDataTableName;
		private DataView			oDataView;
		/// <summary>
		/// Replaced on every LoadTable and used by SaveChanges to write the table back.
		/// </summary>
		private System.Data.Common.DbDataAdapter	myDbDataAdapter;
		/// <summary>
		/// Set true only by a row-header click in the grid; PreFilterMessage asks for confirmation
		/// only while it is true.
		/// </summary>
		private bool				bRowHeaderClicked = false;
		private bool				m_bAllowLocalChanges;
		private bool				m_bUseLocalDatabase;

		private ListViewItemComparer m_lvwColumnSorter;

		private System.Windows.Forms.ListView listView1;
		private System.Windows.Forms.Button btnClose;
		private System.Windows.Forms.ComboBox cbTables;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		#region windows code
		private System.Windows.Forms.Button btnEdit;
		private System.Windows.Forms.ImageList imageList1;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Button btnSubmit;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.DataGrid dataGrid1;
		private System.Windows.Forms.Panel panel3;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Panel panel4;
		private System.Windows.Forms.Panel panel5;

		#endregion

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				Application.RemoveMessageFilter(this);
				DisposeDbDataAdapter();
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		private void DisposeDbDataAdapter()
		{
			if (myDbDataAdapter != null)
			{
				// In local mode the connection is left open and only the command is disposed; the
				// command and connection are captured first because the adapter is released before
				// them.
				System.Data.Common.DbConnection connection = ( m_bUseLocalDatabase ) ? null : myDbDataAdapter.SelectCommand ?.Connection;
				System.Data.Common.DbCommand command = myDbDataAdapter.SelectCommand;

				myDbDataAdapter.Dispose();
				myDbDataAdapter = null;
				command ?.Dispose();
				connection?.Dispose();
			}
		}

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SGDatabase));
			this.listView1 = new System.Windows.Forms.ListView();
			this.cbTables = new System.Windows.Forms.ComboBox();
			this.btnEdit = new System.Windows.Forms.Button();
			this.btnClose = new System.Windows.Forms.Button();
			this.imageList1 = new System.Windows.Forms.ImageList(this.components);
			this.label1 = new System.Windows.Forms.Label();
			this.btnSubmit = new System.Windows.Forms.Button();
			this.panel1 = new System.Windows.Forms.Panel();
			this.panel3 = new System.Windows.Forms.Panel();
			this.panel4 = new System.Windows.Forms.Panel();
			this.panel2 = new System.Windows.Forms.Panel();
			this.btnCancel = new System.Windows.Forms.Button();
			this.panel5 = new System.Windows.Forms.Panel();
			this.dataGrid1 = new System.Windows.Forms.DataGrid();
			this.panel1.SuspendLayout();
			this.panel3.SuspendLayout();
			this.panel4.SuspendLayout();
			this.panel2.SuspendLayout();
			this.panel5.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.dataGrid1)).BeginInit();
			this.SuspendLayout();
			// 
			// listView1
			// 
			resources.ApplyResources(this.listView1, "listView1");
			this.listView1.FullRowSelect = true;
			this.listView1.GridLines = true;
			this.listView1.MultiSelect = false;
			this.listView1.Name = "listView1";
			this.listView1.UseCompatibleStateImageBehavior = false;
			this.listView1.View = System.Windows.Forms.View.Details;
			this.listView1.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.listView1_ColumnClick);
			// 
			// cbTables
			// 
			this.cbTables.Items.AddRange(new object[] {
            resources.GetString("cbTables.Items"),
            resources.GetString("cbTables.Items1"),
            resources.GetString("cbTables.Items2"),
            resources.GetString("cbTables.Items3"),
            resources.GetString("cbTables.Items4"),
            resources.GetString("cbTables.Items5"),
            resources.GetString("cbTables.Items6"),
            resources.GetString("cbTables.Items7"),
            resources.GetString("cbTables.Items8"),
            resources.GetString("cbTables.Items9"),
            resources.GetString("cbTables.Items10"),
            resources.GetString("cbTables.Items11")});
			resources.ApplyResources(this.cbTables, "cbTables");
			this.cbTables.Name = "cbTables";
			this.cbTables.Sorted = true;
			this.cbTables.SelectionChangeCommitted += new System.EventHandler(this.cbTables_SelectionChangeCommitted);
			// 
			// btnEdit
			// 
			resources.ApplyResources(this.btnEdit, "btnEdit");
			this.btnEdit.Name = "btnEdit";
			this.btnEdit.Click += new System.EventHandler(this.btnEdit_Click);
			// 
			// btnClose
			// 
			resources.ApplyResources(this.btnClose, "btnClose");
			this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnClose.Name = "btnClose";
			// 
			// imageList1
			// 
			this.imageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit;
			resources.ApplyResources(this.imageList1, "imageList1");
			this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// btnSubmit
			// 
			resources.ApplyResources(this.btnSubmit, "btnSubmit");
			this.btnSubmit.Name = "btnSubmit";
			this.btnSubmit.Click += new System.EventHandler(this.btnSubmit_Click);
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.panel3);
			this.panel1.Controls.Add(this.panel2);
			resources.ApplyResources(this.panel1, "panel1");
			this.panel1.Name = "panel1";
			// 
			// panel3
			// 
			this.panel3.Controls.Add(this.cbTables);
			this.panel3.Controls.Add(this.btnEdit);
			this.panel3.Controls.Add(this.btnClose);
			this.panel3.Controls.Add(this.panel4);
			resources.ApplyResources(this.panel3, "panel3");
			this.panel3.Name = "panel3";
			// 
			// panel4
			// 
			this.panel4.Controls.Add(this.listView1);
			resources.ApplyResources(this.panel4, "panel4");
			this.panel4.Name = "panel4";
			// 
			// panel2
			// 
			this.panel2.Controls.Add(this.btnCancel);
			this.panel2.Controls.Add(this.btnSubmit);
			this.panel2.Controls.Add(this.panel5);
			resources.ApplyResources(this.panel2, "panel2");
			this.panel2.Name = "panel2";
			// 
			// btnCancel
			// 
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// panel5
			// 
			this.panel5.Controls.Add(this.dataGrid1);
			this.panel5.Controls.Add(this.label1);
			resources.ApplyResources(this.panel5, "panel5");
			this.panel5.Name = "panel5";
			// 
			// dataGrid1
			// 
			this.dataGrid1.BackgroundColor = System.Drawing.Color.WhiteSmoke;
			this.dataGrid1.DataMember = "";
			resources.ApplyResources(this.dataGrid1, "dataGrid1");
			this.dataGrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText;
			this.dataGrid1.Name = "dataGrid1";
			this.dataGrid1.MouseDown += new System.Windows.Forms.MouseEventHandler(this.dataGrid1_MouseDown);
			// 
			// SGDatabase
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.panel1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
			this.Name = "SGDatabase";
			this.Load += new System.EventHandler(this.SGDatabase_Load);
			this.panel1.ResumeLayout(false);
			this.panel3.ResumeLayout(false);
			this.panel4.ResumeLayout(false);
			this.panel2.ResumeLayout(false);
			this.panel5.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.dataGrid1)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		public SGDatabase() : this(false)
		{
		}

		public SGDatabase(bool UseLocalDatabase)
		{
			InitializeComponent();
			m_bUseLocalDatabase = UseLocalDatabase;
			m_bAllowLocalChanges = SGHelper.oAppConfig.AllowLocalChanges;
			// If the needed data access object is missing, the table list is emptied so no table
			// can be picked.
			if ((SGHelper.oLocalDA == null && m_bUseLocalDatabase) || (SGHelper.oSaveDA == null && !m_bUseLocalDatabase))
			{
				cbTables.Items.Clear();
				cbTables.Text = "Database not available.";
			}
			panel2.Visible = false;
			// Both panels fill the form; Toogle keeps exactly one of them visible.
			panel2.Dock = System.Windows.Forms.DockStyle.Fill;
			panel3.Dock = System.Windows.Forms.DockStyle.Fill;

			if (m_bUseLocalDatabase)
			{
				this.Text = "SG Database Local";
			}
			else
			{
				this.Text = "SG Database Remote";
			}

			if (m_bUseLocalDatabase)
			{
				// A schema version below 26, for example 25, drops the Groove Type and Metal
				// Material entries; Remove does nothing if an entry is not there.
				if (SGHelper.oLocalDA != null && (int)SGHelper.oLocalDA.CurrentSchemaVersion < 26)
				{
					cbTables.Items.Remove("Groove Type");
					cbTables.Items.Remove("Metal Material");
				}
			}
			else
			{
				if (SGHelper.oSaveDA != null && (int)SGHelper.oSaveDA.CurrentSchemaVersion < 26)
				{
					cbTables.Items.Remove("Groove Type");
					cbTables.Items.Remove("Metal Material");
				}
			}
		}

		private void SGDatabase_Load(object sender, System.EventArgs e)
		{
			bRowHeaderClicked = false;
			// The Delete-key filter applies to the whole application from load until the form is
			// disposed.
			Application.AddMessageFilter(this);
			// Edit stays disabled until a table has been loaded.
			btnEdit.Enabled = false;

		}

		private string GetTableName(string sSelected)
		{
			// Names that already start with SG pass through unchanged, so SaveChanges can reload
			// using the real table name.
			if (sSelected.StartsWith("SG"))
				return sSelected;

			switch (sSelected)
			{
				case "Backer":	return "SG_Backer";
				case "Channel":	return "SG_Box";
				case "Caming":	return "SG_Caming";
				case "Caming Material Filtering":	return "SG_BoxToCaming";
				case "Groove Type":	return "SG_GrooveTypes";
				case "Metal Material":	return "SG_MetalMaterials";
				case "Components": return "SG_Clusters";
				case "Component Types": return "SG_ClusterTypes";
				case "Settings": return "SG_Dimension";
				case "StainedGlass":  return "SG_Glass";
				case "Spacer":	return "SG_Spacer";
				case "Glass Bevel Width": return "SG_BevelWidth";
				// Any unknown display name maps to an empty table name.
				default: return "";
			}
		}

		private void cbTables_SelectionChangeCommitted(object o, System.EventArgs e)
		{
			string sSelected = (string)cbTables.SelectedItem;
			LoadTable(sSelected);
			btnEdit.Enabled = true;
		}

		private void LoadTable(string TableName)
		{
			sSelectedName = TableName;
			sDataTableName = GetTableName(TableName);
			// The previous table's adapter is released before a new one is fetched.
			DisposeDbDataAdapter();
			ArrayList alAdapters;
			if (m_bUseLocalDatabase)
			{
				oDataTable = SGHelper.oLocalDA.GetDataTable(sDataTableName, out alAdapters);
				this.Text = "SG Database Local";
			}
			else
			{
				oDataTable = SGHelper.oSaveDA.GetDataTable(sDataTableName, out alAdapters, false);
				this.Text = "SG Database Remote";
			}
			// Only the first adapter returned is kept and used for updates.
			myDbDataAdapter = (System.Data.Common.DbDataAdapter)alAdapters[0];
			RefreshDataView();
			LoadListView();
		}

		private void RefreshDataView()
		{
			oDataView = new DataView(oDataTable);
			// The Dimension table still allows edits to existing rows but no adding or deleting.
			if (IsDimensionTable())
			{
				oDataView.AllowNew = false;
				oDataView.AllowDelete = false;
			}

			// Without AllowLocalChanges the local database is read-only; remote tables are
			// unaffected by this setting.
			if (! m_bAllowLocalChanges && m_bUseLocalDatabase)
			{
				oDataView.AllowNew = false;
				oDataView.AllowEdit = false;
				oDataView.AllowDelete = false;
			}
		}

		private bool IsDimensionTable()
		{
			if (oDataTable.TableName.Equals("SG_Dimension"))
				return true;
			else
				return false;
		}

		/// <summary>
		/// Each panel is flipped on its own; since they start opposite, panel2 hidden and panel3
		/// shown, they stay opposite.
		/// </summary>
		private void Toogle()
		{
			if (panel2.Visible)
			{
				panel2.Visible = false;
			}
			else
			{
				panel2.Visible = true;
			}

			if (panel3.Visible)
			{
				panel3.Visible = false;
			}
			else
			{
				panel3.Visible = true;
			}
		}

		private void LoadListView()
		{
			// The size starts at 1x1 and grows to 40x40 only when the first row image is decoded.
			imageList1.ImageSize = new System.Drawing.Size(1,1);
			listView1.Clear();

			m_lvwColumnSorter = new ListViewItemComparer();
			listView1.ListViewItemSorter = m_lvwColumnSorter;

			foreach (DataColumn column in oDataTable.Columns)
			{
				ColumnHeader columnHeader = new ColumnHeader();
				columnHeader.Text = column.ColumnName;
				columnHeader.Tag = column.DataType;
				// Columns whose names contain Image or DXF get no list column, although their data
				// is still read for thumbnails.
				if ((column.ColumnName.IndexOf("Image") < 0) && (column.ColumnName.IndexOf("DXF") < 0))
				{
					listView1.Columns.Add(columnHeader);
				}
			}
			foreach (DataRow row in oDataTable.Rows)
			{
				// Rows of glass tables take their thumbnail from GlassImage; all other rows use
				// DXFImage.
				string sImage = "DXFImage";
				if (sDataTableName.IndexOf("Glass") >=0)
					sImage = "GlassImage";

				bool bHaveImage = false;
				// A missing column, DBNull, bad zip data or an unreadable bitmap all end up here,
				// and the row is simply shown without an image.
				try
				{
					Byte[] b = Zip.UnZipDataByte((Byte[])(row[sImage]));
					System.IO.MemoryStream memory_stream = new System.IO.MemoryStream(b, true);
					memory_stream.Write(b, 0, (Int32)b.Length);
					memory_stream.Position = 0;
					Bitmap bitm = new Bitmap(memory_stream);
					
					if (listView1.SmallImageList == null)
					{
						listView1.SmallImageList = imageList1;
					}
					if (imageList1.ImageSize.Width < 32)
					{							
						imageList1.ImageSize = new System.Drawing.Size(40,40);
					}
					imageList1.Images.Add(bitm);

					bHaveImage = true;
				}
				catch
				{
				}

				string[] arr = new string[listView1.Columns.Count];
				for (int i = 0; i < listView1.Columns.Count; i ++)
				{
					// Cells are looked up by header text, which is the column name.
					arr[i] = row[listView1.Columns[i].Text].ToString();
				}
				ListViewItem lvi = new ListViewItem(arr);
				if (bHaveImage)
				{
					// The thumbnail just added is the last image in the list, so its index is
					// Count - 1.
					lvi = new ListViewItem(arr, imageList1.Images.Count - 1);
				}
				listView1.Items.Add(lvi);
			}

			if (imageList1.Images.Empty)
			{
				listView1.Columns[0].Width += imageList1.ImageSize.Width; 
			}
			foreach (ColumnHeader columnHeader in listView1.Columns)
			{
				// A width of -2 makes the list view auto-size each column.
				columnHeader.Width = -2;
			}
		}


		private void btnEdit_Click(object sender, System.EventArgs e)
		{
			// The grid edits the view, so the AllowNew, AllowEdit and AllowDelete limits set in
			// RefreshDataView apply.
			dataGrid1.SetDataBinding(oDataView, "");
			label1.Text = sSelectedName + " Table";
			Toogle();
		}

		private void btnSubmit_Click(object sender, System.EventArgs e)
		{
			SaveChanges();
			Toogle();
		}

		private void SaveChanges()
		{
			try
			{
				myDbDataAdapter.Update(oDataTable);
				// Reloading with the SG table name refreshes rows and keys after the update;
				// errors only show a message, and btnSubmit then switches panels back either way.
				LoadTable(sDataTableName);
			}
			catch (Exception ex)
			{
				MessageBox.Show(this, ex.Message);
			}
		}

		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			// Rejects every pending edit in the table, then rebuilds the view so its limits are
			// set again.
			oDataTable.RejectChanges();
			RefreshDataView();
			Toogle();
		}

		private void dataGrid1_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			DataGrid.HitTestInfo hti = ((DataGrid)sender).HitTest(e.X, e.Y);
			// Clicks on rows at or past the view's count, such as the new-row line, are ignored.
			if(hti.Row >= oDataView.Count)
				return;

			bRowHeaderClicked = false;
			switch(hti.Type)
			{
				case DataGrid.HitTestType.Cell:
		
					try
					{
						string sTableName = oDataView.Table.TableName;

						// Only the SG_Glass GlassImage cell and the SG_Clusters DXF cell open a
						// file picker; every other cell returns here.
						if(sTableName.Equals("SG_Glass") == false && sTableName.Equals("SG_Clusters") == false)
							return;

						bRowHeaderClicked = false;
						DataColumn dc = oDataTable.Columns[hti.Column];

						if(sTableName.Equals("SG_Glass") != true || dc.ColumnName.Equals("GlassImage") != true)
						{
							if(sTableName.Equals("SG_Clusters") != true || dc.ColumnName.Equals("DXF") != true)
								return;
						}
	
						if(dc.DataType.ToString().EndsWith("Byte[]") == true)
						{
							OpenFileDialog dlg = new OpenFileDialog();
							dlg.CheckFileExists = false;
							dlg.InitialDirectory = @"C:\";
							if (dc.ColumnName.Equals("Image"))
							{
								dlg.Filter = "Images (*.bmp;*.jpg;*.gif)|*.bmp;*.jpg;*.gif|All files (*.*)|*.*" ;
							}
							else if (dc.ColumnName.Equals("DXF"))
							{
								dlg.Filter = "DXF Files (*.dxf)|*.dxf" ;
							}
							else
							{
								dlg.Filter = "All Files (*.*)|*.*" ;
							}
							
							dlg.FilterIndex = 0;
							dlg.RestoreDirectory = true;

							if(dlg.ShowDialog() == DialogResult.OK)
							{
								FileInfo fi = new FileInfo(dlg.FileName);
								if(fi.Exists == true)
								{
									FileStream fs = fi.OpenRead();
									byte[] b = new byte[fs.Length];
									fs.Read(b, 0, b.Length);
									fs.Close();
									// The file bytes are stored zipped; for clusters a 60x60
									// bitmap is rendered from the DXF and stored zipped in
									// DXFImage, which LoadListView later decodes as the thumbnail.
									oDataView[hti.Row].Row[hti.Column] = Zip.ZipData(b);

									if(sTableName.Equals("SG_Clusters") == true)
									{
										Image image = new Bitmap(60, 60);
										RenderDrawing rd=new RenderDrawing();
										rd.PrimeContainers = SGHelper.GetPCfromDXF(b);
										rd.DrawOnMe(Graphics.FromImage(image), image.Width, image.Height, true, true);

										System.IO.MemoryStream ms = new System.IO.MemoryStream();
										image.Save(ms, System.Drawing.Imaging.ImageFormat.Bmp);
										oDataView[hti.Row].Row["DXFImage"] = Zip.ZipData(ms.ToArray());
									}
								}
								else
								{
									ZALDETIABox.Show(ZALRAZOResources.Strings.CannotFindFile + dlg.FileName, ZALRAZOResources.Strings.Error);
								}
							}
						}
					}
					catch (Exception ex)
					{
						// In debug mode the full exception text, including the stack trace, is
						// shown.
						if ((SGHelper.oDA != null) && (SGHelper.oDA.DebugMode))
						{
							MessageBox.Show(ex.ToString());
						}
						else
						{
							MessageBox.Show(ex.Message);
						}
					}
					break;

				case DataGrid.HitTestType.RowHeader:
					bRowHeaderClicked = true;
					break;

				case DataGrid.HitTestType.None:
				case DataGrid.HitTestType.ColumnHeader:
				case DataGrid.HitTestType.Caption:
					break;
			}
		}
		
		private void dataTable_DataColumnChanged(object sender, DataColumnChangeEventArgs e)
		{
			if (IsDimensionTable() && e.Column.ColumnName.Equals("Dimension"))
			{
				MessageBox.Show(ZALRAZOResources.Strings.DimensionNameCannotBeModified);
				e.Row.RejectChanges();
			}
		}

		public bool PreFilterMessage(ref Message m)
		{
			// The low 16 bits of WParam hold the virtual key code.
			Keys nKeyCode = (Keys) ((int)m.WParam&0xffff);
			if ((m.Msg == WM_KEYDOWN)						// Keydown
				&& (nKeyCode == Keys.Delete)				// Delete key
				&& (bRowHeaderClicked == true))				// RowHeader clicked
			{
				// Returning true swallows the key press so the grid never deletes the row;
				// answering Yes lets the key through to the grid.
				if (!SGHelper.YesNoDialog("Click Yes to permanently delete this row.", "Confirm row deletion"))
				{
					return true;
				}
			}
			return false;	// Do not prevent messages
		}

		private void listView1_ColumnClick(object sender, System.Windows.Forms.ColumnClickEventArgs e)
		{
			// Clicking the sorted column again reverses the order; another column starts ascending
			// and sorts by the column type stored in its Tag by LoadListView.
			if (e.Column == m_lvwColumnSorter.Column)
			{
				// Reverse the current sort direction for this column.
				if (m_lvwColumnSorter.Order == SortOrder.Ascending)
				{
					m_lvwColumnSorter.Order = SortOrder.Descending;
				}
				else
				{
					m_lvwColumnSorter.Order = SortOrder.Ascending;
				}
			}
			else
			{
				// Set the column number that is to be sorted; default to ascending.
				m_lvwColumnSorter.Column = e.Column;
				m_lvwColumnSorter.Order = SortOrder.Ascending;
				m_lvwColumnSorter.DataType = (listView1.Columns[e.Column].Tag != null) ? (Type)listView1.Columns[e.Column].Tag : null;
			}

			// Perform the sort with these new sort options.
			this.listView1.Sort();
		}		
	}
}
