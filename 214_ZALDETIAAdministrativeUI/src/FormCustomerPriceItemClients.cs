/*
 * A dialog for picking stores (clients) to add to a list the caller owns. The constructor loads
 * every store client, sorts them by name and drops those already in the caller's current list.
 * Load fills the right-hand grid with what remains, sets up the left-hand tree grid and fills the
 * hierarchy combo. Choosing a hierarchy rebuilds that tree from hierarchy groups and custom
 * groups. Clicking tree rows selects the matching clients on the right, and Accept appends the
 * selected client objects to the caller's selection list, so the caller reads its result from that
 * list.
 */
using System;
using System.Collections.Generic;
using TenTec.Windows.iGridLib;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.AdministrativeUI
{
	public class FormCustomerPriceItemClients : System.Windows.Forms.Form
	{
		#region Class Data Members/Objects

		/// <summary>
		/// Created in the constructor rather than the designer; it shows the fixed help topic for
		/// the whole form.
		/// </summary>
		private System.Windows.Forms.HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

		ARemoteDataAccessSQL m_oRemoteDataAccessSQL;
		private ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration m_oConfig;

		#region Constants

		/// <summary>
		/// Key of the single column in iGridMembership, which is also its tree column; row text is
		/// written and read through this key.
		/// </summary>
		private const string COLKEY_IDNAME = "IN";

		#endregion Constants

		#region iGrid objects

		/// <summary>
		/// The three row patterns are set in InitializeClientGroupingGrid, so no tree rows may be
		/// added before it runs. Only the hierarchy pattern shows a tree button, and CellClick
		/// checks for that button.
		/// </summary>
		private TenTec.Windows.iGridLib.iGRowPattern m_oHierarchyGroupRowPattern;
		private TenTec.Windows.iGridLib.iGRowPattern m_oClientRowPattern;
		private TenTec.Windows.iGridLib.iGRowPattern m_oCustomGroupRowPattern;

		#endregion iGrid objects

		#endregion Class Data Members/Objects

		#region Controls


		System.ComponentModel.IContainer components;

		private System.Windows.Forms.Button btnAccept;
		private System.Windows.Forms.Button btnCancel;
		private TenTec.Windows.iGridLib.iGrid iGridClients;
		private TenTec.Windows.iGridLib.iGCellStyle iGrid1DefaultCellStyle;
		private TenTec.Windows.iGridLib.iGColHdrStyle iGrid1DefaultColHdrStyle;
		private TenTec.Windows.iGridLib.iGCellStyle iGridStoresCol0CellStyle;
		private TenTec.Windows.iGridLib.iGColHdrStyle iGridStoresCol0ColHdrStyle;
		private TenTec.Windows.iGridLib.iGCellStyle iGridStoresCol1CellStyle;
		private TenTec.Windows.iGridLib.iGColHdrStyle iGridStoresCol1ColHdrStyle;
		private TenTec.Windows.iGridLib.iGrid iGridMembership;
		private System.Windows.Forms.ToolStrip tlsGroupings;
		private System.Windows.Forms.ToolStripButton tsbExpandAll;
		private System.Windows.Forms.ToolStripButton tsbContractAll;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparatorEditClient;
		private System.Windows.Forms.ToolStripLabel toolStripLabel1;
		private System.Windows.Forms.ToolStripComboBox cboHierarchy;
		private System.Windows.Forms.SplitContainer spcClients;
		private System.Windows.Forms.Panel panel1;
		/// <summary>
		/// The constructor replaces this with the caller's list, so the new list from the
		/// initializer is discarded and btnAccept_Click appends directly into the caller's object.
		/// </summary>
		ZALDETIA.CommonLibrary.ClientsList m_alSelectedLocations = new ClientsList();
		/// <summary>
		/// Candidate stores: all named store clients minus the caller's current ones, sorted by
		/// name, and rebuilt in the constructor.
		/// </summary>
		ZALDETIA.CommonLibrary.ClientsList m_alLocations = new ClientsList();

		#endregion Controls

		#region Construction/Destruction

		/// <summary>
		/// Constructor that loads the clients that are not yet assigned
		/// </summary>
		/// <param name="alCurrentStores">Clients that are already assigned</param>
		/// <param name="alSelectedStores">List that receives the selected clients</param>
		/// <param name="RemoteDataAccessSQL"></param>
		/// <param name="Config"></param>
		public FormCustomerPriceItemClients(ZALDETIA.CommonLibrary.ClientsList alCurrentStores, ZALDETIA.CommonLibrary.ClientsList alSelectedStores, ARemoteDataAccessSQL RemoteDataAccessSQL, ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration Config)
		{
			// Must run first, because the fields set below and the grids filled in Load are the
			// controls it creates.
			InitializeComponent();

			hpHelpProvider = new System.Windows.Forms.HelpProvider();
			HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);

			m_oRemoteDataAccessSQL = RemoteDataAccessSQL;
			m_oConfig = Config;
			m_alSelectedLocations = alSelectedStores;

			// Rows with a null ClientName are skipped. If the call returns null or a data set with
			// no tables, no candidates are listed.
			System.Data.DataSet ds = m_oRemoteDataAccessSQL.GetAllClients(true, ClientFilter.Store);

			m_alLocations = new ClientsList();

			if (ds != null && ds.Tables.Count > 0)
            {
				foreach (System.Data.DataRow dr in ds.Tables[0].Rows)
				{
					if (dr["ClientName"] != System.DBNull.Value)
					{
						ZALDETIA.CommonLibrary.Clients item = new ZALDETIA.CommonLibrary.Clients();
						item.ClientID = (System.Guid)dr["ClientID"];
						item.ClientName = dr["ClientName"].ToString();
						item.IntegrationID = dr["IntegrationID"].ToString();

						m_alLocations.Add(item);
					}
				}
			}

			// Uses string.Compare, a culture-sensitive comparison; ClientName is never null here
			// because it comes from ToString.
			m_alLocations.Sort(delegate(ZALDETIA.CommonLibrary.Clients x, ZALDETIA.CommonLibrary.Clients y)
			{
				return string.Compare(x.ClientName, y.ClientName);
			});


			// For each current store, the first candidate with the same ClientID is removed. The
			// break is required because changing m_alLocations while enumerating it would throw on
			// the next step of the inner loop.
			foreach (ZALDETIA.CommonLibrary.Clients item in alCurrentStores)
			{
				foreach (ZALDETIA.CommonLibrary.Clients itemSub in m_alLocations)
				{
					if (itemSub.ClientID == item.ClientID)
					{
						m_alLocations.Remove(itemSub);
						break;
					}
				}
			}
		}

		#endregion Construction/Destruction

		#region Events

		#region Operational

		/// <summary>
		/// Each row's Tag holds the Clients object, which CellClick and btnAccept_Click read back.
		/// InitializeClientGroupingGrid runs last because filling the combo triggers
		/// BuildHierarchy, which needs the grid columns and the row patterns.
		/// </summary>
		private void FormSelectLocation_Load(object sender, System.EventArgs e)
		{
			foreach (Clients item in m_alLocations)
			{
				iGRow oRow = iGridClients.Rows.Add();
				oRow.Cells["ClientName"].Value = item.ClientName;
				oRow.Cells["IntegrationID"].Value = item.IntegrationID;
				oRow.Tag = item;
			}

			iGridClients.Cols["ClientName"].Text = string.Format("{0} Name", m_oConfig.SystemNameClientSingular.ToTitleCase());
			Text = $"Select {m_oConfig.SystemNameClientPlural.ToTitleCase()}";

			spcClients.Panel1MinSize = 245;
			spcClients.Panel2MinSize = 245;

			InitializeClientGroupingGrid();
		}

		/// <summary>
		/// Clears the tree and rebuilds it for the selected hierarchy: the hierarchy's groups
		/// first, as a tree, then the custom groups that belong to it. If nothing is selected, the
		/// tree is left empty.
		/// </summary>
		private void BuildHierarchy()
		{
			this.iGridMembership.Rows.Clear();

			if (this.cboHierarchy.SelectedItem == null)
			{
				return;
			}

			int hierarchyID = ((ZALDETIA.CommonLibrary.ClientGroupingHierarchy)this.cboHierarchy.SelectedItem).ID;

			// Build the clients dictionary -  used by the tree building methods - AddRowsToHierarchyGrid
			var clients = new List<Clients>();
			var clientsDictionary = new Dictionary<System.Guid, Clients>();

			// Loads all clients with no filter. Dictionary.Add throws if two rows share a
			// ClientID, and the cast throws if ClientID is null. The dictionary is passed down
			// through the recursive grid builder.
			using (var dsClients = this.m_oRemoteDataAccessSQL.GetAllClients(true, ClientFilter.None))
			{
				clients = new List<Clients>(dsClients.Tables[0].Rows.Count);
				clientsDictionary = new Dictionary<System.Guid, Clients>(dsClients.Tables[0].Rows.Count);

				foreach (System.Data.DataRow dr in dsClients.Tables[0].Rows)
				{
					var item = new ZALDETIA.CommonLibrary.Clients();
					item.ClientID = (System.Guid)dr["ClientID"];
					var value = dr["ClientName"];
					if (value != System.DBNull.Value)
					{
						item.ClientName = (string)value;
					}
					value = dr["IntegrationID"];
					if (value != System.DBNull.Value)
					{
						item.IntegrationID = (string)value;
					}
					value = dr["IntegrationID2"];
					if (value != System.DBNull.Value)
					{
						item.IntegrationID2 = (string)value;
					}

					clients.Add(item);
					clientsDictionary.Add(item.ClientID, item);
				}
			}

			// Get the groups and puts them into a Dictionary with the keys ID
			ClientGroupingForAdminList clientGroupings = (ClientGroupingForAdminList)this.m_oRemoteDataAccessSQL.GetAllClientGroupings(false, true, true, hierarchyID);

			var groupsDictionary = new Dictionary<Guid, ClientGroupingForAdmin>(clientGroupings.Count);
			var parentGroups = new ClientGroupingForAdminList();

			//Gather all the top level parent groups to be displayed first.
			foreach (var grouping in clientGroupings)
			{
				groupsDictionary.Add(grouping.ClientGroupingID, grouping);

				if (grouping.HierarchyLevel == 0)
				{
					parentGroups.Add(grouping);
				}
			}

			//Add the Clients and Groups to the grid
			if (parentGroups.Count > 0)
			{
				// Only level-0 groups are passed in; their descendants are reached through
				// ChildGroupingIDs inside AddRowsToHierarchyGrid.
				this.AddRowsToHierarchyGrid(
					parentGroups: parentGroups,
					clientGroups: groupsDictionary,
					clients: clientsDictionary);
			}

			// The hierarchy argument of -1 fetches a set that is then narrowed to the selected
			// hierarchy.
			var customGroupings = this.m_oRemoteDataAccessSQL.GetAllClientGroupings(false, true, true, -1);

			// Clear all groups that don't relate to the selected hierarchy
			for (int i = customGroupings.Count - 1; i >= 0; i--)
			{
				if (customGroupings[i].GroupHierarchyID != hierarchyID)
				{
					customGroupings.Remove(customGroupings[i]);
				}
				else
				{
					customGroupings[i].GroupBackendName = $"{customGroupings[i].GroupType} - {customGroupings[i].GroupBackendName}";
				}
			}

			//Sort the groups by their GroupType, then by their GroupBackendName
			customGroupings.Sort(delegate (ClientGroupingForAdmin x, ClientGroupingForAdmin y)
			{
				return x.GroupType == y.GroupType ?
					x.GroupBackendName.CompareTo(y.GroupBackendName) :
					x.GroupType == null ? -1 : x.GroupType.CompareTo(y.GroupType);
			});

			// Null dictionaries stop the recursion, so each custom group becomes one row after the
			// hierarchy tree, at its own HierarchyLevel.
			this.AddRowsToHierarchyGrid(
				parentGroups: customGroupings,
				clientGroups: null,
				clients: null);

			// Every row's tree cell is made non-read-only. CollapseAll then leaves only the
			// top-level rows visible.
			this.iGridMembership.Cols[COLKEY_IDNAME].AutoWidth();

			foreach (iGRow row in this.iGridMembership.Rows)
			{
				row.Cells[COLKEY_IDNAME].ReadOnly = iGBool.False;
			}
			this.iGridMembership.Rows.CollapseAll();
		}

		/// <summary>
		/// Sets the grids columns for cells and fills the hierarchy combo box
		/// </summary>
		private void InitializeClientGroupingGrid()
		{
			#region Initialize Group/Client iGrid

			#region Columns

			this.iGridMembership.DefaultCol.AllowGrouping = false;
			this.iGridMembership.DefaultCol.AllowMoving = true;
			this.iGridMembership.DefaultCol.AllowSizing = true;
			this.iGridMembership.DefaultCol.ColHdrStyle.TextAlign = iGContentAlignment.MiddleLeft;

			// Make cells click editable.
			this.iGridMembership.DefaultCol.CellStyle.SingleClickEdit = TenTec.Windows.iGridLib.iGBool.True;
			this.iGridMembership.DefaultCol.CellStyle.EmptyStringAs = TenTec.Windows.iGridLib.iGEmptyStringAs.Null;

			var boolCellStyle = this.iGridMembership.DefaultCol.CellStyle.Clone();
			boolCellStyle.Type = iGCellType.Bool;
			boolCellStyle.SingleClickEdit = TenTec.Windows.iGridLib.iGBool.False;
			boolCellStyle.ValueType = typeof(bool);
			boolCellStyle.Type = iGCellType.Bool;

			var col = this.iGridMembership.DefaultCol.Clone();
			col.CellStyle = boolCellStyle.Clone();
			col.CellStyle.ImageAlign = iGContentAlignment.MiddleCenter;
			col.CellStyle.TextAlign = iGContentAlignment.MiddleCenter;

			string title = string.Format("{0} Grouping ID - Name", this.m_oConfig.SystemNameClientSingular.ToTitleCase());
			var colClientsCol = this.iGridMembership.Cols.Add(COLKEY_IDNAME, title);
			colClientsCol.MinWidth = 300;
			colClientsCol.MaxWidth = 1000;
			this.iGridMembership.TreeCol = colClientsCol;

			this.m_oHierarchyGroupRowPattern = this.iGridMembership.DefaultRow.Clone();
			this.m_oHierarchyGroupRowPattern.CellStyle = new iGCellStyle();
			this.m_oHierarchyGroupRowPattern.TreeButton = iGTreeButtonState.Visible;

			this.m_oCustomGroupRowPattern = this.iGridMembership.DefaultRow.Clone();
			this.m_oCustomGroupRowPattern.CellStyle = new iGCellStyle();

			this.m_oClientRowPattern = this.iGridMembership.DefaultRow.Clone();
			this.m_oClientRowPattern.CellStyle = new iGCellStyle();

			#endregion Columns

			#endregion Initialize Group/Client iGrid

			// Fill the hierarchy combo box.
			foreach (ClientGroupingHierarchy hierarchy in this.m_oRemoteDataAccessSQL.GetAllClientGroupingHierarchies())
			{
				cboHierarchy.Items.Add(hierarchy);
			}

			// Selecting the first hierarchy raises SelectedIndexChanged, which builds the first
			// tree. If no hierarchies exist, the tree stays empty.
			if (this.cboHierarchy.SelectedItem == null && this.cboHierarchy.Items.Count > 0)
			{
				this.cboHierarchy.SelectedItem = this.cboHierarchy.Items[0];
			}
		}

		/// <summary>
		/// Appends rows to the hierarchy tree grid
		/// </summary>
		/// <param name="clients"></param>
		private void AddClientRowsToHierarchyGrid(List<Clients> clients)
		{
			int lastRowLevel = -1;
			if (this.iGridMembership.Rows.Count != 0)
			{
				lastRowLevel = this.iGridMembership.Rows[this.iGridMembership.Rows.Count - 1].Level;
			}
			if (lastRowLevel < 0)
			{
				lastRowLevel = 0;
			}
			else
			{
				lastRowLevel++;
			}

			clients.Sort(delegate (Clients x, Clients y)
			{
				int result = string.Compare(x.IntegrationID, y.IntegrationID);
				if (result == 0)
				{
					result = string.Compare(x.ClientName, y.ClientName);
				}
				return result;
			});

			foreach (Clients client in clients)
			{
				iGRow row = this.iGridMembership.Rows.Add(this.m_oClientRowPattern);
				row.Cells[COLKEY_IDNAME].Value = client.IntegrationID + " - " + client.ClientName;
				row.Level = lastRowLevel;
				row.Tag = client;
			}
		}

		/// <summary>
		/// Sorts the given groups in place by IntegrationID, then by name, and adds them
		/// depth-first. Each group's row is followed directly by the rows of its descendants, all
		/// at higher Levels, which is the layout that CellClick's downward cascade depends on.
		/// </summary>
		private void AddRowsToHierarchyGrid(
			ClientGroupingForAdminList parentGroups,
			Dictionary<Guid, ClientGroupingForAdmin> clientGroups,
			Dictionary<Guid, Clients> clients)
		{
			parentGroups.Sort(delegate (ClientGroupingForAdmin x, ClientGroupingForAdmin y)
			{
				int result = string.Compare(x.IntegrationID, y.IntegrationID);
				if (result == 0)
				{
					result = string.Compare(x.GroupBackendName, y.GroupBackendName);
				}
				return result;
			});

			foreach (ClientGroupingForAdmin parentGroup in parentGroups)
			{
				// Groups with a positive HierarchyID get the row pattern with a tree button; all
				// others get the custom pattern.
				TenTec.Windows.iGridLib.iGRowPattern rowPattern = parentGroup.HierarchyID > 0
					? this.m_oHierarchyGroupRowPattern
					: this.m_oCustomGroupRowPattern;

				iGRow newRow = this.iGridMembership.Rows.Add(rowPattern);

				// Groups without an IntegrationID show only their name; otherwise the text is "ID
				// - Name".
				if (string.IsNullOrEmpty(parentGroup.IntegrationID))
				{
					newRow.Cells[COLKEY_IDNAME].Value = parentGroup.GroupBackendName;
				}
				else
				{
					newRow.Cells[COLKEY_IDNAME].Value = parentGroup.IntegrationID + " - " + parentGroup.GroupBackendName;
				}

				newRow.Level = (int)parentGroup.HierarchyLevel;
				newRow.Tag = parentGroup;

				// Child IDs not found in clientGroups are skipped. Recursion stops at groups with
				// no children, and also when clientGroups is null, as it is for custom groups.
				if (parentGroup.ChildGroupingIDs.Count != 0 && clientGroups != null)
				{
					var childGroups = new ClientGroupingForAdminList(parentGroup.ChildGroupingIDs.Count);
					foreach (Guid childId in parentGroup.ChildGroupingIDs)
					{
						if (clientGroups.TryGetValue(childId, out var child))
						{
							childGroups.Add(child);
						}
					}
					AddRowsToHierarchyGrid(childGroups, clientGroups, clients);
				}
			}
		}

		/// <summary>
		/// Any change of hierarchy rebuilds the whole tree and collapses it.
		/// </summary>
		private void cboHierarchy_SelectedIndexChanged(object sender, EventArgs e)
		{
			this.BuildHierarchy();
		}

		private void tsbExpandAll_Click(object sender, EventArgs e)
		{
			this.iGridMembership.Rows.ExpandAll();
		}

		private void tsbContractAll_Click(object sender, EventArgs e)
		{
			this.iGridMembership.Rows.CollapseAll();
		}

		/// <summary>
		/// Turns the tree selection into a client selection. Every row's Tag is cast to
		/// ClientGroupingForAdmin, so any other Tag type would throw here.
		/// </summary>
		private void iGridMembership_CellClick(object sender, iGCellClickEventArgs e)
		{
			var rowsToSelect = new List<KeyValuePair<int, int>>();
			var clientGroupsToSelect = new List<Guid>();

			int vScrollBarMaximum = this.iGridMembership.VScrollBar.Maximum;
			int vScrollBarValue = this.iGridMembership.VScrollBar.Value;

			// Hierarchy groups are recorded by index and level and expanded. Custom groups instead
			// contribute their child grouping IDs, which are resolved to rows below.
			foreach (iGRow row in this.iGridMembership.SelectedRows)
			{
				var tag = (ClientGroupingForAdmin)row.Tag;
				if (tag.HierarchyID > 0)
				{
					rowsToSelect.Add(new KeyValuePair<int, int>(row.Index, row.Level));
					row.Expanded = true;
				}
				else
				{
					clientGroupsToSelect.AddRange(tag.ChildGroupingIDs);
				}
			}

			// For each ID, the first matching row is selected and expanded, and so is its parent,
			// found as the nearest earlier row one level up.
			foreach (var clientGroupingID in clientGroupsToSelect)
			{
				foreach (iGRow row in this.iGridMembership.Rows)
				{
					var tag = (ClientGroupingForAdmin)row.Tag;
					if (tag.ClientGroupingID == clientGroupingID)
					{
						if (row.Level > 0)
						{
							for (int i = row.Index - 1; i >= 0; i--)
							{
								var prevRow = this.iGridMembership.Rows[i];
								if (prevRow.Level == row.Level - 1)
								{
									prevRow.Expanded = true;
									break;
								}
							}
						}

						row.Selected = true;
						row.Expanded = true;
						rowsToSelect.Add(new KeyValuePair<int, int>(row.Index, row.Level));
						break;
					}
				}
			}

			// Cascade: rows after a recorded row are selected and expanded until a row at the same
			// or a lower level appears. For example, a row at level 1 followed by rows at levels
			// 2, 2, 3 and 1 selects the three deeper rows only.
			foreach (var rowIndex in rowsToSelect)
			{
				for (int i = rowIndex.Key + 1; i < this.iGridMembership.Rows.Count; i++)
				{
					//cascade down
					var childRow = this.iGridMembership.Rows[i];
					if (childRow.Level <= rowIndex.Value)
					{
						break;
					}

					childRow.Selected = true;
					childRow.Expanded = true;
				}
			}

			// When the clicked row has no tree button, expanding rows can lengthen the scroll
			// range. The scroll value is then shifted by the same amount the maximum grew.
			if (this.iGridMembership.Rows[e.RowIndex].TreeButton != iGTreeButtonState.Visible)
			{
				if (vScrollBarMaximum < this.iGridMembership.VScrollBar.Maximum)
				{
					var diff = this.iGridMembership.VScrollBar.Maximum - vScrollBarMaximum;
					this.iGridMembership.VScrollBar.Value += diff;
				}
			}

			//Get the client selection
			var clientsToSelect = new List<Guid>();
			foreach (iGRow row in this.iGridMembership.SelectedRows)
			{
				var child = (ClientGroupingForAdmin)row.Tag;
				clientsToSelect.AddRange(child.ClientIDs);
			}

			foreach (iGRow row in this.iGridClients.Rows)
			{
				row.Selected = clientsToSelect.Contains(((Clients)row.Tag).ClientID);
			}
		}

		/// <summary>
		/// The designer sets this button's DialogResult to OK, so the dialog closes as OK unless no
		/// row is selected, in which case Cancel is set and the caller's list is left unchanged.
		/// </summary>
		private void btnAccept_Click(object sender, System.EventArgs e)
		{
			if (this.iGridClients.SelectedRows.Count > 0)
			{
				foreach (iGRow drSel in this.iGridClients.SelectedRows)
				{
					m_alSelectedLocations.Add((Clients)drSel.Tag);
				}
				
			}
			else
			{
				DialogResult = System.Windows.Forms.DialogResult.Cancel;
				return;
			}

		}

		#endregion Operational

		#endregion Events

		#region Disposal

		/// <summary>
		/// Releases the designer's component container before the base form is disposed.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#endregion Disposal

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormCustomerPriceItemClients));
			TenTec.Windows.iGridLib.iGColPattern iGColPattern1 = new TenTec.Windows.iGridLib.iGColPattern();
			TenTec.Windows.iGridLib.iGColPattern iGColPattern2 = new TenTec.Windows.iGridLib.iGColPattern();
			this.iGridStoresCol0CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
			this.iGridStoresCol0ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
			this.iGridStoresCol1CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
			this.iGridStoresCol1ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
			this.btnAccept = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.iGridClients = new TenTec.Windows.iGridLib.iGrid();
			this.iGrid1DefaultCellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
			this.iGrid1DefaultColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
			this.iGridMembership = new TenTec.Windows.iGridLib.iGrid();
			this.tlsGroupings = new System.Windows.Forms.ToolStrip();
			this.tsbExpandAll = new System.Windows.Forms.ToolStripButton();
			this.tsbContractAll = new System.Windows.Forms.ToolStripButton();
			this.toolStripSeparatorEditClient = new System.Windows.Forms.ToolStripSeparator();
			this.toolStripLabel1 = new System.Windows.Forms.ToolStripLabel();
			this.cboHierarchy = new System.Windows.Forms.ToolStripComboBox();
			this.spcClients = new System.Windows.Forms.SplitContainer();
			this.panel1 = new System.Windows.Forms.Panel();
			((System.ComponentModel.ISupportInitialize)(this.iGridClients)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.iGridMembership)).BeginInit();
			this.tlsGroupings.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.spcClients)).BeginInit();
			this.spcClients.Panel1.SuspendLayout();
			this.spcClients.Panel2.SuspendLayout();
			this.spcClients.SuspendLayout();
			this.panel1.SuspendLayout();
			this.SuspendLayout();
			// 
			// btnAccept
			// 
			resources.ApplyResources(this.btnAccept, "btnAccept");
			this.btnAccept.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnAccept.Name = "btnAccept";
			this.btnAccept.UseVisualStyleBackColor = true;
			this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
			// 
			// btnCancel
			// 
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			// 
			// iGridClients
			// 
			iGColPattern1.CellStyle = this.iGridStoresCol0CellStyle;
			iGColPattern1.ColHdrStyle = this.iGridStoresCol0ColHdrStyle;
			iGColPattern1.Key = "ClientName";
			resources.ApplyResources(iGColPattern1, "iGColPattern1");
			iGColPattern2.CellStyle = this.iGridStoresCol1CellStyle;
			iGColPattern2.ColHdrStyle = this.iGridStoresCol1ColHdrStyle;
			iGColPattern2.Key = "IntegrationID";
			resources.ApplyResources(iGColPattern2, "iGColPattern2");
			this.iGridClients.Cols.AddRange(new TenTec.Windows.iGridLib.iGColPattern[] {
            iGColPattern1,
            iGColPattern2});
			this.iGridClients.DefaultCol.CellStyle = this.iGrid1DefaultCellStyle;
			this.iGridClients.DefaultCol.ColHdrStyle = this.iGrid1DefaultColHdrStyle;
			resources.ApplyResources(this.iGridClients, "iGridClients");
			this.iGridClients.Name = "iGridClients";
			this.iGridClients.ReadOnly = true;
			this.iGridClients.RowMode = true;
			this.iGridClients.SelCellsBackColorNoFocus = System.Drawing.SystemColors.Highlight;
			this.iGridClients.SelCellsForeColorNoFocus = System.Drawing.SystemColors.HighlightText;
			this.iGridClients.SelectionMode = TenTec.Windows.iGridLib.iGSelectionMode.MultiExtended;
			// 
			// iGridMembership
			// 
			resources.ApplyResources(this.iGridMembership, "iGridMembership");
			this.iGridMembership.Name = "iGridMembership";
			this.iGridMembership.PressedMouseMoveMode = TenTec.Windows.iGridLib.iGPressedMouseMoveMode.None;
			this.iGridMembership.RowMode = true;
			this.iGridMembership.SelCellsBackColorNoFocus = System.Drawing.SystemColors.Highlight;
			this.iGridMembership.SelCellsForeColorNoFocus = System.Drawing.SystemColors.HighlightText;
			this.iGridMembership.SelectionMode = TenTec.Windows.iGridLib.iGSelectionMode.MultiExtended;
			this.iGridMembership.CellClick += new TenTec.Windows.iGridLib.iGCellClickEventHandler(this.iGridMembership_CellClick);
			// 
			// tlsGroupings
			// 
			this.tlsGroupings.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbExpandAll,
            this.tsbContractAll,
            this.toolStripSeparatorEditClient,
            this.toolStripLabel1,
            this.cboHierarchy});
			resources.ApplyResources(this.tlsGroupings, "tlsGroupings");
			this.tlsGroupings.Name = "tlsGroupings";
			// 
			// tsbExpandAll
			// 
			this.tsbExpandAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			resources.ApplyResources(this.tsbExpandAll, "tsbExpandAll");
			this.tsbExpandAll.Name = "tsbExpandAll";
			this.tsbExpandAll.Click += new System.EventHandler(this.tsbExpandAll_Click);
			// 
			// tsbContractAll
			// 
			this.tsbContractAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			resources.ApplyResources(this.tsbContractAll, "tsbContractAll");
			this.tsbContractAll.Name = "tsbContractAll";
			this.tsbContractAll.Click += new System.EventHandler(this.tsbContractAll_Click);
			// 
			// toolStripSeparatorEditClient
			// 
			this.toolStripSeparatorEditClient.Name = "toolStripSeparatorEditClient";
			resources.ApplyResources(this.toolStripSeparatorEditClient, "toolStripSeparatorEditClient");
			// 
			// toolStripLabel1
			// 
			this.toolStripLabel1.Name = "toolStripLabel1";
			resources.ApplyResources(this.toolStripLabel1, "toolStripLabel1");
			// 
			// cboHierarchy
			// 
			this.cboHierarchy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboHierarchy.Name = "cboHierarchy";
			resources.ApplyResources(this.cboHierarchy, "cboHierarchy");
			this.cboHierarchy.SelectedIndexChanged += new System.EventHandler(this.cboHierarchy_SelectedIndexChanged);
			// 
			// spcClients
			// 
			resources.ApplyResources(this.spcClients, "spcClients");
			this.spcClients.Name = "spcClients";
			// 
			// spcClients.Panel1
			// 
			this.spcClients.Panel1.Controls.Add(this.iGridMembership);
			// 
			// spcClients.Panel2
			// 
			this.spcClients.Panel2.Controls.Add(this.iGridClients);
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.btnAccept);
			this.panel1.Controls.Add(this.btnCancel);
			resources.ApplyResources(this.panel1, "panel1");
			this.panel1.Name = "panel1";
			// 
			// FormCustomerPriceItemClients
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.spcClients);
			this.Controls.Add(this.tlsGroupings);
			this.Controls.Add(this.panel1);
			this.Name = "FormCustomerPriceItemClients";
			this.ShowIcon = false;
			this.ShowInTaskbar = false;
			this.Load += new System.EventHandler(this.FormSelectLocation_Load);
			((System.ComponentModel.ISupportInitialize)(this.iGridClients)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.iGridMembership)).EndInit();
			this.tlsGroupings.ResumeLayout(false);
			this.tlsGroupings.PerformLayout();
			this.spcClients.Panel1.ResumeLayout(false);
			this.spcClients.Panel2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.spcClients)).EndInit();
			this.spcClients.ResumeLayout(false);
			this.panel1.ResumeLayout(false);
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion
	}
}
