/*
 * Shows and edits a multilevel bill of materials made of line-item wrappers, each with common
 * assemblies and numbered window assembly lists. Initialize(parameters) stores the wrappers and
 * connection strings, decides whether the scheduler database is usable, caches item master and
 * branch data, builds the tree and serializes the model into newXML. Selecting a tree node fills
 * four detail lists from that node's BOM. Menu and toolbar handlers change those BOM objects in
 * place and then call CreateNewXML, so newXML stays current. Handlers find wrappers and windows by
 * parsing the numbers in node texts, so node names must track list positions.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using ZALDETIA.CommonLibrary.Scheduling;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using System.Data.SqlClient;


namespace ZALDETIA.CommonLibrary
{
	public class MultilevelBomViewerControl : UserControl
	{
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		/// <summary>
		/// Working list of line-item wrappers. Initialize builds a new list, but the wrapper
		/// objects are the caller's, so edits reach them. PasteAssembly on the root can replace the
		/// whole list.
		/// </summary>
		private List<MultilevelBomWrapper> m_oWrappers;
		private Splitter splitter1;
		private Panel panel1;

		/// <summary>
		/// Raised when an open part dialog asks for a part name search. A handler is expected to
		/// put its answer in SearchPartNamesResult before returning;
		/// formAdd_SearchPartNamesButtonClick then hands that answer to the dialog.
		/// </summary>
		public event EventHandler SearchPartNamesButtonClick;
		/// <summary>
		/// Emptied once it has been passed to the dialog, so one answer is never delivered to a
		/// second search.
		/// </summary>
		public string SearchPartNamesResult;
		private ContextMenu MenuTreeview;
		private MenuItem miEdit;
		private MenuItem miDelete;
		/// <summary>
		/// Tree node last pressed or selected. MouseDown sets it, to null when the press is on
		/// empty space. Most tree, part and routing handlers read the BOM through this node's tag
		/// rather than through SelectedNode.
		/// </summary>
		private TreeNode m_SelNode;

		public bool isEditable
		{
			get { return b_isEditable; }
			set { b_isEditable = value; }
		}

		public string newXML
		{
			get { return m_newXML; }
			set { m_newXML = value; }
		}

		/// <summary>
		/// Serialized XML of the whole model. CreateNewXML rewrites it after each change, and the
		/// host reads it through newXML.
		/// </summary>
		private string m_newXML;
		private MenuItem menuItem1;
		private ContextMenu MenuInstructions;
		private ContextMenu MenuParts;
		private ContextMenu MenuRoutings;
		private ContextMenu MenuPartInstructions;
		/// <summary>
		/// Comma-separated workstation IDs already in the selected assembly's routing.
		/// GetUnAvailableWorkstation rebuilds it, and it is passed to FormAddEditRouting when
		/// adding or editing a station.
		/// </summary>
		private string unAvailableWorkstation;
		/// <summary>
		/// The delete handler sets this so that the next UpdateBOMInfoForSelectedTreeNode skips one
		/// routing ID rebuild. That call then clears it again.
		/// </summary>
		private bool isDeleted;
		private MenuItem miAddInstructions;
		private MenuItem miEditInstructions;
		private MenuItem miDeleteInstructions;
		private MenuItem miAddParts;
		private MenuItem miEditParts;
		private MenuItem miDeleteParts;
		private MenuItem miEditRoutings;
		private MenuItem miDeleteRoutings;
		private MenuItem miAddPartInstructions;
		private MenuItem miEditPartInstructions;
		private MenuItem miDeletePartInstructions;
		private MenuItem miAdd;
		private MenuItem miAddRoutings;
		private MenuItem miAssemblyViewHistoryLog;
		private MenuItem miAssemblyViewAllHistory;
		private MenuItem miPartsViewHistory;
		private MenuItem miAssemblyInstructionHistory;
		private MenuItem miAssemblyPartHistory;
		private string m_sSchedulerConnString;
		private string m_sParadigmPlusConnString;

		private bool b_isEditable;	// edit menus are visible if this is true; otherwise only history menus are visible.
		/// <summary>
		/// Root element name requested by the host. CreateNewXML uses it to leave out one or both
		/// outer wrapper elements.
		/// </summary>
		private string m_sRootNodeName;
		private bool m_bInternalUser;
		/// <summary>
		/// Item master lookups keyed by part ID. They are filled from the scheduler database only
		/// when m_bHasCalnoVioConnection is true, and stay empty otherwise.
		/// </summary>
		private Dictionary<string, ItemMaster> m_oItemMasters;
		/// <summary>
		/// Part dialog that is currently open, kept so the search relay can reach it. It is null
		/// whenever no part dialog is showing.
		/// </summary>
		private FormAddEditParts m_oFormAddEditParts;
		private SplitContainer splitContainerMain;
		private TableLayoutPanel tableLayoutLeft;
		private ToolStrip tsAssemblies;
		private ToolStripButton tsbtnExpandAllAssemblies;
		private ToolStripButton tsbtnCollapseAllAssemblies;
		private TreeView treeViewAssemblies;
		private TableLayoutPanel tableLayoutRight;
		private SplitContainer splitContainer2;
		private GroupBox grpAssemblyInstructions;
		private ListView listViewInstructions;
		private ColumnHeader columnHeader1;
		private ColumnHeader columnHeader2;
		private ColumnHeader columnHeader14;
		private SplitContainer splitContainer3;
		private SplitContainer splitContainer4;
		private GroupBox grpParts;
		private ListView listViewParts;
		private GroupBox grpPartInstructions;
		private ListView listViewPartInstructions;
		private ColumnHeader columnHeader12;
		private ColumnHeader columnHeader13;
		private ColumnHeader columnHeader15;
		private GroupBox grpRouting;
		private ListView listViewRouting;
		private ColumnHeader columnHeader5;
		private ColumnHeader columnHeader6;
		private ColumnHeader columnHeader7;
		private ColumnHeader columnHeader8;
		private ColumnHeader columnHeader9;
		private ColumnHeader columnHeader10;
		private GroupBox gbxLegend;
		private ColumnHeader columnHeader3;
		private ColumnHeader columnHeader4;
		private Label lblReplacementText;
		private Panel pnlReplacementColor;
		private Label label5;
		private Panel panel2;
		private Label labelHeading;
		private ColumnHeader colPartsIMUOM;
		private ColumnHeader columnHeader11;
		private ColumnHeader colPartsIMDesc;
		private ColumnHeader colPartsWarehouse;
		private MenuItem miCopyAssembly;
		private MenuItem miPasteAssembly;
		private MenuItem miCopyPart;
		private MenuItem miPastePart;
		private ToolStripButton tsbCopy;
		private ToolStripButton tsbPaste;
		/// <summary>
		/// Serialized part from the part copy menu. Parts are copied here, not to the system
		/// clipboard. A null or empty value disables part paste.
		/// </summary>
		private string m_sCopyBuffer;
		/// <summary>
		/// Maps upper-cased branch codes to branch names for the warehouse column of the parts
		/// list. It is empty without a scheduler connection.
		/// </summary>
		private Dictionary<string, string> m_dLocationCodesToNames;
		/// <summary>
		/// Full name, value and type text of each row in listViewPartInstructions, kept at the same
		/// positions as the rows because the list may show a shortened value. Keys are the column
		/// indexes 0 to 2.
		/// </summary>
		private List<Dictionary<int, string>> m_oFullPartInstructionData;
		private bool m_bHasCalnoVioConnection = true;   // show certain items only when PCS is connected to a Calnovio scheduler.


		#region Class Members

		/// <summary>
		/// Holds information for a BOM node in the treeviewAssemblies tree.
		/// </summary>
		protected struct BomNodeStruct
		{
			/// <summary>
			/// Assembly nodes have Bom and History set to the same BOM. Grouping nodes have Bom
			/// null and History set to a list, a composite or null. Because this is a struct,
			/// casting a Tag yields a copy: changes made through Bom reach the shared object, but
			/// assigning fields of the copy leaves the tag untouched.
			/// </summary>
			public BomNodeType NodeType;
			public MultilevelBom Bom;
			public IPkScriptHistory History;
		}

		/// <summary>
		/// The type of the node.  Items in the TreeView are one of 2 types.  Ugly but I need to support it.
		/// </summary>
		protected enum BomNodeType
		{
			NonAssembly = 0,
			Assembly = 1
		}


		/// <summary>
		/// A convenience class so we can fluently obtain the ScriptHistory of heterogeneous lists
		/// that do not share the same parent class through a shared interface.
		/// </summary>
		private class CompositeHistory : List<IPkScriptHistory>, IPkScriptHistory
		{
			public CompositeHistory()
			{
			}

			/// <summary>
			/// Adds each list through its IPkScriptHistory view and skips null entries.
			/// </summary>
			public CompositeHistory(List<MultilevelBomList> assemblies)
				: this()
			{
				foreach (MultilevelBomList list in assemblies)
				{
					IPkScriptHistory history = list as IPkScriptHistory;
					if (list != null)
					{
						base.Add(history);
					}
				}
			}

			/// <summary>
			/// Adds the common and window lists of every wrapper, so the root node's history covers
			/// all line items.
			/// </summary>
			public CompositeHistory(List<MultilevelBomWrapper> wrappers) : this()
			{
				foreach (var wrap in wrappers)
				{
					Add(wrap);
				}
			}

			public CompositeHistory(MultilevelBomWrapper wrapper)
				: this()
			{
				Add(wrapper);
			}

			/// <summary>
			/// Adds the wrapper's common assembly list directly. Each window list is added only
			/// when it casts to IPkScriptHistory, so null windows fail the cast and are skipped.
			/// </summary>
			public void Add(MultilevelBomWrapper wrap)
			{
				base.Add(wrap.CommonAssemblies);
				foreach (MultilevelBomList list in wrap.WindowAssemblies)
				{
					IPkScriptHistory history = list as IPkScriptHistory;
					if (history != null)
						base.Add(history);
				}
			}
			#region IPkScriptHistory Members

			/// <summary>
			/// Concatenates member histories in the order the members were added and builds a new
			/// list on each read. A composite cannot be assigned a history.
			/// </summary>
			public PkScriptHistoryList ScriptHistory
			{
				get
				{
					var output = new PkScriptHistoryList();
					foreach (IPkScriptHistory list in this)
					{
						output.AddRange(list.ScriptHistory);
					}
					return output;
				}
				set
				{
					throw new NotImplementedException("Cannot set ScriptHistory on composite class");
				}
			}

			/// <summary>
			/// Performs the same concatenation over each member's merged history.
			/// </summary>
			public PkScriptHistoryList GetMergedScriptHistory()
			{
				var output = new PkScriptHistoryList();
				foreach (IPkScriptHistory list in this)
				{
					output.AddRange(list.GetMergedScriptHistory());
				}
				return output;
			}

			public void AddHistoryEntry(IPkScriptHistoryEntry entry)
			{
				throw new NotImplementedException("Cannot add ScriptHistoryEntry to composite class");
			}
			#endregion
		}
		#endregion

		/// <summary>
		/// Only builds the controls. Initialize(parameters) must run before the tree holds data or
		/// any handler that reads m_oWrappers is triggered.
		/// </summary>
		public MultilevelBomViewerControl()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing && components != null )
			{
				components.Dispose();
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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MultilevelBomViewerControl));
			this.MenuTreeview = new System.Windows.Forms.ContextMenu();
			this.miAdd = new System.Windows.Forms.MenuItem();
			this.miEdit = new System.Windows.Forms.MenuItem();
			this.miDelete = new System.Windows.Forms.MenuItem();
			this.miCopyAssembly = new System.Windows.Forms.MenuItem();
			this.miPasteAssembly = new System.Windows.Forms.MenuItem();
			this.miAssemblyViewHistoryLog = new System.Windows.Forms.MenuItem();
			this.miAssemblyInstructionHistory = new System.Windows.Forms.MenuItem();
			this.miAssemblyPartHistory = new System.Windows.Forms.MenuItem();
			this.miAssemblyViewAllHistory = new System.Windows.Forms.MenuItem();
			this.splitter1 = new System.Windows.Forms.Splitter();
			this.panel1 = new System.Windows.Forms.Panel();
			this.MenuInstructions = new System.Windows.Forms.ContextMenu();
			this.miAddInstructions = new System.Windows.Forms.MenuItem();
			this.miEditInstructions = new System.Windows.Forms.MenuItem();
			this.miDeleteInstructions = new System.Windows.Forms.MenuItem();
			this.menuItem1 = new System.Windows.Forms.MenuItem();
			this.MenuParts = new System.Windows.Forms.ContextMenu();
			this.miAddParts = new System.Windows.Forms.MenuItem();
			this.miEditParts = new System.Windows.Forms.MenuItem();
			this.miCopyPart = new System.Windows.Forms.MenuItem();
			this.miPastePart = new System.Windows.Forms.MenuItem();
			this.miDeleteParts = new System.Windows.Forms.MenuItem();
			this.miPartsViewHistory = new System.Windows.Forms.MenuItem();
			this.MenuRoutings = new System.Windows.Forms.ContextMenu();
			this.miAddRoutings = new System.Windows.Forms.MenuItem();
			this.miEditRoutings = new System.Windows.Forms.MenuItem();
			this.miDeleteRoutings = new System.Windows.Forms.MenuItem();
			this.MenuPartInstructions = new System.Windows.Forms.ContextMenu();
			this.miAddPartInstructions = new System.Windows.Forms.MenuItem();
			this.miEditPartInstructions = new System.Windows.Forms.MenuItem();
			this.miDeletePartInstructions = new System.Windows.Forms.MenuItem();
			this.splitContainerMain = new System.Windows.Forms.SplitContainer();
			this.tableLayoutLeft = new System.Windows.Forms.TableLayoutPanel();
			this.tsAssemblies = new System.Windows.Forms.ToolStrip();
			this.tsbtnExpandAllAssemblies = new System.Windows.Forms.ToolStripButton();
			this.tsbtnCollapseAllAssemblies = new System.Windows.Forms.ToolStripButton();
			this.tsbCopy = new System.Windows.Forms.ToolStripButton();
			this.tsbPaste = new System.Windows.Forms.ToolStripButton();
			this.treeViewAssemblies = new System.Windows.Forms.TreeView();
			this.tableLayoutRight = new System.Windows.Forms.TableLayoutPanel();
			this.splitContainer2 = new System.Windows.Forms.SplitContainer();
			this.grpAssemblyInstructions = new System.Windows.Forms.GroupBox();
			this.listViewInstructions = new System.Windows.Forms.ListView();
			this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader14 = new System.Windows.Forms.ColumnHeader();
			this.splitContainer3 = new System.Windows.Forms.SplitContainer();
			this.splitContainer4 = new System.Windows.Forms.SplitContainer();
			this.grpParts = new System.Windows.Forms.GroupBox();
			this.listViewParts = new System.Windows.Forms.ListView();
			this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
			this.colPartsIMUOM = new System.Windows.Forms.ColumnHeader();
			this.columnHeader11 = new System.Windows.Forms.ColumnHeader();
			this.colPartsIMDesc = new System.Windows.Forms.ColumnHeader();
			this.colPartsWarehouse = new System.Windows.Forms.ColumnHeader();
			this.grpPartInstructions = new System.Windows.Forms.GroupBox();
			this.listViewPartInstructions = new System.Windows.Forms.ListView();
			this.columnHeader12 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader13 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader15 = new System.Windows.Forms.ColumnHeader();
			this.grpRouting = new System.Windows.Forms.GroupBox();
			this.listViewRouting = new System.Windows.Forms.ListView();
			this.columnHeader5 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader6 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader7 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader8 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader9 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader10 = new System.Windows.Forms.ColumnHeader();
			this.gbxLegend = new System.Windows.Forms.GroupBox();
			this.lblReplacementText = new System.Windows.Forms.Label();
			this.pnlReplacementColor = new System.Windows.Forms.Panel();
			this.label5 = new System.Windows.Forms.Label();
			this.panel2 = new System.Windows.Forms.Panel();
			this.labelHeading = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)(this.splitContainerMain)).BeginInit();
			this.splitContainerMain.Panel1.SuspendLayout();
			this.splitContainerMain.Panel2.SuspendLayout();
			this.splitContainerMain.SuspendLayout();
			this.tableLayoutLeft.SuspendLayout();
			this.tsAssemblies.SuspendLayout();
			this.tableLayoutRight.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.splitContainer2)).BeginInit();
			this.splitContainer2.Panel1.SuspendLayout();
			this.splitContainer2.Panel2.SuspendLayout();
			this.splitContainer2.SuspendLayout();
			this.grpAssemblyInstructions.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.splitContainer3)).BeginInit();
			this.splitContainer3.Panel1.SuspendLayout();
			this.splitContainer3.Panel2.SuspendLayout();
			this.splitContainer3.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.splitContainer4)).BeginInit();
			this.splitContainer4.Panel1.SuspendLayout();
			this.splitContainer4.Panel2.SuspendLayout();
			this.splitContainer4.SuspendLayout();
			this.grpParts.SuspendLayout();
			this.grpPartInstructions.SuspendLayout();
			this.grpRouting.SuspendLayout();
			this.gbxLegend.SuspendLayout();
			this.SuspendLayout();
			// 
			// MenuTreeview
			// 
			this.MenuTreeview.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
			this.miAdd,
			this.miEdit,
			this.miDelete,
			this.miCopyAssembly,
			this.miPasteAssembly,
			this.miAssemblyViewHistoryLog,
			this.miAssemblyInstructionHistory,
			this.miAssemblyPartHistory,
			this.miAssemblyViewAllHistory});
			this.MenuTreeview.Popup += new System.EventHandler(this.CheckPopUp);
			// 
			// miAdd
			// 
			this.miAdd.Index = 0;
			resources.ApplyResources(this.miAdd, "miAdd");
			this.miAdd.Click += new System.EventHandler(this.miAdd_Click);
			// 
			// miEdit
			// 
			this.miEdit.Index = 1;
			resources.ApplyResources(this.miEdit, "miEdit");
			this.miEdit.Click += new System.EventHandler(this.miEdit_Click);
			// 
			// miDelete
			// 
			this.miDelete.Index = 2;
			resources.ApplyResources(this.miDelete, "miDelete");
			this.miDelete.Click += new System.EventHandler(this.miDelete_Click);
			// 
			// miCopyAssembly
			// 
			this.miCopyAssembly.Index = 3;
			resources.ApplyResources(this.miCopyAssembly, "miCopyAssembly");
			this.miCopyAssembly.Click += new System.EventHandler(this.miCopyAssembly_Click);
			// 
			// miPasteAssembly
			// 
			resources.ApplyResources(this.miPasteAssembly, "miPasteAssembly");
			this.miPasteAssembly.Index = 4;
			this.miPasteAssembly.Click += new System.EventHandler(this.miPasteAssembly_Click);
			// 
			// miAssemblyViewHistoryLog
			// 
			this.miAssemblyViewHistoryLog.Index = 5;
			resources.ApplyResources(this.miAssemblyViewHistoryLog, "miAssemblyViewHistoryLog");
			this.miAssemblyViewHistoryLog.Click += new System.EventHandler(this.miViewHistoryLog_Click);
			// 
			// miAssemblyInstructionHistory
			// 
			this.miAssemblyInstructionHistory.Index = 6;
			resources.ApplyResources(this.miAssemblyInstructionHistory, "miAssemblyInstructionHistory");
			this.miAssemblyInstructionHistory.Click += new System.EventHandler(this.miAssemblyInstructionHistory_Click);
			// 
			// miAssemblyPartHistory
			// 
			this.miAssemblyPartHistory.Index = 7;
			resources.ApplyResources(this.miAssemblyPartHistory, "miAssemblyPartHistory");
			this.miAssemblyPartHistory.Click += new System.EventHandler(this.miAssemblyPartHistory_Click);
			// 
			// miAssemblyViewAllHistory
			// 
			this.miAssemblyViewAllHistory.Index = 8;
			resources.ApplyResources(this.miAssemblyViewAllHistory, "miAssemblyViewAllHistory");
			this.miAssemblyViewAllHistory.Click += new System.EventHandler(this.miViewAllHistory_Click);
			// 
			// splitter1
			// 
			resources.ApplyResources(this.splitter1, "splitter1");
			this.splitter1.Name = "splitter1";
			this.splitter1.TabStop = false;
			// 
			// panel1
			// 
			resources.ApplyResources(this.panel1, "panel1");
			this.panel1.BackColor = System.Drawing.Color.White;
			this.panel1.Name = "panel1";
			// 
			// MenuInstructions
			// 
			this.MenuInstructions.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
			this.miAddInstructions,
			this.miEditInstructions,
			this.miDeleteInstructions});
			this.MenuInstructions.Popup += new System.EventHandler(this.CheckInstructionPopup);
			// 
			// miAddInstructions
			// 
			this.miAddInstructions.Index = 0;
			resources.ApplyResources(this.miAddInstructions, "miAddInstructions");
			this.miAddInstructions.Click += new System.EventHandler(this.miAddInstructions_Click);
			// 
			// miEditInstructions
			// 
			this.miEditInstructions.Index = 1;
			resources.ApplyResources(this.miEditInstructions, "miEditInstructions");
			this.miEditInstructions.Click += new System.EventHandler(this.miEditInstructions_Click);
			// 
			// miDeleteInstructions
			// 
			this.miDeleteInstructions.Index = 2;
			resources.ApplyResources(this.miDeleteInstructions, "miDeleteInstructions");
			this.miDeleteInstructions.Click += new System.EventHandler(this.miDeleteInstructions_Click);
			// 
			// menuItem1
			// 
			this.menuItem1.Index = -1;
			resources.ApplyResources(this.menuItem1, "menuItem1");
			// 
			// MenuParts
			// 
			this.MenuParts.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
			this.miAddParts,
			this.miEditParts,
			this.miCopyPart,
			this.miPastePart,
			this.miDeleteParts,
			this.miPartsViewHistory});
			this.MenuParts.Popup += new System.EventHandler(this.CheckPartPopup);
			// 
			// miAddParts
			// 
			this.miAddParts.Index = 0;
			resources.ApplyResources(this.miAddParts, "miAddParts");
			this.miAddParts.Click += new System.EventHandler(this.miAddParts_Click);
			// 
			// miEditParts
			// 
			this.miEditParts.Index = 1;
			resources.ApplyResources(this.miEditParts, "miEditParts");
			this.miEditParts.Click += new System.EventHandler(this.miEditParts_Click);
			// 
			// miCopyPart
			// 
			this.miCopyPart.Index = 2;
			resources.ApplyResources(this.miCopyPart, "miCopyPart");
			this.miCopyPart.Click += new System.EventHandler(this.miCopyPart_Click);
			// 
			// miPastePart
			// 
			resources.ApplyResources(this.miPastePart, "miPastePart");
			this.miPastePart.Index = 3;
			this.miPastePart.Click += new System.EventHandler(this.miPastePart_Click);
			// 
			// miDeleteParts
			// 
			this.miDeleteParts.Index = 4;
			resources.ApplyResources(this.miDeleteParts, "miDeleteParts");
			this.miDeleteParts.Click += new System.EventHandler(this.miDeleteParts_Click);
			// 
			// miPartsViewHistory
			// 
			this.miPartsViewHistory.Index = 5;
			resources.ApplyResources(this.miPartsViewHistory, "miPartsViewHistory");
			this.miPartsViewHistory.Click += new System.EventHandler(this.miPartsViewHistory_Click);
			// 
			// MenuRoutings
			// 
			this.MenuRoutings.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
			this.miAddRoutings,
			this.miEditRoutings,
			this.miDeleteRoutings});
			this.MenuRoutings.Popup += new System.EventHandler(this.CheckRoutingPopup);
			// 
			// miAddRoutings
			// 
			this.miAddRoutings.Index = 0;
			resources.ApplyResources(this.miAddRoutings, "miAddRoutings");
			this.miAddRoutings.Click += new System.EventHandler(this.miAddRoutings_Click);
			// 
			// miEditRoutings
			// 
			this.miEditRoutings.Index = 1;
			resources.ApplyResources(this.miEditRoutings, "miEditRoutings");
			this.miEditRoutings.Click += new System.EventHandler(this.miEditRoutings_Click);
			// 
			// miDeleteRoutings
			// 
			this.miDeleteRoutings.Index = 2;
			resources.ApplyResources(this.miDeleteRoutings, "miDeleteRoutings");
			this.miDeleteRoutings.Click += new System.EventHandler(this.miDeleteRoutings_Click);
			// 
			// MenuPartInstructions
			// 
			this.MenuPartInstructions.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
			this.miAddPartInstructions,
			this.miEditPartInstructions,
			this.miDeletePartInstructions});
			this.MenuPartInstructions.Popup += new System.EventHandler(this.CheckPartInstructionPopup);
			// 
			// miAddPartInstructions
			// 
			this.miAddPartInstructions.Index = 0;
			resources.ApplyResources(this.miAddPartInstructions, "miAddPartInstructions");
			this.miAddPartInstructions.Click += new System.EventHandler(this.miAddPartInstructions_Click);
			// 
			// miEditPartInstructions
			// 
			this.miEditPartInstructions.Index = 1;
			resources.ApplyResources(this.miEditPartInstructions, "miEditPartInstructions");
			this.miEditPartInstructions.Click += new System.EventHandler(this.miEditPartInstructions_Click);
			// 
			// miDeletePartInstructions
			// 
			this.miDeletePartInstructions.Index = 2;
			resources.ApplyResources(this.miDeletePartInstructions, "miDeletePartInstructions");
			this.miDeletePartInstructions.Click += new System.EventHandler(this.miDeletePartInstructions_Click);
			// 
			// splitContainerMain
			// 
			resources.ApplyResources(this.splitContainerMain, "splitContainerMain");
			this.splitContainerMain.Name = "splitContainerMain";
			// 
			// splitContainerMain.Panel1
			// 
			this.splitContainerMain.Panel1.Controls.Add(this.tableLayoutLeft);
			// 
			// splitContainerMain.Panel2
			// 
			this.splitContainerMain.Panel2.Controls.Add(this.tableLayoutRight);
			// 
			// tableLayoutLeft
			// 
			resources.ApplyResources(this.tableLayoutLeft, "tableLayoutLeft");
			this.tableLayoutLeft.Controls.Add(this.tsAssemblies, 0, 0);
			this.tableLayoutLeft.Controls.Add(this.treeViewAssemblies, 0, 1);
			this.tableLayoutLeft.Name = "tableLayoutLeft";
			// 
			// tsAssemblies
			// 
			this.tsAssemblies.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
			this.tsAssemblies.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.tsbtnExpandAllAssemblies,
			this.tsbtnCollapseAllAssemblies,
			this.tsbCopy,
			this.tsbPaste});
			this.tsAssemblies.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow;
			resources.ApplyResources(this.tsAssemblies, "tsAssemblies");
			this.tsAssemblies.Name = "tsAssemblies";
			// 
			// tsbtnExpandAllAssemblies
			// 
			this.tsbtnExpandAllAssemblies.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.tsbtnExpandAllAssemblies.Image = global::ZALDETIA.CommonLibrary.Properties.Resources.XPExpandNew;
			resources.ApplyResources(this.tsbtnExpandAllAssemblies, "tsbtnExpandAllAssemblies");
			this.tsbtnExpandAllAssemblies.Name = "tsbtnExpandAllAssemblies";
			this.tsbtnExpandAllAssemblies.Click += new System.EventHandler(this.tsbtnExpandAllAssemblies_Click);
			// 
			// tsbtnCollapseAllAssemblies
			// 
			this.tsbtnCollapseAllAssemblies.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.tsbtnCollapseAllAssemblies.Image = global::ZALDETIA.CommonLibrary.Properties.Resources.XPCollapseNew;
			resources.ApplyResources(this.tsbtnCollapseAllAssemblies, "tsbtnCollapseAllAssemblies");
			this.tsbtnCollapseAllAssemblies.Name = "tsbtnCollapseAllAssemblies";
			this.tsbtnCollapseAllAssemblies.Click += new System.EventHandler(this.tsbtnCollapseAllAssemblies_Click);
			// 
			// tsbCopy
			// 
			resources.ApplyResources(this.tsbCopy, "tsbCopy");
			this.tsbCopy.Name = "tsbCopy";
			this.tsbCopy.Click += new System.EventHandler(this.tsbCopy_Click);
			// 
			// tsbPaste
			// 
			resources.ApplyResources(this.tsbPaste, "tsbPaste");
			this.tsbPaste.Name = "tsbPaste";
			this.tsbPaste.Click += new System.EventHandler(this.tsbPaste_Click);
			// 
			// treeViewAssemblies
			// 
			resources.ApplyResources(this.treeViewAssemblies, "treeViewAssemblies");
			this.treeViewAssemblies.HideSelection = false;
			this.treeViewAssemblies.Name = "treeViewAssemblies";
			this.treeViewAssemblies.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.treeViewAssemblies_AfterSelect);
			this.treeViewAssemblies.DoubleClick += new System.EventHandler(this.treeViewAssemblies_DoubleClick);
			this.treeViewAssemblies.MouseDown += new System.Windows.Forms.MouseEventHandler(this.treeViewAssemblies_MouseDown);
			// 
			// tableLayoutRight
			// 
			resources.ApplyResources(this.tableLayoutRight, "tableLayoutRight");
			this.tableLayoutRight.Controls.Add(this.splitContainer2, 0, 1);
			this.tableLayoutRight.Controls.Add(this.gbxLegend, 0, 2);
			this.tableLayoutRight.Controls.Add(this.labelHeading, 0, 0);
			this.tableLayoutRight.Name = "tableLayoutRight";
			// 
			// splitContainer2
			// 
			resources.ApplyResources(this.splitContainer2, "splitContainer2");
			this.splitContainer2.Name = "splitContainer2";
			// 
			// splitContainer2.Panel1
			// 
			this.splitContainer2.Panel1.Controls.Add(this.grpAssemblyInstructions);
			// 
			// splitContainer2.Panel2
			// 
			this.splitContainer2.Panel2.Controls.Add(this.splitContainer3);
			// 
			// grpAssemblyInstructions
			// 
			this.grpAssemblyInstructions.Controls.Add(this.listViewInstructions);
			resources.ApplyResources(this.grpAssemblyInstructions, "grpAssemblyInstructions");
			this.grpAssemblyInstructions.Name = "grpAssemblyInstructions";
			this.grpAssemblyInstructions.TabStop = false;
			// 
			// listViewInstructions
			// 
			this.listViewInstructions.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.listViewInstructions.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
			this.columnHeader1,
			this.columnHeader2,
			this.columnHeader14});
			resources.ApplyResources(this.listViewInstructions, "listViewInstructions");
			this.listViewInstructions.FullRowSelect = true;
			this.listViewInstructions.MultiSelect = false;
			this.listViewInstructions.Name = "listViewInstructions";
			this.listViewInstructions.UseCompatibleStateImageBehavior = false;
			this.listViewInstructions.View = System.Windows.Forms.View.Details;
			// 
			// columnHeader1
			// 
			resources.ApplyResources(this.columnHeader1, "columnHeader1");
			// 
			// columnHeader2
			// 
			resources.ApplyResources(this.columnHeader2, "columnHeader2");
			// 
			// columnHeader14
			// 
			resources.ApplyResources(this.columnHeader14, "columnHeader14");
			// 
			// splitContainer3
			// 
			resources.ApplyResources(this.splitContainer3, "splitContainer3");
			this.splitContainer3.Name = "splitContainer3";
			// 
			// splitContainer3.Panel1
			// 
			this.splitContainer3.Panel1.Controls.Add(this.splitContainer4);
			// 
			// splitContainer3.Panel2
			// 
			this.splitContainer3.Panel2.Controls.Add(this.grpRouting);
			// 
			// splitContainer4
			// 
			resources.ApplyResources(this.splitContainer4, "splitContainer4");
			this.splitContainer4.Name = "splitContainer4";
			// 
			// splitContainer4.Panel1
			// 
			this.splitContainer4.Panel1.Controls.Add(this.grpParts);
			// 
			// splitContainer4.Panel2
			// 
			this.splitContainer4.Panel2.Controls.Add(this.grpPartInstructions);
			// 
			// grpParts
			// 
			this.grpParts.Controls.Add(this.listViewParts);
			resources.ApplyResources(this.grpParts, "grpParts");
			this.grpParts.Name = "grpParts";
			this.grpParts.TabStop = false;
			// 
			// listViewParts
			// 
			this.listViewParts.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.listViewParts.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
			this.columnHeader3,
			this.columnHeader4,
			this.colPartsIMUOM,
			this.columnHeader11,
			this.colPartsIMDesc,
			this.colPartsWarehouse});
			resources.ApplyResources(this.listViewParts, "listViewParts");
			this.listViewParts.FullRowSelect = true;
			this.listViewParts.HideSelection = false;
			this.listViewParts.MultiSelect = false;
			this.listViewParts.Name = "listViewParts";
			this.listViewParts.UseCompatibleStateImageBehavior = false;
			this.listViewParts.View = System.Windows.Forms.View.Details;
			this.listViewParts.SelectedIndexChanged += new System.EventHandler(this.listViewParts_SelectedIndexChanged);
			// 
			// columnHeader3
			// 
			resources.ApplyResources(this.columnHeader3, "columnHeader3");
			// 
			// columnHeader4
			// 
			resources.ApplyResources(this.columnHeader4, "columnHeader4");
			// 
			// colPartsIMUOM
			// 
			resources.ApplyResources(this.colPartsIMUOM, "colPartsIMUOM");
			// 
			// columnHeader11
			// 
			resources.ApplyResources(this.columnHeader11, "columnHeader11");
			// 
			// colPartsIMDesc
			// 
			resources.ApplyResources(this.colPartsIMDesc, "colPartsIMDesc");
			// 
			// colPartsWarehouse
			// 
			resources.ApplyResources(this.colPartsWarehouse, "colPartsWarehouse");
			// 
			// grpPartInstructions
			// 
			this.grpPartInstructions.Controls.Add(this.listViewPartInstructions);
			resources.ApplyResources(this.grpPartInstructions, "grpPartInstructions");
			this.grpPartInstructions.Name = "grpPartInstructions";
			this.grpPartInstructions.TabStop = false;
			// 
			// listViewPartInstructions
			// 
			this.listViewPartInstructions.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.listViewPartInstructions.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
			this.columnHeader12,
			this.columnHeader13,
			this.columnHeader15});
			resources.ApplyResources(this.listViewPartInstructions, "listViewPartInstructions");
			this.listViewPartInstructions.FullRowSelect = true;
			this.listViewPartInstructions.MultiSelect = false;
			this.listViewPartInstructions.Name = "listViewPartInstructions";
			this.listViewPartInstructions.UseCompatibleStateImageBehavior = false;
			this.listViewPartInstructions.View = System.Windows.Forms.View.Details;
			this.listViewPartInstructions.DoubleClick += new System.EventHandler(this.listViewPartInstructions_DoubleClick);
			// 
			// columnHeader12
			// 
			resources.ApplyResources(this.columnHeader12, "columnHeader12");
			// 
			// columnHeader13
			// 
			resources.ApplyResources(this.columnHeader13, "columnHeader13");
			// 
			// columnHeader15
			// 
			resources.ApplyResources(this.columnHeader15, "columnHeader15");
			// 
			// grpRouting
			// 
			this.grpRouting.Controls.Add(this.listViewRouting);
			resources.ApplyResources(this.grpRouting, "grpRouting");
			this.grpRouting.Name = "grpRouting";
			this.grpRouting.TabStop = false;
			// 
			// listViewRouting
			// 
			this.listViewRouting.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.listViewRouting.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
			this.columnHeader5,
			this.columnHeader6,
			this.columnHeader7,
			this.columnHeader8,
			this.columnHeader9,
			this.columnHeader10});
			resources.ApplyResources(this.listViewRouting, "listViewRouting");
			this.listViewRouting.FullRowSelect = true;
			this.listViewRouting.MultiSelect = false;
			this.listViewRouting.Name = "listViewRouting";
			this.listViewRouting.UseCompatibleStateImageBehavior = false;
			this.listViewRouting.View = System.Windows.Forms.View.Details;
			// 
			// columnHeader5
			// 
			resources.ApplyResources(this.columnHeader5, "columnHeader5");
			// 
			// columnHeader6
			// 
			resources.ApplyResources(this.columnHeader6, "columnHeader6");
			// 
			// columnHeader7
			// 
			resources.ApplyResources(this.columnHeader7, "columnHeader7");
			// 
			// columnHeader8
			// 
			resources.ApplyResources(this.columnHeader8, "columnHeader8");
			// 
			// columnHeader9
			// 
			resources.ApplyResources(this.columnHeader9, "columnHeader9");
			// 
			// columnHeader10
			// 
			resources.ApplyResources(this.columnHeader10, "columnHeader10");
			// 
			// gbxLegend
			// 
			this.gbxLegend.Controls.Add(this.lblReplacementText);
			this.gbxLegend.Controls.Add(this.pnlReplacementColor);
			this.gbxLegend.Controls.Add(this.label5);
			this.gbxLegend.Controls.Add(this.panel2);
			resources.ApplyResources(this.gbxLegend, "gbxLegend");
			this.gbxLegend.Name = "gbxLegend";
			this.gbxLegend.TabStop = false;
			// 
			// lblReplacementText
			// 
			this.lblReplacementText.BackColor = System.Drawing.Color.White;
			resources.ApplyResources(this.lblReplacementText, "lblReplacementText");
			this.lblReplacementText.Name = "lblReplacementText";
			// 
			// pnlReplacementColor
			// 
			this.pnlReplacementColor.BackColor = System.Drawing.Color.LightGreen;
			resources.ApplyResources(this.pnlReplacementColor, "pnlReplacementColor");
			this.pnlReplacementColor.Name = "pnlReplacementColor";
			// 
			// label5
			// 
			resources.ApplyResources(this.label5, "label5");
			this.label5.Name = "label5";
			// 
			// panel2
			// 
			this.panel2.BackColor = System.Drawing.Color.DodgerBlue;
			resources.ApplyResources(this.panel2, "panel2");
			this.panel2.Name = "panel2";
			// 
			// labelHeading
			// 
			resources.ApplyResources(this.labelHeading, "labelHeading");
			this.labelHeading.Name = "labelHeading";
			// 
			// MultilevelBomViewerControl
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.splitContainerMain);
			this.Controls.Add(this.splitter1);
			this.Name = "MultilevelBomViewerControl";
			this.splitContainerMain.Panel1.ResumeLayout(false);
			this.splitContainerMain.Panel2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.splitContainerMain)).EndInit();
			this.splitContainerMain.ResumeLayout(false);
			this.tableLayoutLeft.ResumeLayout(false);
			this.tableLayoutLeft.PerformLayout();
			this.tsAssemblies.ResumeLayout(false);
			this.tsAssemblies.PerformLayout();
			this.tableLayoutRight.ResumeLayout(false);
			this.splitContainer2.Panel1.ResumeLayout(false);
			this.splitContainer2.Panel2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.splitContainer2)).EndInit();
			this.splitContainer2.ResumeLayout(false);
			this.grpAssemblyInstructions.ResumeLayout(false);
			this.splitContainer3.Panel1.ResumeLayout(false);
			this.splitContainer3.Panel2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.splitContainer3)).EndInit();
			this.splitContainer3.ResumeLayout(false);
			this.splitContainer4.Panel1.ResumeLayout(false);
			this.splitContainer4.Panel2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.splitContainer4)).EndInit();
			this.splitContainer4.ResumeLayout(false);
			this.grpParts.ResumeLayout(false);
			this.grpPartInstructions.ResumeLayout(false);
			this.grpRouting.ResumeLayout(false);
			this.gbxLegend.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion
		
		/// <summary>
		/// Passes only the wrappers and the internal-user flag. Every other parameter stays as a
		/// new MultiLevelBomViewerParameters leaves it.
		/// </summary>
		[Obsolete("Use Initialize(MultiLevelBomViewerParameters) instead.")]
		public void Initiialize(List<MultilevelBomWrapper> wrappers, bool internalUser)
		{
			Initialize(new MultiLevelBomViewerParameters{ Wrappers = wrappers, InternalUser = internalUser });
		}

		/// <summary>
		/// The order of steps matters here. The connection flag is computed before
		/// InitializeItemMasterData and Initialize, because both read it. The tree must exist
		/// before CheckTreeviewEditable assigns context menus.
		/// </summary>
		public void Initialize(MultiLevelBomViewerParameters parameters)
		{
			// Copies the list so that later window adds or a root paste do not change the caller's
			// list; the wrappers inside are shared.
			m_oWrappers = new List<MultilevelBomWrapper>();
			foreach (MultilevelBomWrapper wrapper in parameters.Wrappers)
			{
				m_oWrappers.Add(wrapper);
			}
			b_isEditable = parameters.Editable;
			// The copy and paste toolbar buttons exist only in edit mode.
			tsbCopy.Visible = b_isEditable;
			tsbPaste.Visible = b_isEditable;
			m_sSchedulerConnString = parameters.SchedulerConnectionString;
			m_sParadigmPlusConnString = parameters.ParadigmPlusConnectionString;
			m_sRootNodeName = parameters.RootNodeName;
			m_bInternalUser = parameters.InternalUser;
			// Item master columns, warehouse names and routings need a scheduler connection, an
			// internal user and a Calnovio database. Otherwise they stay hidden or empty.
			m_bHasCalnoVioConnection = !string.IsNullOrEmpty(m_sSchedulerConnString) && m_bInternalUser && ApplicationDatabaseSchema.IsCalnovioEnvironment(m_sSchedulerConnString);
			InitializeItemMasterData();
			if (m_bHasCalnoVioConnection)
			{
				// Branch names are fetched once here, and parts added later reuse this dictionary.
				m_dLocationCodesToNames = GetLocationCodesAndNames();
			}
			else
			{
				m_dLocationCodesToNames = new Dictionary<string,string>();
			}
			// Builds the tree and newXML from m_oWrappers, then clears the detail lists.
			Initialize();
			CheckTreeviewEditable();
			// Sets the paste menu items from the part buffer and the current clipboard text.
			RefreshPasteMenuOptions();
		}

		/// <summary>
		/// Without the connection, the two item master columns are removed, so the parts list keeps
		/// four columns that match the four-value rows built elsewhere. With the connection, one
		/// connection is opened and every part of every common and window assembly is looked up,
		/// nested assemblies included.
		/// </summary>
		private void InitializeItemMasterData()
		{
			m_oItemMasters = new Dictionary<string, ItemMaster>();
			if (!m_bHasCalnoVioConnection)
			{
				if (listViewParts.Columns.Contains(colPartsIMUOM))
				{
					listViewParts.Columns.Remove(colPartsIMUOM);
				}
				if (listViewParts.Columns.Contains(colPartsIMDesc))
				{
					listViewParts.Columns.Remove(colPartsIMDesc);
				}
				return;
			}
			using (SqlConnection conn = new SqlConnection(m_sSchedulerConnString))
			{
				conn.Open();
				for (int i = 0; i < m_oWrappers.Count; i++)
				{
					MultilevelBomWrapper modMasterWrapper = m_oWrappers[i];
					foreach (MultilevelBom oMultilevelBom in modMasterWrapper.CommonAssemblies)
					{
						FillItemMasterInfo(oMultilevelBom, conn);
					}

					for (int j = 0; j < modMasterWrapper.WindowAssemblies.Count; j++)
					{
						MultilevelBomList window = modMasterWrapper.WindowAssemblies[j];
						if (window != null)
						{
							foreach (MultilevelBom baseMbom in window)
							{
								FillItemMasterInfo(baseMbom, conn);
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Walks the BOM depth first: its own parts, then each child BOM. The query runs for each
		/// part before the cache check, so the first item master found for an ID is kept and later
		/// parts with that ID do not replace it. A part with no matching row adds nothing.
		/// </summary>
		private void FillItemMasterInfo(MultilevelBom oMultiLevelBom, SqlConnection oConn)
		{
			foreach (MultilevelBomPart oPart in oMultiLevelBom.Parts)
			{
				ItemMaster oItemMaster = GetItemMasterInfoByCode(oPart.ID, oConn);
				if (oItemMaster != null && !m_oItemMasters.ContainsKey(oPart.ID))
				{
					m_oItemMasters.Add(oPart.ID, oItemMaster);
				}
			}
			for (int i = 0; i < oMultiLevelBom.Count; i++)
			{
				MultilevelBom oMulBom = oMultiLevelBom[i];
				FillItemMasterInfo(oMulBom, oConn);
			}
		}

		/// <summary>
		/// Calls the stored procedure with the part code and reads only the first row. No row
		/// returns null. A row with a null Description or UOM returns an ItemMaster with that field
		/// left unset.
		/// </summary>
		private ItemMaster GetItemMasterInfoByCode(string sCode, SqlConnection oConn)
		{
			ItemMaster oItemMaster = new ItemMaster();
			SqlCommand cmd = new SqlCommand("dbo.GetItemMasterDescriptionUOMByCode", oConn);
			cmd.CommandType = CommandType.StoredProcedure;
			cmd.Parameters.AddWithValue("@Code", sCode);
			using (SqlDataReader reader = cmd.ExecuteReader())
			{
				if (reader.Read())
				{
					oItemMaster.Code = sCode;
					if (reader["Description"] != DBNull.Value)
					{
						oItemMaster.Description = reader["Description"].ToString();
					}
					if (reader["UOM"] != DBNull.Value)
					{
						oItemMaster.UOM = reader["UOM"].ToString();
					}
				}
				else
				{
					return null;
				}
			}

			return oItemMaster;
		}

		/// <summary>
		/// In edit mode this only attaches the tree menu; CheckPopUp and the list popups set item
		/// visibility later. In read-only mode every tree and parts menu item is hidden except the
		/// history items, and the other three lists lose their menus.
		/// </summary>
		public void CheckTreeviewEditable()
		{
			if (b_isEditable)
			{
				treeViewAssemblies.ContextMenu = MenuTreeview;
			}
			else
			{
				foreach (MenuItem item in MenuTreeview.MenuItems)
				{
					item.Visible = false;
				}
				miAssemblyViewAllHistory.Visible = true;
				miAssemblyViewHistoryLog.Visible = true;
				miAssemblyInstructionHistory.Visible = true;
				miAssemblyPartHistory.Visible = true;
				treeViewAssemblies.ContextMenu = MenuTreeview;

				foreach (MenuItem item in MenuParts.MenuItems)
				{
					item.Visible = false;
				}
				miPartsViewHistory.Visible = true;
				listViewParts.ContextMenu = MenuParts;
				listViewInstructions.ContextMenu = null;
				listViewPartInstructions.ContextMenu = null;
				listViewRouting.ContextMenu = null;
			}
		}


		/// <summary>
		/// Rebuilds the tree from m_oWrappers: the root, one 'Mull Window Group N' node per wrapper
		/// counting from 1, each with 'Common' and 'Windows' children, and 'Window N' nodes below
		/// 'Windows'. Other handlers parse these texts to find list positions, so renaming them
		/// breaks those lookups.
		/// </summary>
		private void Initialize()
		{
			this.treeViewAssemblies.BeginUpdate();
			this.treeViewAssemblies.Nodes.Clear();

			var rootNode = new TreeNode("LineItemMaster(s)");

			// The root's history spans all wrappers through a CompositeHistory.
			rootNode.Tag = CreateNonAssemblyNodeStruct(new CompositeHistory(m_oWrappers));

			for (int i = 0; i < m_oWrappers.Count; i++)
			{
				int lineItemCount = i + 1;
				MultilevelBomWrapper modMasterWrapper = m_oWrappers[i];
				// Handlers take the digits after the 18-character prefix 'Mull Window Group ' and
				// subtract one to get the wrapper index. For example, group 3 maps to
				// m_oWrappers[2].
				TreeNode modMasterNode = new TreeNode("Mull Window Group " + lineItemCount.ToString());
				modMasterNode.Tag = CreateNonAssemblyNodeStruct(new CompositeHistory(modMasterWrapper));

				TreeNode commonAssembliesNode = new TreeNode("Common");
				commonAssembliesNode.Tag = CreateNonAssemblyNodeStruct(modMasterWrapper.CommonAssemblies);

				for (int k = 0; k < modMasterWrapper.CommonAssemblies.Count; k++)
				{
					MultilevelBom baseMbom = modMasterWrapper.CommonAssemblies[k];
					AddAssemblyNode(commonAssembliesNode, baseMbom);
				}

				modMasterNode.Nodes.Add(commonAssembliesNode);

				TreeNode windowAssembliesNode = new TreeNode("Windows");
				windowAssembliesNode.Tag = CreateNonAssemblyNodeStruct(new CompositeHistory(modMasterWrapper.WindowAssemblies));

				for (int j = 0; j < modMasterWrapper.WindowAssemblies.Count; j++)
				{
					// Null windows get no node but still use up a number, so the label follows the
					// list position. For example, the list [A, null, C] gives 'Window 1' and
					// 'Window 3'.
					int windowCount = j + 1;
					MultilevelBomList window = modMasterWrapper.WindowAssemblies[j];
					if (window != null)
					{
						TreeNode windowNode = new TreeNode("Window " + windowCount.ToString());
						windowNode.Tag = CreateNonAssemblyNodeStruct(window);

						for (int k = 0; k < window.Count; k++)
						{
							MultilevelBom baseMbom = window[k];
							AddAssemblyNode(windowNode, baseMbom);
						}

						windowAssembliesNode.Nodes.Add(windowNode);
					}
				}

				modMasterNode.Nodes.Add(windowAssembliesNode);

				rootNode.Nodes.Add(modMasterNode);
			}

			this.treeViewAssemblies.Nodes.Add(rootNode);

			this.treeViewAssemblies.EndUpdate();

			// The routing list is shown only with a Calnovio connection. Its panel is collapsed
			// as well, so no empty space is left.
			listViewRouting.Visible = m_bHasCalnoVioConnection;
			splitContainer3.Panel2Collapsed = !m_bHasCalnoVioConnection;

			// newXML is produced right after the tree is built, so the host sees the current model
			// before any edit.
			CreateNewXML();

			ClearLists();
		}

		/// <summary>
		/// Fills unAvailableWorkstation with the selected assembly's routing station IDs joined by
		/// commas. For example, routing IDs 4, 7 and 9 give '4,7,9'. Grouping nodes and empty
		/// routings give an empty string. It reads m_SelNode, so that must be set first.
		/// </summary>
		private void GetUnAvailableWorkstation()
		{
			BomNodeStruct nodeStruct = (BomNodeStruct)m_SelNode.Tag;
			if (nodeStruct.NodeType == BomNodeType.NonAssembly)
			{
				this.unAvailableWorkstation = string.Empty;
			}
			else
			{
				MultilevelBom bom = nodeStruct.Bom;
				this.unAvailableWorkstation = string.Empty;
				for (int i = 0; i < bom.Routing.Count; i++)
				{
					Workstation station = (Workstation)bom.Routing[i];
					if (unAvailableWorkstation == string.Empty)
					{
						unAvailableWorkstation = station.ID.ToString();
					}
					else
					{
						unAvailableWorkstation = unAvailableWorkstation + "," + station.ID.ToString(); 					
					}
				}
			}
		}

		/// <summary>
		/// Adds a node for the BOM under parent, then recursively one node for each child BOM. The
		/// label is 'Name (Type)', with ' (PartNumber)' appended when a part number is present.
		/// Null BOMs are skipped.
		/// </summary>
		private void AddAssemblyNode(TreeNode parent, MultilevelBom bom)
		{
			if (bom != null)
			{
				TreeNode newNode;
				if (bom.PartNumber != null && bom.PartNumber.Length > 0)
				{
					newNode = new TreeNode(bom.Name + " (" + bom.BomAssemblyType.ToString() + ") (" + bom.PartNumber + ")");
				}
				else
				{
					newNode = new TreeNode(bom.Name + " (" + bom.BomAssemblyType.ToString() + ")");
				}
				newNode.Tag = CreateAssemblyNodeStruct(bom);

				for (int i = 0; i < bom.Count; i++)
				{
					AddAssemblyNode(newNode, bom[i]);
				}

				parent.Nodes.Add(newNode);
			}
		}

		/// <summary>
		/// Tag for grouping nodes. History stays null unless the overload below sets it.
		/// </summary>
		private BomNodeStruct CreateNonAssemblyNodeStruct()
		{
			BomNodeStruct nodeStruct = new BomNodeStruct();
			nodeStruct.NodeType = BomNodeType.NonAssembly;
			nodeStruct.Bom = null;
			return nodeStruct;
		}

		private BomNodeStruct CreateNonAssemblyNodeStruct(IPkScriptHistory history)
		{
			BomNodeStruct nodeStruct = CreateNonAssemblyNodeStruct();
			nodeStruct.History = history;
			return nodeStruct;
		}

		/// <summary>
		/// The BOM also serves as the node's history source.
		/// </summary>
		private BomNodeStruct CreateAssemblyNodeStruct(MultilevelBom Bom)
		{
			BomNodeStruct nodeStruct = new BomNodeStruct();
			nodeStruct.NodeType = BomNodeType.Assembly;
			nodeStruct.Bom = Bom;
			nodeStruct.History = Bom;
			return nodeStruct;
		}

		/// <summary>
		/// Refreshes the heading and all detail lists for the given node and records it as
		/// m_SelNode. Every list is cleared first, so grouping nodes leave them empty. Rows follow
		/// the BOM's own order, so a row index is also the index into Instructions, Parts or
		/// Routing, which the edit and delete handlers rely on.
		/// </summary>
		private void UpdateBOMInfoForSelectedTreeNode(TreeNode SelectedNode)
		{
			grpPartInstructions.Text = CommonLibraryResources.Strings.grpPartInstructionsText;
			this.listViewInstructions.BeginUpdate();
			this.listViewInstructions.Items.Clear();
			this.listViewParts.BeginUpdate();
			this.listViewParts.Items.Clear();
			this.listViewPartInstructions.BeginUpdate();
			this.listViewPartInstructions.Items.Clear();
			// Reset because the part instruction rows are gone; this data must stay in step with
			// listViewPartInstructions.
			m_oFullPartInstructionData = new List<Dictionary<int, string>>();
			this.listViewRouting.BeginUpdate();
			this.listViewRouting.Items.Clear();
			BomNodeStruct nodeStruct = (BomNodeStruct)SelectedNode.Tag;
			StringBuilder sb = new StringBuilder();
			TreeNode curNode = SelectedNode;
			if (SelectedNode != null)
			{
				m_SelNode = SelectedNode;
			}
			// Builds the heading from the node up to the root with '->' between names, for example
			// 'LineItemMaster(s)->Mull Window Group 1->Common->Frame (T)'.
			sb.Insert(0, curNode.Text);
			while (curNode.Parent != null)
			{
				curNode = curNode.Parent;
				sb.Insert(0, curNode.Text + "->");
			}
			labelHeading.Text = sb.ToString();
			if (nodeStruct.NodeType == BomNodeType.Assembly)
			{
				for (int i = 0; i < nodeStruct.Bom.Instructions.Count; i++)
				{
					MultilevelBomInstruction instr = nodeStruct.Bom.Instructions[i];
					this.listViewInstructions.Items.Add(new ListViewItem(new string[] { instr.Name, instr.Value, instr.InstructionType.ToString() }));
				}
				for (int i = 0; i < nodeStruct.Bom.Parts.Count; i++)
				{
					MultilevelBomPart part = nodeStruct.Bom.Parts[i];
					ListViewItem lvi = null;
					// With the connection, a row has six cells: ID, value, UOM, description, item
					// master description and warehouse. Without it, a row has four cells, matching
					// the columns InitializeItemMasterData leaves.
					if (m_bHasCalnoVioConnection)
					{
						// A part ID missing from the cache keeps this new ItemMaster, so its row
						// still takes the six-cell form.
						var oItemMaster = new ItemMaster();
						if (m_oItemMasters.ContainsKey(part.ID))
						{
							m_oItemMasters.TryGetValue(part.ID, out oItemMaster);
						}
						if (oItemMaster != null)
						{
							lvi = new ListViewItem(new string[] { part.ID, part.Value.ToString(), oItemMaster.UOM, part.Description, oItemMaster.Description, GetPartWarehouseDisplayString(part.WarehouseLocation) });
						}
						else
						{
							lvi = new ListViewItem(new string[] { part.ID, part.Value.ToString(), string.Empty, part.Description, string.Empty, GetPartWarehouseDisplayString(part.WarehouseLocation) });
						}
					}
					else
					{
						lvi = new ListViewItem(new string[] { part.ID, part.Value.ToString(), part.Description, GetPartWarehouseDisplayString(part.WarehouseLocation) });
					}
					lvi.Tag = part;
					// Special order takes precedence over replacement. The two colours match the
					// legend panels.
					if (part.SpecialOrder)
					{
						lvi.BackColor = Color.DodgerBlue;
					}
					else if (part.IsReplacement)
					{
						lvi.BackColor = Color.LightGreen;
					}
					this.listViewParts.Items.Add(lvi);
				}
				for (int i = 0; i < nodeStruct.Bom.Routing.Count; i++)
				{
					// The number shown is the 1-based position in the routing, not a stored value.
					int stationNum = i + 1;
					Workstation station = (Workstation)nodeStruct.Bom.Routing[i];
					this.listViewRouting.Items.Add (new ListViewItem(new string[] {stationNum.ToString(), station.ID.ToString(), station.Name, station.CapacityUsed.ToString(), station.Warehouse, station.Resource}));	
				}
				// Edit menus are attached only for assemblies. In read-only mode, the menus set by
				// CheckTreeviewEditable are left alone.
				if (b_isEditable)
				{
					this.listViewInstructions.ContextMenu = MenuInstructions;
					this.listViewParts.ContextMenu = MenuParts;
					this.listViewPartInstructions.ContextMenu = MenuPartInstructions;
					if (m_bHasCalnoVioConnection)
					{
						this.listViewRouting.ContextMenu = MenuRoutings;
					}
				}
			}
			else
			{
				if (b_isEditable)
				{
					this.listViewInstructions.ContextMenu = null;
					this.listViewParts.ContextMenu = null;
					this.listViewPartInstructions.ContextMenu = null;
					this.listViewRouting.ContextMenu = null;
				}
			}
			this.listViewInstructions.EndUpdate();
			this.listViewParts.EndUpdate();
			this.listViewPartInstructions.EndUpdate();
			this.listViewRouting.EndUpdate();
			// Right after a delete, the routing ID rebuild is skipped once and the flag is
			// cleared.
			if (!this.isDeleted)
				GetUnAvailableWorkstation();
			else
				this.isDeleted = false;

            // Sets the toolbar state. The root offers 'Copy All' for the whole model, and an
            // assembly offers copy and paste. Other grouping nodes disable copy and allow paste
            // only on 'Window N' nodes.
            if (SelectedNode != null && b_isEditable)
            {
                if (SelectedNode.Text == "LineItemMaster(s)")
                {
                    tsbCopy.Text = "Copy All";
                    tsbCopy.Enabled = true;
                    tsbPaste.Enabled = true;
                }
                else if (TreeNodeIsAssembly(SelectedNode))
                {
                    tsbCopy.Text = "Copy";
                    tsbCopy.Enabled = true;
                    tsbPaste.Enabled = true;
                }
                else
                {
                    tsbCopy.Text = "Copy";
                    tsbCopy.Enabled = false;
                    tsbPaste.Enabled = ((m_SelNode.Text != "Windows") && (m_SelNode.Text.Substring(0, 6).ToLower() == "window"));
                }
            }
		}

		/// <summary>
		/// Empties every list and the full part instruction data together, keeping them in step.
		/// </summary>
		private void ClearLists()
		{
			this.listViewInstructions.BeginUpdate();
			this.listViewInstructions.Items.Clear();
			this.listViewInstructions.EndUpdate();
			this.listViewParts.BeginUpdate();
			this.listViewParts.Items.Clear();
			this.listViewParts.EndUpdate();
			this.listViewPartInstructions.BeginUpdate();
			this.listViewPartInstructions.Items.Clear();
			this.listViewPartInstructions.EndUpdate();
			m_oFullPartInstructionData = new List<Dictionary<int, string>>();
			this.listViewRouting.BeginUpdate();
			this.listViewRouting.Items.Clear();
			this.listViewRouting.EndUpdate();
		}

		/// <summary>
		/// Adds a row with the shortened value and stores the full texts at the same position in
		/// m_oFullPartInstructionData. Callers wrap the call in BeginUpdate and EndUpdate.
		/// </summary>
		private void AddNewPartInstruction(MultilevelBomInstruction instruction)
		{
			string sListViewValue = GetTrimmedValueForPartInstructionListView(instruction.Value);
			listViewPartInstructions.Items.Add(new ListViewItem(new string[] { instruction.Name, sListViewValue, instruction.InstructionType.ToString() }));
			Dictionary<int, string> partInstruction = new Dictionary<int, string>();
			partInstruction.Add(0, instruction.Name);
			partInstruction.Add(1, instruction.Value);
			partInstruction.Add(2, instruction.InstructionType.ToString());
			m_oFullPartInstructionData.Add(partInstruction);
		}
		/// <summary>
		/// Replaces both the row and its stored texts at index, so the double-click view shows the
		/// edited value.
		/// </summary>
		private void UpdatePartInstruction(int index, MultilevelBomInstruction instruction)
		{
			string sListViewValue = GetTrimmedValueForPartInstructionListView(instruction.Value);
			listViewPartInstructions.Items[index] = new ListViewItem(new string[] { instruction.Name, sListViewValue, instruction.InstructionType.ToString() });
			m_oFullPartInstructionData[index][0] = instruction.Name;
			m_oFullPartInstructionData[index][1] = instruction.Value;
			m_oFullPartInstructionData[index][2] = instruction.InstructionType.ToString();
		}
		/// <summary>
		/// A value longer than 259 characters gets the double-click message in front and loses as
		/// many trailing characters as the message has, so the result keeps the input's length. For
		/// example, a 300-character value with a 40-character message becomes the message plus its
		/// first 260 characters. Null, empty and shorter values pass through unchanged.
		/// </summary>
		private string GetTrimmedValueForPartInstructionListView(string input)
		{
			string output = input;
			if (!String.IsNullOrEmpty(output) && output.Length > 259)
			{
				output = CommonLibraryResources.Strings.DoubleClickMessageForPartInstructions + output.Substring(0, output.Length - CommonLibraryResources.Strings.DoubleClickMessageForPartInstructions.Length);
			}
			return output;
		}
		


		private void treeViewAssemblies_AfterSelect(object sender, TreeViewEventArgs e)
		{
			UpdateBOMInfoForSelectedTreeNode(e.Node);
		}

		/// <summary>
		/// Shows the instructions of the single selected part. With no selection or more than one,
		/// the list and its stored data are only cleared and the group title is reset.
		/// </summary>
		private void listViewParts_SelectedIndexChanged(object sender, EventArgs e)
		{
			this.listViewPartInstructions.BeginUpdate();
			this.listViewPartInstructions.Items.Clear();
			m_oFullPartInstructionData = new List<Dictionary<int, string>>();
			grpPartInstructions.Text = CommonLibraryResources.Strings.grpPartInstructionsText;
			if (this.listViewParts.SelectedItems.Count == 1)
			{
				MultilevelBomPart part = (MultilevelBomPart)this.listViewParts.SelectedItems[0].Tag;
				grpPartInstructions.Text = CommonLibraryResources.Strings.grpPartInstructionsText + " " + part.Description;
				if(part.Instructions.Count > 0)
				{
					for (int j = 0; j < part.Instructions.Count; j++)
					{
						MultilevelBomInstruction partInstr = part.Instructions[j];
						AddNewPartInstruction(partInstr);
					}
				}
			}
			this.listViewPartInstructions.EndUpdate();
		}
		/// <summary>
		/// Rebuilds the full text of the selected row from m_oFullPartInstructionData. Key 0, the
		/// name, becomes the title as 'header: value'. Keys 1 and 2 become body lines under their
		/// column headers, and empty values are left out.
		/// </summary>
		private void listViewPartInstructions_DoubleClick(object sender, System.EventArgs e)
		{
			if (this.listViewPartInstructions.SelectedItems.Count == 1)
			{
				string title = string.Empty;
				StringBuilder sb = new StringBuilder();
				Dictionary<int, string> partInstruction = m_oFullPartInstructionData[this.listViewPartInstructions.SelectedItems[0].Index];
				for (int i = 0; i < partInstruction.Keys.Count; i++)
				{
					string value = partInstruction[i];
					if(!String.IsNullOrEmpty(value))
					{
						string headerValue = this.listViewPartInstructions.Columns[i].Text.ToString();
						if (i == 0)
						{
							title = headerValue + ": " + value;	
						}
						else
						{
							sb.AppendLine(headerValue + ": " + value);
						}
					}
				}
				sb.AppendLine(CommonLibraryResources.Strings.PressCtrlCToCopyMessageBoxText);
				MessageBox.Show(sb.ToString(), title);
			}
		}

		/// <summary>
		/// Shows the parent node, when there is one, and then the node itself in message boxes
		/// through TreeNode.ToString.
		/// </summary>
		private void treeViewAssemblies_DoubleClick(object sender, System.EventArgs e)
		{
			if (treeViewAssemblies.SelectedNode.Parent != null)
				MessageBox.Show(this, treeViewAssemblies.SelectedNode.Parent.ToString());

			MessageBox.Show(this, treeViewAssemblies.SelectedNode.ToString());
		}

		/// <summary>
		/// Marks the BOM as no longer existing and then removes the node. CreateNewXML then leaves
		/// the BOM out and drops it from its top-level list. This is only valid for assembly nodes,
		/// whose tag has a Bom.
		/// </summary>
		private void DeleteTreeViewNode(TreeNode delNode)
		{
			((BomNodeStruct)delNode.Tag).Bom.Exist = false;
			delNode.Remove();
			CreateNewXML();
		}

		/// <summary>
		/// Serializes m_oWrappers into newXML. m_sRootNodeName trims the outer levels.
		/// 'LineItemBOMs', in any case, gives root 1 and drops the MultiLevelBillOfMaterials
		/// element. 'LineItemBOM' with exactly one wrapper gives root 2 and also drops
		/// LineItemBOMs. Any other name, or none, writes both.
		/// </summary>
		private void CreateNewXML()
		{
			int root = 0;
			if(m_sRootNodeName != null && m_sRootNodeName.Length > 0)
			{
				if(m_sRootNodeName.Equals("LineItemBOMs",StringComparison.CurrentCultureIgnoreCase))
				{
					root = 1;
				}
				else if(m_oWrappers.Count == 1 && m_sRootNodeName.Equals("LineItemBOM",StringComparison.CurrentCultureIgnoreCase))
				{
					root = 2;
				}
			}
			StringBuilder sb = new StringBuilder();
			XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
			MultilevelBom mbom;
			// Position of a BOM skipped because Exist is false; it is removed from its list after
			// the loop.
			int index = -1;
			if(root < 1)
			{
				writer.WriteStartElement("MultiLevelBillOfMaterials");
			}
			if(root < 2)
			{
				writer.WriteStartElement("LineItemBOMs");
			}
			// Each wrapper becomes a LineItemBOM with Value and Multi attributes. Inside it,
			// CommonBOMS holds CommonBOM elements, and Windows holds Window elements, each with a
			// Value attribute and a BOMS list.
			for (int k = 0; k < m_oWrappers.Count; k++)
			{
				MultilevelBomWrapper modMasterWrapper = m_oWrappers[k];
				writer.WriteStartElement("LineItemBOM");
				writer.WriteAttributeString("Value", modMasterWrapper.LineItemID);
				writer.WriteAttributeString("Multi", modMasterWrapper.Multi);
				writer.WriteStartElement("CommonBOMS", null);
				for (int i = 0; i < modMasterWrapper.CommonAssemblies.Count; i++)
				{
					mbom = modMasterWrapper.CommonAssemblies[i];
					if(mbom.Exist)
					{
						writer.WriteStartElement("CommonBOM", null);
						mbom.GetSerialization(writer);
						writer.WriteEndElement();
					}
					else
					{
						index = i;
					}
				}
				if(index!=-1)
				{
					modMasterWrapper.CommonAssemblies.RemoveAt(index);
					index = -1;
				}
				writer.WriteEndElement();
				writer.WriteStartElement("Windows", null);
				index = -1;
				for (int j = 0; j < modMasterWrapper.WindowAssemblies.Count; j++)
				{
					MultilevelBomList window = modMasterWrapper.WindowAssemblies[j];
					// Null windows are left out of the XML.
					if(window != null)
					{
						writer.WriteStartElement("Window", null);
						writer.WriteAttributeString("Value", window.windowValue);
						writer.WriteStartElement("BOMS", null);
						for (int i = 0; i < window.Count;i++)
						{
							mbom = window[i];
							if(mbom.Exist)
							{
								writer.WriteStartElement("BOM", null);
								mbom.GetSerialization(writer);
								writer.WriteEndElement();
							}
							else
							{
								index = i;
							}
						}
						if(index!=-1)
						{
							window.RemoveAt(index);
							index = -1;
						}
						writer.WriteEndElement();
						writer.WriteEndElement();
					}
				}
				writer.WriteEndElement();
				writer.WriteEndElement();
			}
			// The closing elements mirror the opening checks above, so the nesting stays balanced
			// for every root value.
			if(root < 2)
			{
				writer.WriteEndElement();
			}
			if(root < 1)
			{
				writer.WriteEndElement();
			}
			writer.Flush();
			writer.Close();
			newXML = sb.ToString();
		}

		/// <summary>
		/// Adds under the selected node, chosen by its text. 'Windows' gets a new empty window
		/// list. 'Common' and 'Window N' get a new top-level assembly from the dialog. An assembly
		/// gets a child assembly. Nothing happens for the root, for group nodes or for assemblies
		/// directly under Common.
		/// </summary>
		private void miAdd_Click(object sender, System.EventArgs e)
		{
			// Re-selects the node from the last mouse press, or falls back to the current
			// selection when the press was on empty space.
			if (m_SelNode != null)
			{
				this.treeViewAssemblies.SelectedNode = m_SelNode;
			}
			else
			{
				m_SelNode = this.treeViewAssemblies.SelectedNode;
			}
			if (m_SelNode.Parent != null && m_SelNode.Parent.Text != "LineItemMaster(s)" && m_SelNode.Parent.Text.ToLower() != "common")
			{
				if (m_SelNode.Text.ToLower() == "windows" && ((BomNodeStruct)m_SelNode.Tag).NodeType == BomNodeType.NonAssembly)
				{
					// The parent is the group node. For example, 'Mull Window Group 2' gives the
					// digits '2' after character 18, which is wrapper index 1.
					int itemIndex = int.Parse(m_SelNode.Parent.Text.Substring(18, m_SelNode.Parent.Text.Length - 18)) - 1;
					MultilevelBomWrapper modMasterWrapper = m_oWrappers[itemIndex];
					MultilevelBomList winGroup = new MultilevelBomList();
					// A new GUID becomes the window's Value attribute in the XML.
					winGroup.windowValue = System.Guid.NewGuid().ToString();
					modMasterWrapper.WindowAssemblies.Add(winGroup);
					// The node is named after the new list count so that it matches its position.
					// With three windows already present, the new node is 'Window 4'. Its tag
					// carries no history.
					TreeNode winGroupNode = new TreeNode("Window " + (modMasterWrapper.WindowAssemblies.Count.ToString()));
					winGroupNode.Tag = CreateNonAssemblyNodeStruct();
					m_SelNode.Nodes.Add(winGroupNode);
					CreateNewXML();
				}
				else if (m_SelNode.Text.ToLower() == "common" && ((BomNodeStruct)m_SelNode.Tag).NodeType == BomNodeType.NonAssembly)
				{
					FormAddEditAssembly formAdd = null;
					// The scheduler connection string is passed only when the scheduler database
					// is usable.
					if (m_bHasCalnoVioConnection)
					{
						formAdd = new FormAddEditAssembly(new FormAddEditAssemblyParameters { Mode = "Add", SchedulerConnString = m_sSchedulerConnString, ParadigmPlusConnString = m_sParadigmPlusConnString });
					}
					else
					{
						formAdd = new FormAddEditAssembly(new FormAddEditAssemblyParameters { Mode = "Add", ParadigmPlusConnString = m_sParadigmPlusConnString });
					}
					if (formAdd.ShowDialog(this) == DialogResult.OK)
					{
						int itemIndex = int.Parse(m_SelNode.Parent.Text.Substring(18, m_SelNode.Parent.Text.Length - 18)) - 1;
						m_oWrappers[itemIndex].CommonAssemblies.Add(formAdd.newBOM);
						AddAssemblyNode(m_SelNode, formAdd.newBOM);
						CreateNewXML();
					}
				}
				else if (m_SelNode.Text.Length > 6 && m_SelNode.Text.Substring(0,6).ToLower() == "window" && ((BomNodeStruct)m_SelNode.Tag).NodeType == BomNodeType.NonAssembly)
				{
					FormAddEditAssembly formAdd = null;
					if (m_bHasCalnoVioConnection)
					{
						formAdd = new FormAddEditAssembly(new FormAddEditAssemblyParameters { Mode = "Add", SchedulerConnString = m_sSchedulerConnString, ParadigmPlusConnString = m_sParadigmPlusConnString });
					}
					else
					{
						formAdd = new FormAddEditAssembly(new FormAddEditAssemblyParameters { Mode = "Add", ParadigmPlusConnString = m_sParadigmPlusConnString });
					}
					if (formAdd.ShowDialog(this) == DialogResult.OK)
					{
						// The group number comes from the grandparent and the window number from
						// the text after 'Window '. For example, 'Window 2' under group 1 means
						// WindowAssemblies[1] of m_oWrappers[0].
						int itemIndex = int.Parse(m_SelNode.Parent.Parent.Text.Substring(18, m_SelNode.Parent.Parent.Text.Length - 18)) - 1;
						int oIndex = int.Parse(m_SelNode.Text.Substring(7, m_SelNode.Text.Length - 7)) - 1;
						m_oWrappers[itemIndex].WindowAssemblies[oIndex].Add(formAdd.newBOM);
						AddAssemblyNode(m_SelNode, formAdd.newBOM);
						CreateNewXML();
					}
				}
				else
				{
					FormAddEditAssembly formAdd = null;
					if (m_bHasCalnoVioConnection)
					{
						formAdd = new FormAddEditAssembly(new FormAddEditAssemblyParameters { Mode = "Add", SchedulerConnString = m_sSchedulerConnString, ParadigmPlusConnString = m_sParadigmPlusConnString });
					}
					else
					{
						formAdd = new FormAddEditAssembly(new FormAddEditAssemblyParameters { Mode = "Add", ParadigmPlusConnString = m_sParadigmPlusConnString });
					}
					
					// Any other node reaching here is an assembly, so the new BOM becomes its
					// child.
					if (formAdd.ShowDialog(this) == DialogResult.OK)
					{
						((BomNodeStruct)m_SelNode.Tag).Bom.Add(formAdd.newBOM);
						AddAssemblyNode(m_SelNode, formAdd.newBOM);
						CreateNewXML();
					}
				}
			}
		}

		/// <summary>
		/// Opens the assembly dialog on the selected BOM and copies the returned values back into
		/// that same object, so the node tag and other references stay valid. The routing is
		/// replaced only when the dialog reports a routing edit. The node label, routing list,
		/// routing ID string and newXML are then refreshed.
		/// </summary>
		private void miEdit_Click(object sender, System.EventArgs e)
		{
			this.treeViewAssemblies.LabelEdit = true;

			if (m_SelNode != null)
			{
				this.treeViewAssemblies.SelectedNode = m_SelNode;
			}
			else
			{
				m_SelNode = this.treeViewAssemblies.SelectedNode;
			}
			if (TreeNodeIsAssembly(m_SelNode))
			{
				BomNodeStruct nodeStruct = (BomNodeStruct)m_SelNode.Tag;
				FormAddEditAssembly formEdit = null;
				if (m_bHasCalnoVioConnection)
				{
					formEdit = new FormAddEditAssembly(new FormAddEditAssemblyParameters { Mode = "Edit", BOM = nodeStruct.Bom, SchedulerConnString = m_sSchedulerConnString, ParadigmPlusConnString = m_sParadigmPlusConnString });
				}
				else
				{
					formEdit = new FormAddEditAssembly(new FormAddEditAssemblyParameters { Mode = "Edit", BOM = nodeStruct.Bom, ParadigmPlusConnString = m_sParadigmPlusConnString });
				}
				if (formEdit.ShowDialog(this) == DialogResult.OK)
				{

					nodeStruct.Bom.Name = formEdit.newBOM.Name;
					nodeStruct.Bom.Value = formEdit.newBOM.Value;
					nodeStruct.Bom.PartNumber = formEdit.newBOM.PartNumber;
					nodeStruct.Bom.WarehouseLocation = formEdit.newBOM.WarehouseLocation;
					nodeStruct.Bom.Description = formEdit.newBOM.Description;
					nodeStruct.Bom.RouteCode = formEdit.newBOM.RouteCode;
					nodeStruct.Bom.Purchased = formEdit.newBOM.Purchased;
					nodeStruct.Bom.SpecialOrder = formEdit.newBOM.SpecialOrder;
					nodeStruct.Bom.Rush = formEdit.newBOM.Rush;
					nodeStruct.Bom.BomAssemblyType = formEdit.newBOM.BomAssemblyType;
					if (formEdit.isEditRouting)
						nodeStruct.Bom.Routing = formEdit.newBOM.Routing;
					m_SelNode.Text = nodeStruct.Bom.Name + " (" + nodeStruct.Bom.BomAssemblyType.ToString() + ") (" + nodeStruct.Bom.PartNumber + ")";

					this.listViewRouting.BeginUpdate();
					this.listViewRouting.Items.Clear();
					for (int i = 0; i < nodeStruct.Bom.Routing.Count; i++)
					{
						int stationNum = i + 1;
						Workstation station = (Workstation)nodeStruct.Bom.Routing[i];
						this.listViewRouting.Items.Add (new ListViewItem(new string[] {stationNum.ToString(), station.ID.ToString(), station.Name, station.CapacityUsed.ToString(), station.Warehouse, station.Resource}));	
					}
					this.listViewRouting.EndUpdate();
					GetUnAvailableWorkstation();
					CreateNewXML();
				}
			}
		}

		/// <summary>
		/// Shows a Yes/No prompt and returns true only for Yes.
		/// </summary>
		private bool UserGivesPermissionToDelete(string objectBeingDeleted)
		{
			return MessageBox.Show(string.Format("Do you want to delete the selected {0}?", objectBeingDeleted), string.Format("Delete {0}", objectBeingDeleted), MessageBoxButtons.YesNo) == DialogResult.Yes;
		}

		/// <summary>
		/// Deletes the selected window or assembly after confirmation. The root, group nodes and
		/// Common are never deleted here.
		/// </summary>
		private void miDelete_Click(object sender, System.EventArgs e)
		{
			if (m_SelNode != null)
			{
				this.treeViewAssemblies.SelectedNode = m_SelNode;
			}
			else
			{
				m_SelNode = this.treeViewAssemblies.SelectedNode;
			}
			if (m_SelNode.Parent != null && m_SelNode.Parent.Text != "LineItemMaster(s)" && m_SelNode.Text.ToLower() != "common")
			{
				// For window nodes, the prompt is shown for 'Windows' too, but only a 'Window N'
				// node is removed.
				if (m_SelNode.Text.ToLower() == "windows" || m_SelNode.Text.Substring(0,6).ToLower() == "window")
				{
					if (UserGivesPermissionToDelete("Window") && m_SelNode.Text.ToLower() != "windows")
					{
						int itemIndex = int.Parse(m_SelNode.Parent.Parent.Text.Substring(18, m_SelNode.Parent.Parent.Text.Length - 18)) - 1;
						MultilevelBomWrapper modMasterWrapper = m_oWrappers[itemIndex];
						// Removes the list at the node's number minus one, so 'Window 2' removes
						// WindowAssemblies[1].
						modMasterWrapper.WindowAssemblies.RemoveAt(int.Parse(m_SelNode.Text.Substring(7, m_SelNode.Text.Length - 7)) - 1);
						TreeNode windowsNode = m_SelNode.Parent;
						isDeleted = true;
						m_SelNode.Remove();
						if(m_SelNode.Text != "Windows")
						{
							this.treeViewAssemblies.SelectedNode = windowsNode;
						}
						// Renumbers the remaining windows from 1, so each label matches its list
						// position again. For example, after deleting Window 2 of 3, the old
						// Window 3 becomes Window 2.
						int totalFound = 1;
						foreach (TreeNode node in this.treeViewAssemblies.SelectedNode.Nodes)
						{
							node.Text = "Window " + totalFound.ToString();
							totalFound++;
						}

						CreateNewXML();
					}
				}
				else
				{
					if (UserGivesPermissionToDelete("Assembly"))
					{
						DeleteTreeViewNode(m_SelNode);
						isDeleted = true;
					}
				}
			}
		}
		#region List View Instruction
		/// <summary>
		/// Appends the dialog's instruction to the selected assembly and adds a matching row at the
		/// end, keeping rows and Instructions at the same positions. Grouping nodes are ignored.
		/// </summary>
		private void miAddInstructions_Click(object sender, System.EventArgs e)
		{
			FormAddEditInstruction formAdd = new FormAddEditInstruction(new FormAddEditInstructionParameters { Mode = FormAddEditInstructionMode.AddAssemblyInstruction, ParadigmPlusConnString = m_sParadigmPlusConnString });
			if (formAdd.ShowDialog(this) == DialogResult.OK)
			{
				BomNodeStruct nodeStruct = (BomNodeStruct)m_SelNode.Tag;
				if (nodeStruct.NodeType == BomNodeType.Assembly)
				{
					nodeStruct.Bom.Instructions.Add(formAdd.newInstructions);
					this.listViewInstructions.BeginUpdate();
					this.listViewInstructions.Items.Add(new ListViewItem(new string[] { formAdd.newInstructions.Name, formAdd.newInstructions.Value, formAdd.newInstructions.InstructionType.ToString() }));
					this.listViewInstructions.EndUpdate();
					CreateNewXML();
				}
			}			
		}
		private void miEditInstructions_Click(object sender, System.EventArgs e)
		{
			if (this.listViewInstructions.SelectedItems.Count != 0)
			{
				BomNodeStruct nodeStruct = (BomNodeStruct)m_SelNode.Tag;
				// The row index is the instruction's index in the BOM.
				MultilevelBomInstruction instr = nodeStruct.Bom.Instructions[listViewInstructions.SelectedItems[0].Index];
				FormAddEditInstruction formEdit = new FormAddEditInstruction(new FormAddEditInstructionParameters { Mode = FormAddEditInstructionMode.EditAssemblyInstruction, Instruction = instr, ParadigmPlusConnString = m_sParadigmPlusConnString });
				if (formEdit.ShowDialog(this) == DialogResult.OK)
				{
					if (nodeStruct.NodeType == BomNodeType.Assembly)
					{
						// Copies the values into the existing instruction object rather than
						// replacing it.
						instr.Name = formEdit.newInstructions.Name;
						instr.Value = formEdit.newInstructions.Value;
						instr.InstructionType = formEdit.newInstructions.InstructionType;
						this.listViewInstructions.BeginUpdate();
						this.listViewInstructions.Items[this.listViewInstructions.SelectedItems[0].Index] = new ListViewItem(new string[] { formEdit.newInstructions.Name, formEdit.newInstructions.Value, formEdit.newInstructions.InstructionType.ToString() });
						this.listViewInstructions.EndUpdate();
						CreateNewXML();
					}//if (nodeStruct.NodeType == BomNodeType.Assembly)
				}//if (formEdit.ShowDialog() == DialogResult.OK)
			}
		}
		/// <summary>
		/// Removes the instruction from the BOM first and then the row at the same selected index.
		/// Both removals read the index before the row is gone.
		/// </summary>
		private void miDeleteInstructions_Click(object sender, System.EventArgs e)
		{
			if (this.listViewInstructions.SelectedItems.Count != 0)
			{
				if (UserGivesPermissionToDelete("Assembly Instruction"))
				{
					((BomNodeStruct)m_SelNode.Tag).Bom.Instructions.RemoveAt(listViewInstructions.SelectedItems[0].Index);
					this.listViewInstructions.BeginUpdate();
					this.listViewInstructions.Items[this.listViewInstructions.SelectedItems[0].Index].Remove();
					this.listViewInstructions.EndUpdate();
					CreateNewXML();
				}
			}
		}
		#endregion

		#region List View Parts
		/// <summary>
		/// The dialog is kept in m_oFormAddEditParts while it is open, so its search requests can
		/// be relayed. It is cleared afterwards.
		/// </summary>
		private void miAddParts_Click(object sender, System.EventArgs e)
		{
			m_oFormAddEditParts = new FormAddEditParts(new FormAddEditPartsParameters { Mode = "Add", ParadigmPlusConnString = m_sParadigmPlusConnString, HasCalnoVioConnection = m_bHasCalnoVioConnection });
			m_oFormAddEditParts.SearchPartNamesButtonClick += this.formAdd_SearchPartNamesButtonClick;
			if (m_oFormAddEditParts.ShowDialog(this) == DialogResult.OK)
			{
				MultilevelBomPart newPart = m_oFormAddEditParts.newPart;
				AddPartToSelectedAssembly(newPart);
			}
			m_oFormAddEditParts = null;
		}

		/// <summary>
		/// Adds the part to the selected assembly's Parts and adds a row at the end. With the
		/// scheduler connection, the assembly's parts are looked up again so the new ID gets
		/// cached. Only special order parts are coloured here. Grouping nodes are ignored.
		/// </summary>
		private void AddPartToSelectedAssembly(MultilevelBomPart newPart)
		{
			BomNodeStruct nodeStruct = (BomNodeStruct)m_SelNode.Tag;
			if (nodeStruct.NodeType == BomNodeType.Assembly)
			{
				nodeStruct.Bom.Parts.Add(newPart);
				ListViewItem lvItem = null;
				if (m_bHasCalnoVioConnection)
				{
					using (SqlConnection conn = new SqlConnection(m_sSchedulerConnString))
					{
						conn.Open();
						FillItemMasterInfo(nodeStruct.Bom, conn);
					}
					var oItemMaster = new ItemMaster();
					if (m_oItemMasters.ContainsKey(newPart.ID))
					{
						m_oItemMasters.TryGetValue(newPart.ID, out oItemMaster);
					}
					if (oItemMaster != null)
					{
						lvItem = new ListViewItem(new string[] { newPart.ID, newPart.Value.ToString(), oItemMaster.UOM, newPart.Description, oItemMaster.Description, GetPartWarehouseDisplayString(newPart.WarehouseLocation) });
					}
					else
					{
						lvItem = new ListViewItem(new string[] { newPart.ID, newPart.Value.ToString(), string.Empty, newPart.Description, string.Empty, GetPartWarehouseDisplayString(newPart.WarehouseLocation) });
					}
				}
				else
				{
					lvItem = new ListViewItem(new string[] { newPart.ID, newPart.Value.ToString(), newPart.Description, GetPartWarehouseDisplayString(newPart.WarehouseLocation) });
				}
				lvItem.Tag = newPart;
				if (newPart.SpecialOrder)
				{
					lvItem.BackColor = Color.DodgerBlue;
				}
				this.listViewParts.BeginUpdate();
				this.listViewParts.Items.Add(lvItem);
				this.listViewParts.EndUpdate();
				CreateNewXML();
			}
		}

		/// <summary>
		/// Copies the dialog values into the existing part, so the row tag and the BOM keep sharing
		/// it. It then refreshes the item master cache and replaces the row at the selected index.
		/// </summary>
		private void miEditParts_Click(object sender, System.EventArgs e)
		{
			if (this.listViewParts.SelectedItems.Count != 0)
			{
				BomNodeStruct nodeStruct = (BomNodeStruct)m_SelNode.Tag;
				MultilevelBomPart editPart = nodeStruct.Bom.Parts[listViewParts.SelectedItems[0].Index];
				m_oFormAddEditParts = new FormAddEditParts(new FormAddEditPartsParameters { Mode = "Edit", Part = editPart, ParadigmPlusConnString = m_sParadigmPlusConnString, HasCalnoVioConnection = m_bHasCalnoVioConnection });
				m_oFormAddEditParts.SearchPartNamesButtonClick += this.formAdd_SearchPartNamesButtonClick;
				if (m_oFormAddEditParts.ShowDialog(this) == DialogResult.OK)
				{
					if (nodeStruct.NodeType == BomNodeType.Assembly)
					{
						editPart.ID = m_oFormAddEditParts.newPart.ID;
						editPart.Value = m_oFormAddEditParts.newPart.Value;
						editPart.Description = m_oFormAddEditParts.newPart.Description;
						editPart.WarehouseLocation = m_oFormAddEditParts.newPart.WarehouseLocation;
						editPart.SpecialOrder = m_oFormAddEditParts.newPart.SpecialOrder;
						editPart.Purchased = m_oFormAddEditParts.newPart.Purchased;
						editPart.Machine = m_oFormAddEditParts.newPart.Machine;
						ListViewItem editItem = null;
						if (m_bHasCalnoVioConnection)
						{
							using (SqlConnection conn = new SqlConnection(m_sSchedulerConnString))
							{
								conn.Open();
								FillItemMasterInfo(nodeStruct.Bom, conn);
							}
							var oItemMaster = new ItemMaster();
							if (m_oItemMasters.ContainsKey(m_oFormAddEditParts.newPart.ID))
							{
								m_oItemMasters.TryGetValue(m_oFormAddEditParts.newPart.ID, out oItemMaster);
							}
							if (oItemMaster != null)
							{
								editItem = new ListViewItem(new string[] { m_oFormAddEditParts.newPart.ID, m_oFormAddEditParts.newPart.Value.ToString(), oItemMaster.UOM, m_oFormAddEditParts.newPart.Description, oItemMaster.Description, m_oFormAddEditParts.newPart.WarehouseLocation });
							}
							else
							{
								editItem = new ListViewItem(new string[] { m_oFormAddEditParts.newPart.ID, m_oFormAddEditParts.newPart.Value.ToString(), string.Empty, m_oFormAddEditParts.newPart.Description, string.Empty, m_oFormAddEditParts.newPart.WarehouseLocation });
							}
						}
						else
						{
							editItem = new ListViewItem(new string[] { m_oFormAddEditParts.newPart.ID, m_oFormAddEditParts.newPart.Value.ToString(), m_oFormAddEditParts.newPart.Description, m_oFormAddEditParts.newPart.WarehouseLocation });
						}
						editItem.Tag = editPart;
						if (m_oFormAddEditParts.newPart.SpecialOrder)
						{
							editItem.BackColor = Color.DodgerBlue;
						}
						this.listViewParts.BeginUpdate();
						this.listViewParts.Items[listViewParts.SelectedItems[0].Index] = editItem;
						this.listViewParts.EndUpdate();
						CreateNewXML();
					}//if (nodeStruct.NodeType == BomNodeType.Assembly)
				}
				m_oFormAddEditParts = null;
			}
		}
		/// <summary>
		/// Passes the dialog's search request to the host's handler only while a part dialog is
		/// open. A non-empty result is given to the dialog and then cleared.
		/// </summary>
		private void formAdd_SearchPartNamesButtonClick(object sender, EventArgs e)
		{
			if (SearchPartNamesButtonClick != null && m_oFormAddEditParts != null)
			{
				SearchPartNamesButtonClick(sender, e);
				if (!string.IsNullOrEmpty(SearchPartNamesResult))
				{
					m_oFormAddEditParts.SearchPartNamesResult = SearchPartNamesResult;
					SearchPartNamesResult = string.Empty;
				}
			}
		}
		/// <summary>
		/// Removes the part from the BOM first and then the row, both at the selected index read
		/// before the row disappears.
		/// </summary>
		private void miDeleteParts_Click(object sender, System.EventArgs e)
		{
			if (this.listViewParts.SelectedItems.Count != 0)
			{
				if (UserGivesPermissionToDelete("Part"))
				{
					((BomNodeStruct)m_SelNode.Tag).Bom.Parts.RemoveAt(listViewParts.SelectedItems[0].Index);
					this.listViewParts.BeginUpdate();
					this.listViewParts.Items[this.listViewParts.SelectedItems[0].Index].Remove();
					this.listViewParts.EndUpdate();
					CreateNewXML();
				}
			}
		}
		#endregion
		
		#region List View Part Instructions
		/// <summary>
		/// Adds the instruction to the part stored in the selected row's tag. It then shows the
		/// instruction through AddNewPartInstruction, so the full text is stored too.
		/// </summary>
		private void miAddPartInstructions_Click(object sender, System.EventArgs e)
		{
			if (this.listViewParts.SelectedItems.Count != 0)
			{
				FormAddEditInstruction formAdd = new FormAddEditInstruction(new FormAddEditInstructionParameters { Mode = FormAddEditInstructionMode.AddPartInstruction, ParadigmPlusConnString = m_sParadigmPlusConnString });
				if (formAdd.ShowDialog(this) == DialogResult.OK)
				{
					MultilevelBomPart part = (MultilevelBomPart)this.listViewParts.SelectedItems[0].Tag;
					part.Instructions.Add(formAdd.newInstructions);
					this.listViewPartInstructions.BeginUpdate();
					AddNewPartInstruction(formAdd.newInstructions);
					this.listViewPartInstructions.EndUpdate();
					CreateNewXML();
				}
			}
		}
		
		/// <summary>
		/// Both a part and one of its instructions must be selected. The instruction row index is
		/// its index in part.Instructions.
		/// </summary>
		private void miEditPartInstructions_Click(object sender, System.EventArgs e)
		{
			if (this.listViewParts.SelectedItems.Count != 0 && this.listViewPartInstructions.SelectedItems.Count != 0)
			{
				MultilevelBomPart part = (MultilevelBomPart)this.listViewParts.SelectedItems[0].Tag;
				MultilevelBomInstruction instr = part.Instructions[listViewPartInstructions.SelectedItems[0].Index];
				FormAddEditInstruction formEdit = new FormAddEditInstruction(new FormAddEditInstructionParameters { Mode = FormAddEditInstructionMode.EditPartInstruction, Instruction = instr, ParadigmPlusConnString = m_sParadigmPlusConnString });
				if (formEdit.ShowDialog(this) == DialogResult.OK)
				{
					instr.Name = formEdit.newInstructions.Name;
					instr.Value = formEdit.newInstructions.Value;
					instr.InstructionType = formEdit.newInstructions.InstructionType;
					this.listViewPartInstructions.BeginUpdate();
					UpdatePartInstruction(listViewPartInstructions.SelectedItems[0].Index, formEdit.newInstructions);
					this.listViewPartInstructions.EndUpdate();
					CreateNewXML();
				}//if (formEdit.ShowDialog() == DialogResult.OK)
			}//if (this.listViewParts.SelectedItems.Count != 0 && this.listViewPartInstructions.SelectedItems.Count != 0)
		}

		/// <summary>
		/// Removes the instruction from the part, then the stored text, then the row. The stored
		/// text goes before the row because removing the selected row empties SelectedItems, whose
		/// index both removals read.
		/// </summary>
		private void miDeletePartInstructions_Click(object sender, System.EventArgs e)
		{
			if (this.listViewPartInstructions.SelectedItems.Count != 0)
			{
				if (UserGivesPermissionToDelete("Part Instruction"))
				{
					MultilevelBomPart part = (MultilevelBomPart)this.listViewParts.SelectedItems[0].Tag;
					part.Instructions.RemoveAt(listViewPartInstructions.SelectedItems[0].Index);
					this.listViewPartInstructions.BeginUpdate();
					m_oFullPartInstructionData.RemoveAt(listViewPartInstructions.SelectedItems[0].Index);
					this.listViewPartInstructions.Items[this.listViewPartInstructions.SelectedItems[0].Index].Remove();
					this.listViewPartInstructions.EndUpdate();
					CreateNewXML();
				}
			}
		}
		#endregion

		#region Routings
		/// <summary>
		/// Appends the chosen workstation and sets RouteCode to 'Undefined', as every routing
		/// change here does. It then rebuilds the list and refreshes the routing ID string.
		/// </summary>
		private void miAddRoutings_Click(object sender, System.EventArgs e)
		{
			FormAddEditRouting formAdd = new FormAddEditRouting("Add", this.unAvailableWorkstation, this.m_sSchedulerConnString);
			if (formAdd.ShowDialog(this) == DialogResult.OK)
			{
				BomNodeStruct nodeStruct = (BomNodeStruct)m_SelNode.Tag;
				nodeStruct.Bom.Routing.Add(formAdd.newWorkstation);
				nodeStruct.Bom.RouteCode = "Undefined";
				this.listViewRouting.BeginUpdate();
				this.listViewRouting.Items.Clear();
				int stationNum;
				Workstation station;
				for (int i = 0; i < nodeStruct.Bom.Routing.Count; i++)
				{
					stationNum = i + 1;
					station = (Workstation)nodeStruct.Bom.Routing[i];
					// Stations with a negative ID get no row, while the shown number keeps
					// counting by list position.
					if (station != null && station.ID > (-1))
					{
						this.listViewRouting.Items.Add(new ListViewItem(new string[] { stationNum.ToString(), station.ID.ToString(), station.Name, station.CapacityUsed.ToString(), station.Warehouse, station.Resource }));
					}
				}
				this.listViewRouting.EndUpdate();
				GetUnAvailableWorkstation();
				CreateNewXML();
			}
		}

		/// <summary>
		/// Edits only when the dialog allows continuing and the chosen workstation ID differs from
		/// the old one. The existing station object is updated field by field and the list is
		/// rebuilt.
		/// </summary>
		private void miEditRoutings_Click(object sender, System.EventArgs e)
		{
			if (this.listViewRouting.SelectedItems.Count != 0)
			{
				BomNodeStruct nodeStruct = (BomNodeStruct)m_SelNode.Tag;
				FormAddEditRouting formEdit = new FormAddEditRouting("Edit", this.unAvailableWorkstation, (Workstation)nodeStruct.Bom.Routing[listViewRouting.SelectedItems[0].Index], this.m_sSchedulerConnString);
				if (formEdit.isContinue)
				{
					if (formEdit.ShowDialog(this) == DialogResult.OK)
					{
						if (formEdit.oldWorkstation.ID != formEdit.newWorkstation.ID)
						{
							Workstation station = (Workstation)nodeStruct.Bom.Routing[listViewRouting.SelectedItems[0].Index];
							nodeStruct.Bom.RouteCode = "Undefined";
							station.ID = formEdit.newWorkstation.ID;
							station.Name = formEdit.newWorkstation.Name;
							station.CapacityUsed = formEdit.newWorkstation.CapacityUsed;
							station.Description = formEdit.newWorkstation.Description;
							station.UseAssemblyCount = formEdit.newWorkstation.UseAssemblyCount;
							station.Dept = formEdit.newWorkstation.Dept;
							station.Center = formEdit.newWorkstation.Center;
							station.Machine = formEdit.newWorkstation.Machine;
							this.listViewRouting.BeginUpdate();
							this.listViewRouting.Items.Clear();
							for (int i = 0; i < nodeStruct.Bom.Routing.Count; i++)
							{
								int stationNum = i + 1;
								station = (Workstation)nodeStruct.Bom.Routing[i];
								this.listViewRouting.Items.Add(new ListViewItem(new string[] { stationNum.ToString(), station.ID.ToString(), station.Name, station.CapacityUsed.ToString(), station.Warehouse, station.Resource }));
							}
							this.listViewRouting.EndUpdate();
							GetUnAvailableWorkstation();
							CreateNewXML();
						}
					}
				}
			}//if (this.listViewRouting.SelectedItems.Count != 0)
		}

		/// <summary>
		/// Asks twice, once generically and once naming the station; the station is removed only
		/// after two Yes answers.
		/// </summary>
		private void miDeleteRoutings_Click(object sender, System.EventArgs e)
		{
			if (this.listViewRouting.SelectedItems.Count != 0)
			{
				if (UserGivesPermissionToDelete("Routing"))
				{
					BomNodeStruct nodeStruct = (BomNodeStruct)m_SelNode.Tag;
					Workstation station = (Workstation)nodeStruct.Bom.Routing[listViewRouting.SelectedItems[0].Index];
					if(ZALDETIABox.Show(CommonLibraryResources.Strings.AreYouSureYouWantToDelete + station.Name + CommonLibraryResources.Strings.FromThisRouting,CommonLibraryResources.Strings.DeleteWorkcenter,MessageBoxButtons.YesNo)== DialogResult.Yes)
					{
						nodeStruct.Bom.Routing.RemoveAt(listViewRouting.SelectedItems[0].Index);
						nodeStruct.Bom.RouteCode = "Undefined";
						this.listViewRouting.BeginUpdate();
						this.listViewRouting.Items.Clear();
						for (int i = 0; i < nodeStruct.Bom.Routing.Count; i++)
						{
							int stationNum = i + 1;
							station = (Workstation)nodeStruct.Bom.Routing[i];
							this.listViewRouting.Items.Add (new ListViewItem(new string[] {stationNum.ToString(), station.ID.ToString(), station.Name, station.CapacityUsed.ToString(), station.Warehouse, station.Resource}));	
						}
						this.listViewRouting.EndUpdate();
						CreateNewXML();
						GetUnAvailableWorkstation();
					}
				}
			}
		}
		#endregion

		/// <summary>
		/// Runs as the tree menu opens. It selects the node that was pressed, which refreshes the
		/// detail lists through AfterSelect. It then sets the history items: instruction and part
		/// history appear only for assemblies, and the log and merged history appear whenever the
		/// node has a history. In edit mode, items 0 to 4 (add, edit, delete, copy, paste) are
		/// shown by node kind.
		/// </summary>
		private void CheckPopUp(object send, System.EventArgs e)
		{
			if (m_SelNode != null)
			{
				this.treeViewAssemblies.SelectedNode = m_SelNode;
			}
			else
			{
				m_SelNode = this.treeViewAssemblies.SelectedNode;
			}
			miAssemblyInstructionHistory.Visible = false;
			miAssemblyPartHistory.Visible = false;
			miAssemblyViewHistoryLog.Visible = false;
			miAssemblyViewAllHistory.Visible = false;
			if (m_SelNode != null && m_SelNode.Tag is BomNodeStruct)
			{
				BomNodeStruct nodeStruct = (BomNodeStruct)m_SelNode.Tag;
				bool isAssembly = nodeStruct.Bom != null;
				bool hasHistory = nodeStruct.History != null;
				miAssemblyInstructionHistory.Visible = isAssembly;
				// Each history item is enabled only when its history has at least one entry.
				miAssemblyInstructionHistory.Enabled = isAssembly && nodeStruct.Bom.Instructions.ScriptHistory.Count > 0;
				miAssemblyPartHistory.Visible = isAssembly;
				miAssemblyPartHistory.Enabled = isAssembly && nodeStruct.Bom.Parts.ScriptHistory.Count > 0;
				miAssemblyViewHistoryLog.Visible = isAssembly || hasHistory;
				miAssemblyViewHistoryLog.Enabled = ( isAssembly || hasHistory ) && nodeStruct.History.ScriptHistory.Count > 0;
				miAssemblyViewAllHistory.Visible = isAssembly || hasHistory;
			}
			if (b_isEditable)
			{
				// The root and group nodes get no edit items.
				if (m_SelNode.Parent == null || m_SelNode.Parent.Text.ToLower() == "lineitemmaster(s)")
				{
					this.MenuTreeview.MenuItems[0].Visible = false;
					this.MenuTreeview.MenuItems[1].Visible = false;
					this.MenuTreeview.MenuItems[2].Visible = false;
					this.MenuTreeview.MenuItems[3].Visible = false;
					this.MenuTreeview.MenuItems[4].Visible = false;
				}
				else if (m_SelNode.Text.ToLower() == "windows")
				{
					this.MenuTreeview.MenuItems[0].Text = CommonLibraryResources.Strings.AddWindow;
					this.MenuTreeview.MenuItems[0].Visible = true;
					this.MenuTreeview.MenuItems[1].Visible = false;
					this.MenuTreeview.MenuItems[2].Visible = false;
					this.MenuTreeview.MenuItems[3].Visible = false;
					this.MenuTreeview.MenuItems[4].Visible = false;
				}
				else if (m_SelNode.Text.Length > 7 && m_SelNode.Text.Substring(0, 7).ToLower() == "window ")
				{
					// 'Window N' nodes get add assembly, delete window and paste.
					this.MenuTreeview.MenuItems[0].Text = string.Format (CommonLibraryResources.Strings.AddAssemblyTo, m_SelNode.Text);
					this.MenuTreeview.MenuItems[0].Visible = true;
					this.MenuTreeview.MenuItems[1].Visible = false;
					this.MenuTreeview.MenuItems[2].Visible = true;			
					this.MenuTreeview.MenuItems[2].Text = string.Format(CommonLibraryResources.Strings.DeleteNode, m_SelNode.Text);
					this.MenuTreeview.MenuItems[3].Visible = false;
					this.MenuTreeview.MenuItems[4].Visible = true;
				}
				else if (m_SelNode.Text.ToLower() == "common")
				{
					// 'Common' gets add assembly and paste.
					this.MenuTreeview.MenuItems[0].Text = CommonLibraryResources.Strings.AddAssemblyTreeOption;
					this.MenuTreeview.MenuItems[0].Visible = true;
					this.MenuTreeview.MenuItems[1].Visible = false;
					this.MenuTreeview.MenuItems[2].Visible = false;
					this.MenuTreeview.MenuItems[3].Visible = false;
					this.MenuTreeview.MenuItems[4].Visible = true;
				}
				else
				{
					// Assembly nodes get every edit item.
					this.MenuTreeview.MenuItems[0].Text = CommonLibraryResources.Strings.AddAssemblyTreeOption;
					this.MenuTreeview.MenuItems[1].Text = CommonLibraryResources.Strings.EditAssemblyTreeOption;
					this.MenuTreeview.MenuItems[2].Text = CommonLibraryResources.Strings.DeleteAssemblyTreeOption;					
					this.MenuTreeview.MenuItems[0].Visible = true;
					this.MenuTreeview.MenuItems[1].Visible = true;
					this.MenuTreeview.MenuItems[2].Visible = true;
					this.MenuTreeview.MenuItems[3].Visible = true;
					this.MenuTreeview.MenuItems[4].Visible = true;
				}
			}
		}

		/// <summary>
		/// Add is always offered; edit and delete need a selected instruction.
		/// </summary>
		private void CheckInstructionPopup(object send, System.EventArgs e)
		{
			if (b_isEditable)
			{
				if (this.listViewInstructions.SelectedItems.Count > 0)
				{
					this.MenuInstructions.MenuItems[0].Visible = true;
					this.MenuInstructions.MenuItems[1].Visible = true;
					this.MenuInstructions.MenuItems[2].Visible = true;
				}
				else
				{
					this.MenuInstructions.MenuItems[0].Visible = true;
					this.MenuInstructions.MenuItems[1].Visible = false;
					this.MenuInstructions.MenuItems[2].Visible = false;
				}
			}
		}

		/// <summary>
		/// History is shown only when the selected part's instructions have history entries. In
		/// edit mode, add is always shown, while edit, copy and delete need a selection. Item 3,
		/// paste, is left to RefreshPasteMenuOptions.
		/// </summary>
		private void CheckPartPopup(object send, System.EventArgs e)
		{
			miPartsViewHistory.Visible = false;
			if ( listViewParts.SelectedItems.Count > 0 )
			{
				MultilevelBomPart part = listViewParts.SelectedItems[0].Tag as MultilevelBomPart;
				if ( part != null && part.Instructions.ScriptHistory.Count > 0 )
				{
					miPartsViewHistory.Visible = true;
				}
			}
			if (b_isEditable)
			{
				if (this.listViewParts.SelectedItems.Count > 0)
				{
					this.MenuParts.MenuItems[0].Visible = true;
					this.MenuParts.MenuItems[1].Visible = true;
					this.MenuParts.MenuItems[2].Visible = true;
					this.MenuParts.MenuItems[4].Visible = true;
				}
				else
				{
					this.MenuParts.MenuItems[0].Visible = true;
					this.MenuParts.MenuItems[1].Visible = false;
					this.MenuParts.MenuItems[2].Visible = false;
					this.MenuParts.MenuItems[4].Visible = false;
				}
			}
		}

		/// <summary>
		/// Nothing is offered without a selected part, since new instructions attach to that part.
		/// </summary>
		private void CheckPartInstructionPopup(object send, System.EventArgs e)
		{
			if (b_isEditable)
			{
				if (this.listViewParts.SelectedItems.Count > 0)
				{
					if (this.listViewPartInstructions.SelectedItems.Count > 0)
					{
						this.MenuPartInstructions.MenuItems[0].Visible = true;
						this.MenuPartInstructions.MenuItems[1].Visible = true;
						this.MenuPartInstructions.MenuItems[2].Visible = true;
					}
					else
					{
						this.MenuPartInstructions.MenuItems[0].Visible = true;
						this.MenuPartInstructions.MenuItems[1].Visible = false;
						this.MenuPartInstructions.MenuItems[2].Visible = false;
					}
				}
				else
				{
					this.MenuPartInstructions.MenuItems[0].Visible = false;
					this.MenuPartInstructions.MenuItems[1].Visible = false;
					this.MenuPartInstructions.MenuItems[2].Visible = false;
				}
			}
		}

		private void CheckRoutingPopup(object send, System.EventArgs e)
		{
			if (b_isEditable)
			{
				if (this.listViewRouting.SelectedItems.Count > 0)
				{
					this.MenuRoutings.MenuItems[0].Visible = true;
					this.MenuRoutings.MenuItems[1].Visible = true;
					this.MenuRoutings.MenuItems[2].Visible = true;
				}
				else
				{
					this.MenuRoutings.MenuItems[0].Visible = true;
					this.MenuRoutings.MenuItems[1].Visible = false;
					this.MenuRoutings.MenuItems[2].Visible = false;
				}
			}
		}

        /// <summary>
        /// Records the node under the pointer for the next menu handler; a press on empty space
        /// gives null.
        /// </summary>
        private void treeViewAssemblies_MouseDown(object sender, MouseEventArgs e)
        {
            m_SelNode = treeViewAssemblies.GetNodeAt(e.X, e.Y);
        }
		#region Menu Item Events
		/// <summary>
		/// Shows the node's own history. For an assembly this is the BOM's history; for grouping
		/// nodes it is the list or composite set when the tree was built.
		/// </summary>
		private void miViewHistoryLog_Click(object sender, EventArgs e)
		{
			if (treeViewAssemblies.SelectedNode != null && treeViewAssemblies.SelectedNode.Tag is BomNodeStruct)
			{
				BomNodeStruct nodeStruct = (BomNodeStruct)treeViewAssemblies.SelectedNode.Tag;
				if (nodeStruct.History != null)
				{
					var pkForm = new PkScriptHistoryViewer(ParentForm.Icon);
					pkForm.Initialize( nodeStruct.History.ScriptHistory );
					pkForm.ShowDialog(ParentForm);
				}
			}
		}

		/// <summary>
		/// Does the same as the handler above, using the merged history.
		/// </summary>
		private void miViewAllHistory_Click(object sender, EventArgs e)
		{
			if (treeViewAssemblies.SelectedNode != null && treeViewAssemblies.SelectedNode.Tag is BomNodeStruct)
			{
				BomNodeStruct nodeStruct = (BomNodeStruct)treeViewAssemblies.SelectedNode.Tag;
				if (nodeStruct.History != null)
				{
					var pkForm = new PkScriptHistoryViewer(ParentForm.Icon);
					pkForm.Initialize( nodeStruct.History.GetMergedScriptHistory() );
					pkForm.ShowDialog(ParentForm);
				}
			}
		}

		private void miPartsViewHistory_Click(object sender, EventArgs e)
		{
			if ( listViewParts.SelectedItems.Count > 0 )
			{
				MultilevelBomPart part = listViewParts.SelectedItems[0].Tag as MultilevelBomPart;
				if ( part != null )
				{
					var pkForm = new PkScriptHistoryViewer(ParentForm.Icon);
					pkForm.Initialize( part.Instructions.ScriptHistory );
					pkForm.ShowDialog(ParentForm);
				}
			}
		}

		private void miAssemblyInstructionHistory_Click(object sender, EventArgs e)
		{
			if (treeViewAssemblies.SelectedNode != null && treeViewAssemblies.SelectedNode.Tag is BomNodeStruct)
			{
				BomNodeStruct nodeStruct = (BomNodeStruct)treeViewAssemblies.SelectedNode.Tag;
				if (nodeStruct.Bom != null)
				{
					var pkForm = new PkScriptHistoryViewer(ParentForm.Icon);
					pkForm.Initialize(nodeStruct.Bom.Instructions.ScriptHistory);
					pkForm.ShowDialog(ParentForm);
				}
			}
		}

		private void miAssemblyPartHistory_Click(object sender, EventArgs e)
		{
			if (treeViewAssemblies.SelectedNode != null && treeViewAssemblies.SelectedNode.Tag is BomNodeStruct)
			{
				BomNodeStruct nodeStruct = (BomNodeStruct)treeViewAssemblies.SelectedNode.Tag;
				if (nodeStruct.Bom != null)
				{
					var pkForm = new PkScriptHistoryViewer(ParentForm.Icon);
					pkForm.Initialize(nodeStruct.Bom.Parts.ScriptHistory);
					pkForm.ShowDialog(ParentForm);
				}
			}
		}
		#endregion

        /// <summary>
        /// Collapsing can move the selection. If it moved to another node, the lists are refreshed
        /// for that node.
        /// </summary>
        private void tsbtnCollapseAllAssemblies_Click(object sender, EventArgs e)
        {
            var currentlySelectedNode = treeViewAssemblies.SelectedNode;
            treeViewAssemblies.CollapseAll();
			if ( currentlySelectedNode != null 
					&& treeViewAssemblies.SelectedNode != null 
					&& !ReferenceEquals(currentlySelectedNode,treeViewAssemblies.SelectedNode))
			{
				UpdateBOMInfoForSelectedTreeNode(treeViewAssemblies.SelectedNode);
			}

        }

        private void tsbtnExpandAllAssemblies_Click(object sender, EventArgs e)
        {
            var currentlySelectedNode = treeViewAssemblies.SelectedNode;
            treeViewAssemblies.ExpandAll();
			if ( currentlySelectedNode != null 
					&& treeViewAssemblies.SelectedNode != null 
					&& !ReferenceEquals(currentlySelectedNode,treeViewAssemblies.SelectedNode))
			{
				UpdateBOMInfoForSelectedTreeNode(treeViewAssemblies.SelectedNode);
			}
		}

        /// <summary>
        /// Judges by the text of m_SelNode and its parent. The root, group nodes, 'Windows',
        /// 'Common' and any text starting with 'window' count as grouping nodes.
        /// </summary>
        private bool TreeNodeIsAssembly(TreeNode nodeToCheck)
        {
            if (m_SelNode.Parent == null || m_SelNode.Parent.Text == "LineItemMaster(s)" || m_SelNode.Text.ToLower() == "windows" || m_SelNode.Text.ToLower() == "common" || m_SelNode.Text.Substring(0, 6).ToLower() == "window")
            {
                return false;
            }
            else
            {
                return true;
            }
        }

        private void ClearCopyBuffer()
        {
            m_sCopyBuffer = null;
        }
        /// <summary>
        /// Part paste needs a buffered part. Assembly paste needs clipboard text that loads as a
        /// MultilevelBom, which is checked by parsing it now.
        /// </summary>
        private void RefreshPasteMenuOptions()
        {
            miPastePart.Enabled = !string.IsNullOrEmpty(m_sCopyBuffer);
            MultilevelBom assembly;
            miPasteAssembly.Enabled = ClipboardContainsAssembly(out assembly);
        }
        private void miCopyAssembly_Click(object sender, EventArgs e)
        {
            CopySelectedAssembly();
        }

        private void miPasteAssembly_Click(object sender, EventArgs e)
        {
            PasteAssembly();
        }

        /// <summary>
        /// On the root, clipboard XML for the whole model replaces m_oWrappers and the tree is
        /// rebuilt. Elsewhere, a clipboard assembly is added the same way miAdd_Click adds one. Any
        /// exception shows a single error message.
        /// </summary>
        private void PasteAssembly()
        {
            try
            {
                if (m_SelNode != null)
                {
                    this.treeViewAssemblies.SelectedNode = m_SelNode;
                }
                else
                {
                    m_SelNode = this.treeViewAssemblies.SelectedNode;
                }
                MultilevelBom assemblyBeingPasted;
                if (m_SelNode.Parent == null && m_SelNode.Text == "LineItemMaster(s)")
                {
                    List<MultilevelBomWrapper> wrappersBeingPasted;
                    if (ClipboardContainsMultiLevelBom(out wrappersBeingPasted))
                    {
                        // Pasted wrappers take the current LineItemIDs position by position, and
                        // any extras get new GUIDs. With two current wrappers and three pasted,
                        // the third gets a GUID. With three current and two pasted, the third
                        // current wrapper is dropped.
                        for (int i = 0;(i < m_oWrappers.Count && i < wrappersBeingPasted.Count);i++)
                        {
                            wrappersBeingPasted[i].LineItemID = m_oWrappers[i].LineItemID;
                        }
                        for (int i = m_oWrappers.Count;i < wrappersBeingPasted.Count;i++)
                        {
                            wrappersBeingPasted[i].LineItemID = System.Guid.NewGuid().ToString(); ;
                        }
                        m_oWrappers = wrappersBeingPasted;
                        Initialize();
                    }
                }
                else if (ClipboardContainsAssembly(out assemblyBeingPasted))
                {
                    if (m_SelNode.Text.ToLower() == "common" && ((BomNodeStruct)m_SelNode.Tag).NodeType == BomNodeType.NonAssembly)
                    {
                        int itemIndex = int.Parse(m_SelNode.Parent.Text.Substring(18, m_SelNode.Parent.Text.Length - 18)) - 1;
                        m_oWrappers[itemIndex].CommonAssemblies.Add(assemblyBeingPasted);

                    }
                    else if (m_SelNode.Text.Length > 6 && m_SelNode.Text.Substring(0, 6).ToLower() == "window" && ((BomNodeStruct)m_SelNode.Tag).NodeType == BomNodeType.NonAssembly)
                    {
                        int itemIndex = int.Parse(m_SelNode.Parent.Parent.Text.Substring(18, m_SelNode.Parent.Parent.Text.Length - 18)) - 1;
                        int oIndex = int.Parse(m_SelNode.Text.Substring(7, m_SelNode.Text.Length - 7)) - 1;
                        m_oWrappers[itemIndex].WindowAssemblies[oIndex].Add(assemblyBeingPasted);
                    }
                    else
                    {
                        ((BomNodeStruct)m_SelNode.Tag).Bom.Add(assemblyBeingPasted);
                    }
                    AddAssemblyNode(m_SelNode, assemblyBeingPasted);
                    CreateNewXML();
                }
            }
            catch
            {
                MessageBox.Show("There was a problem while pasting the assembly.  Please try copying and pasting the assembly again.", "Error Pasting Assembly");
            }
        }

        /// <summary>
        /// The buffer is cleared first, so copying with no selected part disables part paste.
        /// </summary>
        private void miCopyPart_Click(object sender, EventArgs e)
        {
            ClearCopyBuffer();
            if (this.listViewParts.SelectedItems.Count != 0)
            {
                MultilevelBomPart editPart = ((BomNodeStruct)m_SelNode.Tag).Bom.Parts[listViewParts.SelectedItems[0].Index];
                m_sCopyBuffer = editPart.GetSerialization();
            }
            RefreshPasteMenuOptions();
        }

        /// <summary>
        /// Loads a fresh object from the buffer, so repeated pastes give separate parts, each with
        /// 'Copy of ' before its ID; for example, 'P100' becomes 'Copy of P100'. An empty buffer or
        /// a load failure shows the error message.
        /// </summary>
        private void miPastePart_Click(object sender, EventArgs e)
        {
            bool error = false;
            try
            {
                if (!string.IsNullOrEmpty(m_sCopyBuffer))
                {
                    MultilevelBomPart pastePart = new MultilevelBomPart();
                    pastePart.LoadSerialization(m_sCopyBuffer);
                    pastePart.ID = "Copy of " + pastePart.ID;
                    AddPartToSelectedAssembly(pastePart);
                    CreateNewXML();
                }
                else
                {
                    error = true;
                }
            }
            catch
            {
                error = true;
            }
            if (error)
            {
                MessageBox.Show("There was a problem while pasting the part.  Please try copying and pasting the part again.", "Error Pasting Part");
            }
        }

		/// <summary>
		/// Obtain dictionary of key = branch code, value = branch name from BRANCHES table
		/// This table is used by the Scheduler for the WarehouseLocation on the brics.BOM.PART table
		/// </summary>
		public Dictionary<string, string> GetLocationCodesAndNames()
		{
			// Rows with a null name or code are skipped. Codes are upper-cased, and the first name
			// found for each code is kept.
			var locationCodesToNames = new Dictionary<string, string>();
			using (var conn = new SqlConnection(m_sSchedulerConnString))
			{
				conn.Open();
				const string sql = @"SELECT Name, BranchCode FROM Branches";
				using ( var cmd = new SqlCommand(sql, conn) )
				{
					cmd.CommandType = CommandType.Text;
					cmd.CommandTimeout = 540;
					using ( var reader = cmd.ExecuteReader() )
					{
						while (reader.Read())
						{
							if ( reader["Name"] != DBNull.Value && reader["BranchCode"] != DBNull.Value )
							{
								var branchCode = reader["BranchCode"].ToString().ToUpper();
								var branchName = reader["Name"].ToString();
								if ( !locationCodesToNames.ContainsKey(branchCode) )
								{
									locationCodesToNames.Add(branchCode,branchName);
								}
							}
						}
					}
				}
			}
			return locationCodesToNames;
		}

		/// <summary>
		/// Return Display string: Name (BranchCode) or default LocationCode value if
		/// a matching BranchCode value is not found in dLocationCodesToNames.
		/// </summary>
		/// <param name="locationCode"></param>
		/// <returns></returns>
		private string GetPartWarehouseDisplayString(string locationCode)
		{
			// The lookup uses the upper-cased code, but the original text is shown. For example,
			// code 'wh1' with branch 'WH1' named 'Main' shows 'Main (wh1)'. Unknown codes show as
			// given.
			var locCode = locationCode.ToUpper();
			string warehouseValue;
			if (m_dLocationCodesToNames != null && m_dLocationCodesToNames.ContainsKey(locCode))
			{
				warehouseValue = string.Format("{0} ({1})", m_dLocationCodesToNames[locCode], locationCode);
			}
			else
			{
				warehouseValue = locationCode;
			}
			return warehouseValue;
		}

        private void tsbCopy_Click(object sender, EventArgs e)
        {
            CopySelectedAssembly();
        }

        /// <summary>
        /// Assembly nodes put their BOM serialization on the system clipboard. The root rewrites
        /// newXML and puts the whole model there. Other nodes copy nothing. The paste items are
        /// refreshed in every case.
        /// </summary>
        private void CopySelectedAssembly()
        {
            if (m_SelNode != null)
            {
                this.treeViewAssemblies.SelectedNode = m_SelNode;
            }
            else
            {
                m_SelNode = this.treeViewAssemblies.SelectedNode;
            }
            if (TreeNodeIsAssembly(m_SelNode))
            {
                Clipboard.SetText(((BomNodeStruct)m_SelNode.Tag).Bom.GetSerialization());
            }
            else if (m_SelNode.Parent == null && m_SelNode.Text == "LineItemMaster(s)")
            {
                CreateNewXML();
                Clipboard.SetText(this.newXML);
            }
            RefreshPasteMenuOptions();
        }

        private void tsbPaste_Click(object sender, EventArgs e)
        {
            PasteAssembly();
        }

        /// <summary>
        /// Returns true only for non-empty clipboard text that LoadSerialization accepts. Any
        /// exception gives false with a null assembly.
        /// </summary>
        private static bool ClipboardContainsAssembly(out MultilevelBom oAssembly)
        {
            bool retVal = false;
            oAssembly = null;
            try
            {
                string sClipboardContents = Clipboard.GetText();
                if (!string.IsNullOrEmpty(sClipboardContents))
                {
                    MultilevelBom pasteAssembly = new MultilevelBom();
                    pasteAssembly.LoadSerialization(sClipboardContents);
                    oAssembly = pasteAssembly;
                    retVal = true;
                }

            }
            catch
            {
                //xml wasn't valid, so just leave it to do nothing
                return false;
            }
            return retVal;
        }

        /// <summary>
        /// Returns true when the text parses into at least one wrapper; parse errors give false.
        /// </summary>
        private static bool ClipboardContainsMultiLevelBom(out List<MultilevelBomWrapper> oWrappers)
        {
            bool retVal = false;
            oWrappers = null;
            try
            {
                string sClipboardContents = Clipboard.GetText();
                if (!string.IsNullOrEmpty(sClipboardContents))
                {
                    oWrappers = MultilevelBom.GetMultilevelBillOfMaterialsForLine(sClipboardContents);
                    if (oWrappers.Count > 0)
                    {
                        retVal = true;
                    }

                }

            }
            catch
            {
                //xml wasn't valid, so just leave it to do nothing
                return false;
            }
            return retVal;
        }
	}
}
