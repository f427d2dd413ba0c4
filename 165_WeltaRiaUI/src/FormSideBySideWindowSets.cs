/*
 * Lets the user build a custom-mulled window group by laying window sets out on a resizable grid,
 * then turns that layout into window sets, mulls and offsets on the group. Tree nodes dragged onto
 * selected grid cells are recorded in alWindowSets as WindowSetGridInfo entries, and their cells
 * are labelled and locked. Clicking cells refilters the product tree by what is already placed
 * beside the selection. Grid rows count from the top while model GridPosition rows count from the
 * bottom, so every conversion between them uses Rows - (row + 1). Pressing Next checks that a unit
 * covers model position 0,0, then CreateWindowSets discards the group's old sets and rebuilds
 * everything from alWindowSets before the dialog closes with OK.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using WeltaRia.Data;
using ZALDETIA;
using ZALDETIA.CommonLibrary;

using WeltaRia.BusinessLogic;

using System.Windows.Forms.Integration;
using Message = System.Windows.Forms.Message;

namespace WeltaRia.UI
{
	/// <summary>
	/// Summary description for FormSideBySideWindowSets.
	/// </summary>
	public class FormSideBySideWindowSets : System.Windows.Forms.Form
	{
        /// <summary> 
        /// for F1 help
        /// </summary>
        private System.Windows.Forms.HelpProvider hpHelpProvider;

        /// <summary>
        /// the help file
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";

        /// <summary>
        /// help file topic
        /// </summary>
        private const string HELP_FILE_TOPIC = "CenterPoint/Window_and_Door_Configurator/Side_by_Side_Form.htm";

		/// <summary>
		/// Window set ID most recently placed or loaded; zaldetiaGrid_CellsLocked labels cells with
		/// its name, so it is set before cells are locked.
		/// </summary>
		private int m_iWindowSetID;
		/// <summary>
		/// The window group being edited; VerifyWindowGroup may replace it with a new group for
		/// another brand, which WindowGroup then returns.
		/// </summary>
		private AWindowGroup oWG;
		private ParadigmPlusAppConfig oAppConfig;
		/// <summary>
		/// One placed window set: the grid cells it covers (grid coordinates, row 0 at the top),
		/// its window set ID and its answered layout questions.
		/// </summary>
		private class WindowSetGridInfo
		{
			public int WindowSetID;
            public Guid ID;
			public CellCollection Cells;
			/// <summary>
			/// Cloned from the set when loaded, or taken from the layout dialog when dropped;
			/// CreateWindowSets copies these answers into a fresh window set.
			/// </summary>
			public QuestionList LayoutQuestions;
			public WindowSetGridInfo()
			{
				this.WindowSetID = 0;
                this.ID = Guid.Empty;
				this.Cells = new CellCollection();
			}
		}

		/// <summary>
		/// NumericUpDown that discards mouse-wheel messages, so scrolling over a size box cannot
		/// change the grid size and set off the clearing prompt in WidthChanged or HeightChanged.
		/// </summary>
		private class NumericUpDownIGNORESCROLLWHEEL : NumericUpDown
		{
			protected override void WndProc(ref Message m) 
			{
				// 522 is the Win32 WM_MOUSEWHEEL message; returning before base.WndProc means the
				// control never sees it.
				if(m.Msg == 522) //cancel MouseWheel event
					return;

				base.WndProc (ref m);
			}
		}

		/// <summary>
		/// Set while code writes an up-down value itself, so WidthChanged and HeightChanged skip
		/// their prompt and grid reset.
		/// </summary>
		private bool bLoading;
		/// <summary>
		/// Working list of WindowSetGridInfo placements; the model window sets are only rebuilt
		/// from it in CreateWindowSets.
		/// </summary>
		private System.Collections.ArrayList alWindowSets;
		private System.Windows.Forms.Panel panelBottom;
		private System.Windows.Forms.Button button2;
		private System.Windows.Forms.Button butNext;
		private System.Windows.Forms.Panel panelSplitTop;
		private System.Windows.Forms.Panel panelLeft;
		private System.Windows.Forms.Panel panelTree;
		private FormSideBySideWindowSets.NumericUpDownIGNORESCROLLWHEEL numericUpDown2;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label1;
		private FormSideBySideWindowSets.NumericUpDownIGNORESCROLLWHEEL numericUpDown1;
		private System.Windows.Forms.Splitter splitter1;
        private ProductTreeViewControl productTreeViewControl1;
		private System.Windows.Forms.Panel panelRight;
		private System.Windows.Forms.Panel panelNumbers;
		private ZALDETIAGrid zaldetiaGrid1;
		private System.Windows.Forms.Panel panelGrid;
		/// <summary>
		/// Token node ID that restricts the custom tree; resolved from m_sToken through the brand's
		/// data access while it is still 0.
		/// </summary>
		private int m_iTokenID;
		private string m_sToken;
		private MultiBrandDataAccess m_dctDataAccess;
		/// <summary>
		/// Brand used for the custom tree, cell names and window set creation; taken from the group
		/// on load or from the first window set dropped.
		/// </summary>
		private int m_iBrandID;
		/// <summary>
		/// Set by VerifyWindowGroup when oWG is replaced by a group for a different brand.
		/// </summary>
		private bool m_bNewWGCreated;
        System.Windows.Forms.Integration.ElementHost productTreeViewHost1;
		private System.ComponentModel.Container components;
	
		//constructor for AVS
		public FormSideBySideWindowSets(System.Drawing.Icon icon, MultiBrandDataAccess dctDataAccess, AWindowGroup WG, ParadigmPlusAppConfig AppConfig, string sToken)
		{
			// The tree host made by InitializeComponent gets its WPF child here, with
			// DragDropControl pointing back at this form.
			this.InitializeComponent();

            productTreeViewControl1 = new ProductTreeViewControl();
            productTreeViewControl1.DragDropControl = this;
            productTreeViewHost1.Child = productTreeViewControl1;

            hpHelpProvider = new System.Windows.Forms.HelpProvider();

            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;

            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
            
			this.Icon = icon;

			m_dctDataAccess = dctDataAccess;
			this.oWG = WG;
			alWindowSets = new System.Collections.ArrayList();
			this.oAppConfig = AppConfig;
			this.bLoading = false;
			m_sToken = sToken;
			Initialize();
		}

		//constructor for windowsmart
		public FormSideBySideWindowSets(System.Drawing.Icon icon, IDataAccess DA, AWindowGroup WG, ParadigmPlusAppConfig AppConfig, int TokenID)
		{
			this.InitializeComponent();

            productTreeViewControl1 = new ProductTreeViewControl();
            productTreeViewControl1.DragDropControl = this;
            productTreeViewHost1.Child = productTreeViewControl1;

            hpHelpProvider = new System.Windows.Forms.HelpProvider();

            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;

            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

			this.Icon = icon;
			this.oWG = WG;
			alWindowSets = new System.Collections.ArrayList();
			this.oAppConfig = AppConfig;
			this.bLoading = false;
			m_iTokenID = TokenID;
            // The single data access is wrapped so the rest of the form can address brands through
            // All.
            m_dctDataAccess = new MultiBrandDataAccess((IAppDataAccess)DA);
			// The token name is derived from the ID here. The other constructor receives the name
			// and leaves m_iTokenID at 0 until it is set from the name, on load for an existing
			// group or on the first drop.
			m_sToken = DA.GetTokenNodeName(m_iTokenID);
			Initialize();
		}

        /// <summary>
        /// Wires the up-down and grid events, applies the configured height cap and sizes the grid:
        /// 1 by 1 for an empty group, or from the group's own positions through LoadData. The token
        /// ID is looked up from the name only if the constructor left it at 0.
        /// </summary>
        private void Initialize()
		{
			numericUpDown1.TextChanged += new System.EventHandler(this.WidthChanged);
			numericUpDown2.TextChanged += new System.EventHandler(this.HeightChanged);
			zaldetiaGrid1.DragEnter += new System.Windows.Forms.DragEventHandler(this.zaldetiaGrid_DragEnter);
			zaldetiaGrid1.DragDrop += new System.Windows.Forms.DragEventHandler(this.zaldetiaGrid_DragDrop);
			zaldetiaGrid1.AfterUnlocked += new CellEventHandler(this.zaldetiaGrid_CellsDeleted);
			zaldetiaGrid1.AfterLocked += new CellEventHandler(this.zaldetiaGrid_CellsLocked);
			zaldetiaGrid1.AfterSelected += new System.EventHandler(this.zaldetiaGrid_Click);
			this.Shown += new System.EventHandler(FormSideBySideWindowSets_Shown);
            // A value of -1 or lower leaves the designer maximum of 25 rows.
            if (oAppConfig.SideBySideMaxHeight > -1)
            {
                numericUpDown2.Maximum = oAppConfig.SideBySideMaxHeight;
            }

			if (oWG.WindowSets.Count == 0)
			{
				zaldetiaGrid1.Rows = 1;
				zaldetiaGrid1.Cols = 1;
			}
			else
			{
				this.m_iBrandID = this.oWG.DataAccess.CurrentBrandID;
				if(this.m_iTokenID == 0)
					this.m_iTokenID = ((IDataAccess)m_dctDataAccess.All[this.m_iBrandID]).GetTokenNodeID(this.m_sToken);
				LoadData();
			}
		}


		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// attribute for case where the windowgroup was switched
		/// </summary>
		public bool NewWindowGroupCreated
		{
			get
			{
				return this.m_bNewWGCreated;
			}
		}

		#region User Code for Public Methods
		/// <summary>
		/// what window group we used to touch
		/// </summary>
		public AWindowGroup WindowGroup
		{
			get
			{
				return this.oWG;
			}
		}
		#endregion
		/// <summary>
		/// Rebuilds the grid from the group's existing window sets. It sizes the grid from the
		/// counts of distinct columns and rows used, selects each set's cells, records a
		/// WindowSetGridInfo, labels and locks the cells, and clears the selection before the next
		/// set.
		/// </summary>
		private void LoadData()
		{
			//number grid
			this.numericUpDown1.Value = GetMaxColumns();
			this.numericUpDown2.Value = GetMaxRows();
			this.zaldetiaGrid1.Cols = Convert.ToInt32(this.numericUpDown1.Value);
			this.zaldetiaGrid1.Rows = Convert.ToInt32(this.numericUpDown2.Value);
			foreach(AWindowset aw in oWG.WindowSets)
			{
				foreach(GridPosition gp in aw.GridPositions)
				{
					// Model row 0 is the bottom row; with 3 grid rows it maps to grid row 3 - (1 +
					// 0) = 2.
					int r = this.zaldetiaGrid1.Rows - (1+gp.Row);
					int c = gp.Column;
					zaldetiaGrid1.SelectedCells.Add(zaldetiaGrid1.Cells[r, c]);
				}
				WindowSetGridInfo wi = new WindowSetGridInfo();
				wi.Cells = new CellCollection();
				wi.WindowSetID = aw.WSID;
                wi.ID = aw.ID;
				wi.LayoutQuestions = (QuestionList)aw.LayoutQuestions.Clone();
				this.m_iWindowSetID = aw.WSID;
				foreach(Cell c in zaldetiaGrid1.SelectedCells)
				{
					zaldetiaGrid1.Cells[c.Row, c.Col].Text = FindWindowSetName(aw.WSID, m_iBrandID);
					wi.Cells.Add(c);
				}
				this.alWindowSets.Add(wi);
				// Locking marks these cells as taken; clearing the selection afterwards lets the
				// next set's cells be collected on their own.
				zaldetiaGrid1.LockCells(zaldetiaGrid1.SelectedCells, true);
				zaldetiaGrid1.SelectedCells.Clear();
			}

			//tree
			LoadWindowsets(-1,CustomLocation.Both, false);
		}

		/// <summary>
		/// Gets the Columns property for the grid, based on the WindowGroup
		/// </summary>
		/// <returns>number of columns</returns>
		private int GetMaxColumns()
		{
			// Counts distinct columns, not the largest index: positions in columns 0, 1 and 1 give
			// 2, which LoadData uses as the grid width.
			ArrayList columns = new ArrayList();
			foreach(AWindowset aw in oWG.WindowSets)
			{
				foreach(GridPosition gp in aw.GridPositions)
				{
					if(!columns.Contains(gp.Column))
						columns.Add(gp.Column);
				}
			}
			return columns.Count;
		}
		/// <summary>
		/// Same distinct count, taken over the grid cells of WindowSetGridInfo entries instead of
		/// the model's positions.
		/// </summary>
		private int GetMaxColumns(ArrayList WindowSets)
		{
			ArrayList columns = new ArrayList();
			foreach(WindowSetGridInfo wi in WindowSets)
			{
				foreach(Cell gp in wi.Cells)
				{
					if(!columns.Contains(gp.Col))
						columns.Add(gp.Col);
				}
			}
			return columns.Count;
		}

		/// <summary>
		/// Gets the Rows property for the grid, based on the WindowGroup
		/// </summary>
		/// <returns>number of rows</returns>
		private int GetMaxRows()
		{
			// Distinct row count over the group's positions; LoadData uses it as the grid height.
			ArrayList rows = new ArrayList();
			foreach(AWindowset aw in oWG.WindowSets)
			{
				foreach(GridPosition gp in aw.GridPositions)
				{
					if(!rows.Contains(gp.Row))
						rows.Add(gp.Row);
				}
			}
			return rows.Count;
		}

		/// <summary>
		/// Same distinct row count over the grid cells of WindowSetGridInfo entries.
		/// </summary>
		private int GetMaxRows(ArrayList WindowSets)
		{
			ArrayList rows = new ArrayList();
			foreach(WindowSetGridInfo wi in WindowSets)
			{
				foreach(Cell gp in wi.Cells)
				{
					if(!rows.Contains(gp.Row))
						rows.Add(gp.Row);
				}
			}
			return rows.Count;
		}

		/// <summary>
		/// Handles a new column count. If sets are placed it asks first, since resizing drops every
		/// placement; on OK it sets the grid width, clears the placements, unlocks all cells and
		/// reloads the unfiltered tree. Any exception in that step is swallowed. On Cancel it
		/// restores the old width.
		/// </summary>
		private void WidthChanged(object sender, System.EventArgs e)
		{
			if(!this.bLoading)
			{
				DialogResult result = DialogResult.OK;
				if(this.alWindowSets.Count > 0)
					result = ZALDETIABox.Show(Strings.ThisWillRemoveEverythingFromTheGrid, Strings.Warning, MessageBoxButtons.OKCancel);

				if(result == DialogResult.OK)
				{
					try
					{
						int value = Convert.ToInt32(this.numericUpDown1.Value);
						this.zaldetiaGrid1.Cols = value;

						//wipe our session of existing TEMPORARY windowsets
						if(alWindowSets.Count > 0)
						{
							this.alWindowSets.Clear();
							UnlockAllCells();
							LoadWindowsets(0, CustomLocation.Both, false);
						}
					}
					catch{}
				}
				else
				{
					// bLoading keeps the restored value from re-entering this handler and
					// prompting again.
					this.bLoading = true;
					this.numericUpDown1.Value = this.zaldetiaGrid1.Cols;
					this.bLoading = false;
				}
			}
		}

		/// <summary>
		/// Mirror of WidthChanged for the row count held in numericUpDown2.
		/// </summary>
		private void HeightChanged(object sender, System.EventArgs e)
		{
			if(!this.bLoading)
			{
				DialogResult result = DialogResult.OK;

				if(this.alWindowSets.Count > 0)
					result = ZALDETIABox.Show(Strings.ThisWillRemoveEverythingFromTheGrid, Strings.Warning, MessageBoxButtons.OKCancel);

				if(result == DialogResult.OK)
				{
					try
					{
						int value = Convert.ToInt32(this.numericUpDown2.Value);
						this.zaldetiaGrid1.Rows = value;

						//wipe our session of existing TEMPORARY windowsets
						if(alWindowSets.Count > 0)
						{
							this.alWindowSets.Clear();
							UnlockAllCells();
							LoadWindowsets(0, CustomLocation.Both, false);
						}
					}
					catch{}
				}
				else
				{
					this.bLoading = true;
					this.numericUpDown2.Value = this.zaldetiaGrid1.Rows;
					this.bLoading = false;
				}
			}
		}

		/// <summary>
		/// Used to unlock all currently locked Cells, and remove the text from them
		/// </summary>
		private void UnlockAllCells()
		{
			// Callers empty alWindowSets first, so if unlocking raises AfterUnlocked,
			// zaldetiaGrid_CellsDeleted has no placement to match and reloads the full tree.
			CellCollection cells = new CellCollection();
			Cell[,] current = this.zaldetiaGrid1.Cells;
			int maxx = current.GetUpperBound(0);
			int maxy = current.GetUpperBound(1);
			for(int ix = current.GetLowerBound(0); ix <= maxx; ix++)
			{
				for(int iy = current.GetLowerBound(1); iy <= maxy; iy++)
				{
					Cell c = current[ix, iy];
					c.Text = "";
					cells.Add(c);
				}
			}
			this.zaldetiaGrid1.LockCells(cells, false);
		}


		/// <summary>
		/// Any drag over the grid is shown as a copy.
		/// </summary>
		private void zaldetiaGrid_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
		{
			 e.Effect = DragDropEffects.Copy;
		}

		/// <summary>
		/// Places the dragged tree node's window set on the current selection; nothing happens
		/// without a selection, and the cells are locked only when WindowsetAddedToGrid records the
		/// placement.
		/// </summary>
		private void zaldetiaGrid_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
			if(this.zaldetiaGrid1.SelectedCells.Count > 0)
			{
				TreeNodeData tnd = (TreeNodeData) e.Data.GetData(typeof(TreeNodeData));
				if(WindowsetAddedToGrid(this.zaldetiaGrid1.SelectedCells, tnd.ID, tnd.BrandID))
				{
					this.zaldetiaGrid1.LockCells(this.zaldetiaGrid1.SelectedCells, true);
				}
			}
		}

		/// <summary>
		/// When sets are already placed, looks for one beside the selection and asks the tree for
		/// sets that fit there. The search prefers a set directly below, then one to the left or
		/// right, then one above. With no neighbour the tree is reloaded with -1; with nothing
		/// placed yet the tree is left alone.
		/// </summary>
		private void zaldetiaGrid_Click(object sender, System.EventArgs e)
		{
			bool doingnextrows = false;
			if(this.alWindowSets.Count > 0)
			{
				if(this.zaldetiaGrid1.SelectedCells.Count > 0)
				{
					//can't have more than 1 windowset in the selection
					if(UnitPresent(this.zaldetiaGrid1.SelectedCells))
					{
						LoadWindowsets(-1, CustomLocation.Both, false);
						return;
					}

					int wsid = -1;
					CustomLocation location = CustomLocation.Left;
					// Rows and columns are tested as separate lists, so a match needs the
					// selection to contain the row and the column, though not necessarily in the
					// same cell.
					ArrayList columnsselectedcells = GetColumns(this.zaldetiaGrid1.SelectedCells);
					ArrayList rowsselectedcells = GetRows(this.zaldetiaGrid1.SelectedCells);
					foreach(WindowSetGridInfo wi in this.alWindowSets)
					{
						foreach(Cell gp in wi.Cells)
						{
							//do row and column decrement
							if(columnsselectedcells.Contains(gp.Col) && rowsselectedcells.Contains(gp.Row-1))
							{
								wsid = wi.WindowSetID;
								location = CustomLocation.Left;
								break;
							}
						}
						if(wsid > -1)
							break;
					}

					if(wsid == -1)
					{
						foreach(WindowSetGridInfo wi in this.alWindowSets)
						{
							foreach(Cell gp in wi.Cells)
							{
								// gp.Col + 1 being selected means the placed set is left of the
								// selection; the gp.Col - 1 loop below covers a set on its right,
								// and both report Right.
								if(columnsselectedcells.Contains(gp.Col + 1) && rowsselectedcells.Contains(gp.Row))
								{
									wsid = wi.WindowSetID;
									location = CustomLocation.Right;
									break;
								}
							}
							if(wsid > -1)
								break;

							foreach(Cell gp in wi.Cells)
							{
								if(columnsselectedcells.Contains(gp.Col - 1) && rowsselectedcells.Contains(gp.Row))
								{
									wsid = wi.WindowSetID;
									location = CustomLocation.Right;
									break;
								}
							}
							if(wsid > -1)
								break;
						}
					}

					if(wsid == -1)
					{
						//also the next rows up
						foreach(WindowSetGridInfo wi in this.alWindowSets)
						{
							foreach(Cell gp in wi.Cells)
							{
								//do column... increment + do row
								if(columnsselectedcells.Contains(gp.Col) && rowsselectedcells.Contains(gp.Row+1))
								{
									wsid = wi.WindowSetID;
									location = CustomLocation.Left;
									doingnextrows = true;
									break;
								}
							}
							if(wsid > -1)
								break;
						}
					}
					// wsid stays -1 when no neighbour matched, and LoadWindowsets then hands -1 to
					// InitializeCustom.
					LoadWindowsets(wsid, location, doingnextrows);
				}
				else
				{
					LoadWindowsets(-1, CustomLocation.Both, false);
				}
			}
		}

		/// <summary>
		/// True when any cell of the collection belongs to a placed set; stops at the first hit.
		/// </summary>
		private bool UnitPresent(CellCollection cells)
		{
			bool retval = false;
			foreach(WindowSetGridInfo wi in this.alWindowSets)
			{
				foreach(Cell c in wi.Cells)
				{
					if(cells.Contains(c))
					{
						retval = true;
						break;
					}
				}
				if(retval)
					break;
			}
			return retval;
		}

		/// <summary>
		/// Labels each newly locked cell with the name of m_iWindowSetID under m_iBrandID; callers
		/// set that field before locking.
		/// </summary>
		private void zaldetiaGrid_CellsLocked(object sender, CellEventArgs e)
		{
			foreach(Cell c in e.Cells)
			{
				this.zaldetiaGrid1.Cells[c.Row, c.Col].Text = FindWindowSetName(this.m_iWindowSetID, this.m_iBrandID);
			}
		}

		/// <summary>
		/// Runs after cells are unlocked. It blanks them and drops every placement that owned any
		/// of them, so unlocking one cell of a multi-cell set removes the whole set from
		/// alWindowSets. Matches are gathered first and removed afterwards, because an ArrayList
		/// cannot change while it is enumerated. When no placement is left, the full tree is
		/// reloaded.
		/// </summary>
		private void zaldetiaGrid_CellsDeleted(object sender, CellEventArgs e)
		{
			if(e.Cells.Count > 0)
			{
				foreach(Cell c in e.Cells)
				{
					c.Text = string.Empty;
				}
				List<WindowSetGridInfo> torem  = new List<WindowSetGridInfo>();
				foreach(WindowSetGridInfo wi in this.alWindowSets)
				{
					foreach(Cell c in e.Cells)
					{
						if(wi.Cells.Contains(c))
						{
							torem.Add(wi);
							break;
						}
					}
				}

				foreach(WindowSetGridInfo wi in torem)
				{
					this.alWindowSets.Remove(wi);
				}
			}

			if(this.alWindowSets.Count == 0)
			{
				LoadWindowsets(0, CustomLocation.Both, false);
			}
		}

		/// <summary>
		/// Asks the layout dialog about the selection's size and records the placement if the
		/// dialog is accepted or needs no UI; returns whether it was recorded. The first placement
		/// fixes m_iBrandID and resolves the token ID under that brand, which later tree loads and
		/// CreateWindowSets rely on.
		/// </summary>
		private bool WindowsetAddedToGrid(CellCollection cells, int WindowSetID, int BrandID)
		{
			bool bRetVal = false;
			int numberHigh;
			int numberWide;
			cells.GetRowAndColumnCount(out numberHigh, out numberWide);

			//dialog to answer layout options questions if necessary
			FormSideBySideNumberWide dlg = new FormSideBySideNumberWide(this.Icon, WindowSetID, m_dctDataAccess.All[BrandID], numberHigh, numberWide, 
				FormSideBySideNumberWide.SideBySideNumberWideContext.CustomMullingGrid, oAppConfig);
			// When DisplayUI is false the dialog is never shown and its AnsweredLayoutQuestions
			// are used as they are.
			if(!dlg.DisplayUI || dlg.ShowDialog(this) == DialogResult.OK)
			{
				WindowSetGridInfo wi = new WindowSetGridInfo();
				wi.Cells = new CellCollection();
				wi.WindowSetID = WindowSetID;
				wi.LayoutQuestions = dlg.AnsweredLayoutQuestions;
				this.m_iWindowSetID = WindowSetID;
				foreach(Cell c in cells)
				{
					// Cells are labelled with the dropped brand's name here, before
					// zaldetiaGrid_DragDrop locks them.
					zaldetiaGrid1.Cells[c.Row, c.Col].Text = FindWindowSetName(WindowSetID, BrandID);
					wi.Cells.Add(c);
				}
				this.alWindowSets.Add(wi);

				//load the windowsettree
				if(this.alWindowSets.Count == 1)
				{	//this was the first windowset added to the custom windowset... token restriction comes into play
					this.m_iBrandID = BrandID;
					this.m_iTokenID = ((IDataAccess)m_dctDataAccess.All[this.m_iBrandID]).GetTokenNodeID(this.m_sToken);
				}
				LoadWindowsets(-1, CustomLocation.Both, false);
				bRetVal = true;
			}
			return bRetVal;
		}


		/// <summary>
		/// Prefers the name from the brand's library object when GetLibrary returns one; otherwise
		/// asks the brand's data access.
		/// </summary>
		private string FindWindowSetName(int WindowSetID, int BrandID)
		{
			MIREVELLibrary lib = (MIREVELLibrary)((IDataAccess)m_dctDataAccess.All[BrandID]).GetLibrary();
			if(lib != null)
				return lib.GetWindowSetName(WindowSetID);
			return ((IDataAccess)m_dctDataAccess.All[BrandID]).GetWindowSetName(WindowSetID);
		}

		/// <summary>
		/// Show Windowsets in the tree, filtering if needed
		/// </summary>
		private void LoadWindowsets(int WSID, CustomLocation location, bool Opp)
		{
			// WSID 0 loads the whole tree from every brand's data access under the token name. Any
			// other value, including -1, loads the custom tree for m_iBrandID, filtered by that
			// set, the location and Opp. The previous selection in the tree is restored either
			// way.
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
			if(WSID == 0)
			{
				this.productTreeViewControl1.Initialize(this.m_dctDataAccess, this.oAppConfig, true, this.m_sToken, true);
			}
			else
			{
				this.productTreeViewControl1.InitializeCustom(this.m_dctDataAccess.All[this.m_iBrandID], WSID, this.oAppConfig, true, location, Opp, this.m_iTokenID);
			}
			this.productTreeViewControl1.RestoreLastSelected();
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
		}

		/// <summary>
		/// Designer layout: the tree on the left, a splitter, then the grid and size boxes on the
		/// right, with Cancel and Next below. The designer's 6 by 10 grid is resized by Initialize
		/// or LoadData; both size boxes range from 1 to 25 and start at 1.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormSideBySideWindowSets));
			this.panelBottom = new System.Windows.Forms.Panel();
			this.button2 = new System.Windows.Forms.Button();
			this.panelSplitTop = new System.Windows.Forms.Panel();
			this.panelRight = new System.Windows.Forms.Panel();
			this.panelGrid = new System.Windows.Forms.Panel();
			this.zaldetiaGrid1 = new ZALDETIA.ZALDETIAGrid();
			this.panelNumbers = new System.Windows.Forms.Panel();
			this.numericUpDown2 = new FormSideBySideWindowSets.NumericUpDownIGNORESCROLLWHEEL();
			this.label2 = new System.Windows.Forms.Label();
			this.label1 = new System.Windows.Forms.Label();
			this.numericUpDown1 = new FormSideBySideWindowSets.NumericUpDownIGNORESCROLLWHEEL();
			this.splitter1 = new System.Windows.Forms.Splitter();
			this.panelLeft = new System.Windows.Forms.Panel();
			this.panelTree = new System.Windows.Forms.Panel();
			this.butNext = new System.Windows.Forms.Button();
            this.productTreeViewHost1 = new System.Windows.Forms.Integration.ElementHost();
			this.panelBottom.SuspendLayout();
			this.panelSplitTop.SuspendLayout();
			this.panelRight.SuspendLayout();
			this.panelGrid.SuspendLayout();
			this.panelNumbers.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDown2)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDown1)).BeginInit();
			this.panelLeft.SuspendLayout();
			this.panelTree.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelBottom
			// 
			this.panelBottom.Controls.AddRange(new System.Windows.Forms.Control[] {
																					  this.button2,
																					  this.butNext});
			resources.ApplyResources(this.panelBottom, "panelBottom");
			this.panelBottom.Name = "panelBottom";
			// 
			// button2
			// 
			resources.ApplyResources(this.button2, "button2");
			this.button2.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.button2.Name = "button2";
			// 
			// panelSplitTop
			// 
			this.panelSplitTop.Controls.AddRange(new System.Windows.Forms.Control[] {
																						this.panelRight,
																						this.splitter1,
																						this.panelLeft});
			resources.ApplyResources(this.panelSplitTop, "panelSplitTop");
			this.panelSplitTop.Name = "panelSplitTop";
			// 
			// panelRight
			// 
			this.panelRight.Controls.AddRange(new System.Windows.Forms.Control[] {
																					 this.panelGrid,
																					 this.panelNumbers});
			resources.ApplyResources(this.panelRight, "panelRight");
			this.panelRight.Name = "panelRight";
			// 
			// panelGrid
			// 
			this.panelGrid.Controls.AddRange(new System.Windows.Forms.Control[] {
																					this.zaldetiaGrid1});
			resources.ApplyResources(this.panelGrid, "panelGrid");
			this.panelGrid.Name = "panelGrid";
			// 
			// zaldetiaGrid1
			// 
			this.zaldetiaGrid1.AddImageMenuOptionVisible = true;
			this.zaldetiaGrid1.AllowDrop = true;
			this.zaldetiaGrid1.CellStyle.BackColor = System.Drawing.Color.AliceBlue;
			this.zaldetiaGrid1.CellStyle.BorderColor = System.Drawing.Color.Blue;
			this.zaldetiaGrid1.CellStyle.Font = new System.Drawing.Font("Arial", 8F);
			this.zaldetiaGrid1.CellStyle.ForeColor = System.Drawing.Color.Black;
			this.zaldetiaGrid1.CellStyle.GroupColor = System.Drawing.Color.SkyBlue;
			this.zaldetiaGrid1.CellStyle.LockAndSelectedColor = System.Drawing.Color.DarkBlue;
			this.zaldetiaGrid1.CellStyle.LockAndSelectedForeColor = System.Drawing.Color.White;
			this.zaldetiaGrid1.CellStyle.LockCellBackColor = System.Drawing.Color.LightGray;
			this.zaldetiaGrid1.CellStyle.LockCellForeColor = System.Drawing.Color.Black;
			this.zaldetiaGrid1.CellStyle.SelectionBackColor = System.Drawing.Color.SteelBlue;
			this.zaldetiaGrid1.CellStyle.SelectionForeColor = System.Drawing.Color.White;
			this.zaldetiaGrid1.CellStyle.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter;
			this.zaldetiaGrid1.Cols = 6;
			resources.ApplyResources(this.zaldetiaGrid1, "zaldetiaGrid1");
			this.zaldetiaGrid1.Name = "zaldetiaGrid1";
			this.zaldetiaGrid1.Rows = 10;
			this.zaldetiaGrid1.TabStop = false;
			// 
			// panelNumbers
			// 
			this.panelNumbers.Controls.AddRange(new System.Windows.Forms.Control[] {
																					   this.numericUpDown2,
																					   this.label2,
																					   this.label1,
																					   this.numericUpDown1});
			resources.ApplyResources(this.panelNumbers, "panelNumbers");
			this.panelNumbers.Name = "panelNumbers";
			// 
			// numericUpDown2
			// 
			resources.ApplyResources(this.numericUpDown2, "numericUpDown2");
			this.numericUpDown2.Maximum = new System.Decimal(new int[] {
																		   25,
																		   0,
																		   0,
																		   0});
			this.numericUpDown2.Minimum = new System.Decimal(new int[] {
																		   1,
																		   0,
																		   0,
																		   0});
			this.numericUpDown2.Name = "numericUpDown2";
			this.numericUpDown2.Value = new System.Decimal(new int[] {
																		 1,
																		 0,
																		 0,
																		 0});
			// 
			// label2
			// 
			resources.ApplyResources(this.label2, "label2");
			this.label2.Name = "label2";
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// numericUpDown1
			// 
			resources.ApplyResources(this.numericUpDown1, "numericUpDown1");
			this.numericUpDown1.Maximum = new System.Decimal(new int[] {
																		   25,
																		   0,
																		   0,
																		   0});
			this.numericUpDown1.Minimum = new System.Decimal(new int[] {
																		   1,
																		   0,
																		   0,
																		   0});
			this.numericUpDown1.Name = "numericUpDown1";
			this.numericUpDown1.Value = new System.Decimal(new int[] {
																		 1,
																		 0,
																		 0,
																		 0});
			// 
			// splitter1
			// 
			resources.ApplyResources(this.splitter1, "splitter1");
			this.splitter1.Name = "splitter1";
			this.splitter1.TabStop = false;
			// 
			// panelLeft
			// 
			this.panelLeft.Controls.AddRange(new System.Windows.Forms.Control[] {
																					this.panelTree});
			resources.ApplyResources(this.panelLeft, "panelLeft");
			this.panelLeft.Name = "panelLeft";
			// 
			// panelTree
			// 
			this.panelTree.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                                    this.productTreeViewHost1});
			resources.ApplyResources(this.panelTree, "panelTree");
			this.panelTree.Name = "panelTree";
			// 
			// butNext
			// 
			resources.ApplyResources(this.butNext, "butNext");
			this.butNext.Name = "butNext";
			this.butNext.Click += new System.EventHandler(this.butNext_Click);
			// 
			// productTreeViewHost1
			// 

			resources.ApplyResources(this.productTreeViewHost1, "productTreeViewHost1");
			this.productTreeViewHost1.Name = "productTreeViewHost1";
			this.productTreeViewHost1.Child = null;

            // 
            // FormSideBySideWindowSets
            // 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.button2;
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.panelSplitTop,
																		  this.panelBottom});
			this.MinimizeBox = false;
			this.Name = "FormSideBySideWindowSets";
			this.ShowInTaskbar = false;
			this.Load += new System.EventHandler(this.FormSideBySideWindowSets_Load);
			this.panelBottom.ResumeLayout(false);
			this.panelSplitTop.ResumeLayout(false);
			this.panelRight.ResumeLayout(false);
			this.panelGrid.ResumeLayout(false);
			this.panelNumbers.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.numericUpDown2)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDown1)).EndInit();
			this.panelLeft.ResumeLayout(false);
			this.panelTree.ResumeLayout(false);
			this.ResumeLayout(false);

		}


		/// <summary>
		/// Runs after the constructor's Initialize, so the unfiltered tree is loaded even for an
		/// existing group that LoadData had already filtered with -1.
		/// </summary>
		private void FormSideBySideWindowSets_Load(object sender, System.EventArgs e)
		{
			//load windowsettree
			LoadWindowsets(0,CustomLocation.Both, false);
		}

		/// <summary>
		/// Puts focus on the width box once the form is visible; any failure to focus is ignored.
		/// </summary>
		private void FormSideBySideWindowSets_Shown(object sender, EventArgs e)
		{
			try
			{
				this.numericUpDown1.Focus();
			}
			catch{}
		}


		/// <summary>
		/// Builds the group only if a unit covers model position 0,0, and closes the dialog with OK
		/// only after CreateWindowSets and ValidUnit pass. The cursor is restored in finally, so an
		/// exception from CreateWindowSets still resets it.
		/// </summary>
		private void butNext_Click(object sender, System.EventArgs e)
		{
			Cursor c = System.Windows.Forms.Cursor.Current;
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
			try
			{
				if(ValidUnitPreCreation())
				{
					if(CreateWindowSets())
					{
						if(ValidUnit())
							this.DialogResult = DialogResult.OK;
					}
				}
			}
			finally
			{
				System.Windows.Forms.Cursor.Current = c;
			}
		}

		/// <summary>
		/// Returns true for every layout, so the last check in butNext_Click passes whenever
		/// creation finished.
		/// </summary>
		private bool ValidUnit()
		{
			bool bRetVal = true;
			return bRetVal;
		}

		/// <summary>
		/// Converts each placed cell to model coordinates and requires one at row 0, column 0,
		/// which is the grid's bottom row and first column; with 4 grid rows that is grid cell row
		/// 3, column 0. Otherwise it shows an error and returns false, including when nothing is
		/// placed.
		/// </summary>
		private bool ValidUnitPreCreation()
		{
			bool bRetVal = true;

			bool windowSetInUpperLeftCell = false;
			foreach(WindowSetGridInfo wsgi in alWindowSets)
			{
				foreach(Cell c in wsgi.Cells)
				{
					int row = this.zaldetiaGrid1.Rows - (c.Row+1);
					int col = c.Col;
					if(row == 0 && col == 0)
					{
						windowSetInUpperLeftCell = true;
						break;
					}
				}
				if(windowSetInUpperLeftCell)
					break;
			}

			if(!windowSetInUpperLeftCell)
			{
				bRetVal = false;
				ZALDETIABox.Show(Strings.AUnitMustBeIn00OnTheGrid, Strings.Error);
			}
			return bRetVal;
		}

		/// <summary>
		/// Check for Other Brand situations
		/// </summary>
		private void VerifyWindowGroup(int iBrandID)
		{
			// Loads the brand's configuration. If the current group has no data access or belongs
			// to another brand, it swaps in a standard window group from that brand, carrying over
			// quantity, screens, the quantity-change flag, base number and line item ID.
			// m_bNewWGCreated tells the caller the group object changed.
			IAppDataAccess ida = this.m_dctDataAccess.All[iBrandID];
			
			ida.LoadBrandConfigurationFile();
			if(this.oWG.DataAccess == null || this.oWG.DataAccess.CurrentBrandID != iBrandID)
			{
				AWindowGroup oWGnew = (AWindowGroup)((IDataAccess)ida).GetWindowGroupStandardObject();
				oWGnew.Quantity = this.oWG.Quantity;
				oWGnew.ScreensRequired = this.oWG.ScreensRequired;
				oWGnew.CallConfiguratorOnQtyChange = this.oWG.CallConfiguratorOnQtyChange;
				oWGnew.BaseNumber = this.oWG.BaseNumber;
                oWGnew.LineItemMasterID = this.oWG.LineItemMasterID;

				this.m_bNewWGCreated = true;
				this.oWG = oWGnew;
			}
		}

		/// <summary>
		/// Rebuilds the group from alWindowSets in a fixed order: old sets and mulls, brand group,
		/// new sets, facing, offset references, horizontal then vertical mulls, window mull lists,
		/// validation and start Ys. The offset and mull steps look up neighbours in oWG.WindowSets,
		/// so they run only after every set has been added. Returns true on every path that
		/// finishes; a set with no neighbour to its left or below throws instead.
		/// </summary>
		private bool CreateWindowSets()
		{
			//delete existing
            foreach (AWindowset aw in (ArrayList)oWG.WindowSets)
				aw.Dispose();

            ((ArrayList)oWG.WindowSets).Clear();
            ((ArrayList)oWG.mulls).Clear();

			// Runs after the old group's sets are disposed and m_iBrandID is set from a load or
			// the first drop; if the group is replaced, the sets built below go into the new one.
			VerifyWindowGroup(this.m_iBrandID);
			// Sorted so sets are created bottom row first, left to right.
			alWindowSets = SortWindowSets(alWindowSets);
			foreach(WindowSetGridInfo wsi in alWindowSets)
			{
				// Each placement gets a new window set from the data access, and its grid cells
				// are converted to model positions below.
				AWindowset aw = (AWindowset)((IDataAccess)m_dctDataAccess.All[this.m_iBrandID]).GetWindowSet(wsi.WindowSetID, false);
				aw.CustomMulling = true;
				GridPositionList gpl = new GridPositionList();
				foreach(Cell c in wsi.Cells)
				{
					GridPosition gp = new GridPosition();
					gp.Row = this.zaldetiaGrid1.Rows - (c.Row+1);
					gp.Column = c.Col;
					gpl.Add(gp);
				}
				aw.GridPositions = gpl;

                if (!aw.GridPositions.InColumnZero())
                    aw.ShowStartXInDec = true;

                if (!aw.GridPositions.InZeroZero())
                    aw.ShowStartYInDec = true;

				//layout questions
				foreach(Question q in aw.LayoutQuestions)
				{
					foreach(Question pqs in wsi.LayoutQuestions)
					{
						if(q.QuestionID == pqs.QuestionID)
						{
							switch(q.QuestionType)
							{
								case QuestionTypes.Float:
								case QuestionTypes.String:
									q.CurrentFloatValue = pqs.CurrentFloatValue;
									q.CurrentStringValue = pqs.CurrentStringValue;
									break;
								case QuestionTypes.Enumeration:
								case QuestionTypes.MultiSelect:
									if(pqs.CurrentAnswer != null)
									{
										foreach(Answer a in q.Answers)
										{
											if(pqs.CurrentAnswer.ID == a.ID)
											{
												q.CurrentAnswer = a;
												break;
											}
										}
									}
									break;
							}
							q.AnsweredBy = pqs.AnsweredBy;
							break;
						}
					}
				}

                ((ArrayList)oWG.WindowSets).Add(aw);

				// Layout changes and window filling run once the set is in the group and its
				// questions are answered.
				aw.ApplyLayoutChangesWrap();
				aw.FillWindowsWrap();
			}

			// Runs after all sets exist, since NoUnitOnRight checks the other sets.
			SetDefaultFacing();

			//XOffset references
			foreach(AWindowset aw in (ArrayList)oWG.WindowSets)
			{
				// Every set not at 0,0 needs an offset reference. That is the nearest set to the
				// left sharing its rows, searched column by column, or else the set directly below
				// its first cell. Example: a set starting in column 3 checks columns 2, 1 and 0 in
				// turn.
				if(!aw.GridPositions.InZeroZero())
				{
					int firstRow = aw.GridPositions.GetFirstRow();
					int firstCol = aw.GridPositions.GetFirstColumn();
					if(HaveLeftUnit(aw.GridPositions.GetRows(), firstCol, aw))
					{
						AWindowset leftunit = GetLeftUnit(aw.GridPositions.GetRows(), firstCol, aw);
						aw.XOffSetRef = leftunit;
					}
					else if (HaveBelowUnit(aw, firstRow, firstCol))
					{
						AWindowset belowunit = GetBelowUnit(aw, firstRow, firstCol);
						aw.XOffSetRef = belowunit;
					}
					else
						throw new Exception("logic error - can't find windowset next to or below current windowset " + firstRow.ToString() + " " + firstCol.ToString());
				}
			}


			//horizontal mulls
			foreach(AWindowset aw in (ArrayList)oWG.WindowSets)
			{
				// A set above row zero with a set under it gets one horizontal mull spanning its
				// own width, as deep as the mull's Value.
				if(!aw.GridPositions.InRowZero() && WindowSetBelow(aw))
				{
					//get the windowset(s) below the current windowset
					ArrayList belowWindowsets = GetLowerWindowSets(aw, aw.GridPositions.GetFirstRow(), aw.GridPositions.GetColumns());
					if(belowWindowsets.Count > 0)
					{
						Mull hm = (Mull)aw.DataAccess.GetWindowSetHMull(aw.WSID);
						oWG.LibraryObject.InitializeMull(hm, oWG, aw);
						hm.StartX = aw.StartX;
						hm.StartY = aw.StartY;
						hm.Height = hm.Value;
						hm.Width = aw.Width;
						((ArrayList)oWG.mulls).Add(hm);
						foreach(AWindow w in (ArrayList)aw.Windows)
						{
							// The bottom mull goes on the set's bottom-row windows, or on all its
							// windows when the set is one high.
							if(aw.NumberHigh < 2 || w.GridPositions.InRowZero())
							{
								((ArrayList)w.BottomMulls).Add(hm);
							}
						}
						foreach(AWindowset lws in belowWindowsets)
						{
							foreach(AWindow w in (ArrayList)lws.Windows)
							{
								// The top mull goes on the top-row windows (row NumberHigh - 1) of
								// each set below, or on all windows of a one-high set.
								if(lws.NumberHigh < 2 || w.GridPositions.HasRow(lws.NumberHigh - 1))
								{
									((ArrayList)w.TopMulls).Add(hm);
								}
							}
						}
					}
				}
			}

			//vertical mulls
			int maxrow = Convert.ToInt32(this.numericUpDown2.Value);
			int maxcolumn = Convert.ToInt32(this.numericUpDown1.Value);
			// One mull list per row. For each boundary between column c and c + 1, rows are
			// scanned bottom up, and a mull is made where one set covers column c and a different
			// set covers c + 1.
			MullList[] verticalmulls = new MullList[maxrow];
            for (int c = 0; c < maxcolumn - 1; c++)
            {
                Mull pM = null;
                for (int r = 0; r < maxrow; r++)
                {
                    AWindowset aw = null;
                    AWindowset aw2 = null;
                    foreach (AWindowset wsl in (ArrayList)oWG.WindowSets)
                    {
                        // A set covering both c and c + 1 is taken as aw only, so no mull is made
                        // inside a set.
                        if (wsl.GridPositions.HasRow(r))
                        {
                            if (wsl.GridPositions.HasColumn(c))
                                aw = wsl;
                            else if (wsl.GridPositions.HasColumn(c + 1))
                                aw2 = wsl;
                        }
                    }

					bool unitbelowIsOne = false;
                    // When both sides were already joined on the row below and either set started
                    // below this row, the mull from that row carries on upward instead of a new
                    // one. Example: two 2-high sets at rows 0 to 1 share one mull for both rows.
                    if (pM != null && aw != null && aw2 != null)
                    {
                        if (aw.GridPositions.GetFirstRow() != r || aw2.GridPositions.GetFirstRow() != r)
                        {
                            //special case on multi-high window sets
                            //pM already has a mull on this row, started on row above.  Type of window has to remain the same & have same values
                            unitbelowIsOne = true;
                        }
                    }

                    if(unitbelowIsOne)
					{
						aw.RightMull = pM;
						aw2.LeftMull = pM;
                    }
                    else
                    {
                        // Any row without a continuation resets pM, so a gap breaks the chain.
                        pM = null;
						if(aw != null && aw2 != null)
						{
							// The mull is typed by the left set's WSID and placed at that set's
							// right edge (EndX), with its start Y and height.
							pM = (Mull)oWG.DataAccess.GetWindowSetVMull(aw.WSID);
							oWG.LibraryObject.InitializeMull(pM, oWG, aw);
							pM.StartX = aw.EndX;
							pM.StartY = aw.StartY;
							pM.Height = aw.Height;

							aw.RightMull = pM;
							aw2.LeftMull = pM;

							if(verticalmulls[r] == null)
								verticalmulls[r] = new MullList(maxcolumn - 1);
							((ArrayList)verticalmulls[r]).Add(pM);
						}
                    }
                }
            }

			// Vertical mulls join the group's list row by row, after the horizontal ones.
			for(int x = 0;x < maxrow; x++)
			{
				if(verticalmulls[x] != null)
					((ArrayList)oWG.mulls).AddRange(verticalmulls[x]);
			}

            // When set mulls live in the group, each set's right and left mulls also go on its
            // last-column and first-column windows, or on all windows of a one-wide set. AddUnique
            // keeps a mull from being listed twice.
            if (oWG.WSMullsInWindowGroup)
            {
                foreach (AWindowset aw in (ArrayList)oWG.WindowSets)
                {
                    foreach (Mull hm in (ArrayList)aw.RightMulls)
                    {
                        foreach (AWindow window in (ArrayList)aw.Windows)
                        {
                            if (aw.NumberWide < 2 || window.GridPositions.HasColumn(aw.NumberWide - 1))
                            {
                                window.RightMulls.AddUnique(hm);
                            }
                        }
                    }
                    foreach (Mull vm in (ArrayList)aw.LeftMulls)
                    {
                        foreach (AWindow window in (ArrayList)aw.Windows)
                        {
                            if (aw.NumberWide < 2 || window.GridPositions.InColumnZero())
                            {
                                window.LeftMulls.AddUnique(vm);
                            }
                        }
                    }
                }
            }

			// Runs after every mull list is filled and before any mull is validated.
			oWG.ResetMullToWindowReferences();

            if (!oWG.WSMullsInWindowGroup)
            {
                foreach (AWindowset aw in (ArrayList)oWG.WindowSets)
                {
                    foreach (Mull hm in (ArrayList)aw.mulls)
                    {
                        new MullHelper(hm, oWG, aw).EnsureValid(false);
                    }
                }
            }

            // Group-level mulls are validated after the sets' own mulls, and CalculateStartYs
            // comes last.
            foreach (Mull hm in (ArrayList)oWG.mulls)
            {
                new MullHelper(hm, oWG).EnsureValid(false);
            }

            oWG.CalculateStartYs();
			return true;
		}


		/// <summary>
		/// Returns the placements ordered by their first cell met when scanning grid rows from
		/// bottom to top and columns left to right, each placement once. Example: A at bottom-left,
		/// B at bottom-right and C across the top row come back as A, B, C.
		/// </summary>
		private ArrayList SortWindowSets(ArrayList WindowSets)
		{
			ArrayList retval = new ArrayList();
			int iRows = zaldetiaGrid1.Rows;
			int iCols = zaldetiaGrid1.Cols;
			for(int y = iRows - 1; y > -1; y--)
			{
				for(int x = 0; x < iCols; x++)
				{
					foreach(WindowSetGridInfo wsgi in WindowSets)
					{
						bool goon = false;
						foreach(Cell c in wsgi.Cells)
						{
							if(c.Col == x && c.Row == y)
							{
								if(retval.Contains(wsgi))
									break;
								goon = true;
								retval.Add(wsgi);
								break;
							}
						}
						if(goon)
							break;
					}
				}
			}
			return retval;
		}
		/// <summary>
		/// True when another set covers the row below the given row in the given column.
		/// </summary>
		private bool HaveBelowUnit(AWindowset ws, int row, int column)
		{
			bool banswer = false;
            foreach (AWindowset aw in (ArrayList)oWG.WindowSets)
			{
				if(!ws.Equals(aw))
				{
					if(aw.GridPositions.HasRow(row - 1) && aw.GridPositions.HasColumn(column))
					{
						banswer = true;
						break;
					}
				}
			}
			return banswer;
		}

		/// <summary>
		/// Returns the set HaveBelowUnit finds, or null.
		/// </summary>
		private AWindowset GetBelowUnit(AWindowset ws, int row, int column)
		{
			AWindowset banswer = null;
            foreach (AWindowset aw in (ArrayList)oWG.WindowSets)
			{
				if(!ws.Equals(aw))
				{
					if(aw.GridPositions.HasRow(row - 1) && aw.GridPositions.HasColumn(column))
					{
						banswer = aw;
						break;
					}
				}
			}
			return banswer;
		}

		/// <summary>
		/// Looks for another set in column - 1 that HasRow accepts for the given rows, then
		/// recurses one column further left; at column 0 the last check is column -1.
		/// </summary>
		private bool HaveLeftUnit(ArrayList Rows, int column, AWindowset aSource)
		{
			bool banswer = false;
            foreach (AWindowset aw in (ArrayList)oWG.WindowSets)
			{
				if(aw.GridPositions.HasRow(Rows) && aw.GridPositions.HasColumn(column - 1) && !aSource.Equals(aw))
				{
					banswer = true;
					break;
				}
			}
			if(!banswer && column > 0)
				banswer = HaveLeftUnit(Rows, column - 1, aSource);
			return banswer;
		}

		/// <summary>
		/// Same search as HaveLeftUnit, returning the first set found or null.
		/// </summary>
		private AWindowset GetLeftUnit(ArrayList Rows, int column, AWindowset aSource)
		{
			AWindowset banswer = null;
            foreach (AWindowset aw in (ArrayList)oWG.WindowSets)
			{
				if(aw.GridPositions.HasRow(Rows) && aw.GridPositions.HasColumn(column - 1) && !aSource.Equals(aw))
				{
					banswer = aw;
					break;
				}
			}
            if (banswer == null && column > 0)
				banswer = GetLeftUnit(Rows, column - 1, aSource);
			return banswer;
		}


		/// <summary>
		/// If the windowset causes this windowgroup to have multiple columns, check to see if the
		/// column is the first one in the grid.  If it is, set the facing on the windowset to LeftHandInSwing
		/// </summary>
		private void SetDefaultFacing()
		{
			// Sets in column zero become LeftHandInSwing, and sets with nothing to their right on
			// their first row become RightHandInSwing. Middle sets keep their facing, and
			// LeftHandOutSwing is never overwritten.
			foreach(AWindowset wst in (ArrayList)this.oWG.WindowSets)
			{
				if(wst.GridPositions.InColumnZero())
				{
					if(wst.Facing != FacingTypes.LeftHandOutSwing)
						wst.Facing = FacingTypes.LeftHandInSwing;
				}
				else if(NoUnitOnRight(wst))
				{
					if(wst.Facing != FacingTypes.LeftHandOutSwing)
						wst.Facing = FacingTypes.RightHandInSwing;
				}
			}
		}

		/// <summary>
		/// First other set that shares aw's first row and reaches any column past aw's last column,
		/// or null.
		/// </summary>
		private AWindowset GetNextWindowSet(AWindowset aw)
		{
			AWindowset retval = null;
			int row = aw.GridPositions.GetFirstRow();
			int col = aw.GridPositions.GetMaxColumn();
            foreach (AWindowset a in (ArrayList)oWG.WindowSets)
			{
				if(!a.Equals(aw))
				{
					if(a.GridPositions.HasRow(row) && a.GridPositions.HasColumnEqualOrGreater(col + 1))
					{
						retval = a;
						break;
					}
				}
			}
			return retval;
		}
		/// <summary>
		/// Another set covering aw's last column in the row just above aw's top row, or null.
		/// </summary>
		private AWindowset GetAboveWindowSet(AWindowset aw)
		{
			AWindowset retval = null;
			int row = aw.GridPositions.GetMaxRow();
			int col = aw.GridPositions.GetMaxColumn();
            foreach (AWindowset a in (ArrayList)oWG.WindowSets)
			{
				if(!a.Equals(aw))
				{
					if(a.GridPositions.HasColumn(col) && a.GridPositions.HasRow(row + 1))
					{
						retval = a;
						break;
					}
				}
			}
			return retval;
		}

		/// <summary>
		/// Uses the same test as GetNextWindowSet and returns true when that test finds nothing.
		/// </summary>
		private bool NoUnitOnRight(AWindowset aw)
		{
			bool banswer = true;
			int row = aw.GridPositions.GetFirstRow();
			int col = aw.GridPositions.GetMaxColumn();
            foreach (AWindowset a in (ArrayList)oWG.WindowSets)
			{
				if(!a.Equals(aw))
				{
					if(a.GridPositions.HasRow(row) && a.GridPositions.HasColumnEqualOrGreater(col + 1))
					{
						banswer = false;
						break;
					}
				}
			}
			return banswer;
		}

		/// <summary>
		/// Column of each cell in order, with duplicates kept; callers only test membership.
		/// </summary>
		private ArrayList GetColumns(CellCollection cells)
		{
			ArrayList retval = new ArrayList();
			foreach(Cell c in cells)
			{
				retval.Add(c.Col);
			}
			return retval;
		}

		/// <summary>
		/// Row of each cell in order, with duplicates kept; callers only test membership.
		/// </summary>
		private ArrayList GetRows(CellCollection cells)
		{
			ArrayList retval = new ArrayList();
			foreach(Cell c in cells)
			{
				retval.Add(c.Row);
			}
			return retval;
		}


		private float GetStartX(AWindowset target, ArrayList lower)
		{
			return 0;
		}

		private float GetStartY(AWindowset target, ArrayList lower)
		{
			return 0;
		}

		/// <summary>
		/// False when any window of the set already has a TopMull.
		/// </summary>
		private bool NoMullsSet(AWindowset aw)
		{
			bool retval = true;
			foreach(AWindow w in (ArrayList)aw.Windows)
			{
				if(w.TopMull != null)
				{
					retval = false;
				}
			}
			return retval;
		}

		/// <summary>
		/// True when another set covers the row below ws's first row and passes HasColumn for ws's
		/// columns.
		/// </summary>
		private bool WindowSetBelow(AWindowset ws)
		{
			bool retval = false;
			int firstrow = ws.GridPositions.GetFirstRow();
			ArrayList columns = ws.GridPositions.GetColumns();
            foreach (AWindowset aw in (ArrayList)oWG.WindowSets)
			{
				if(!ws.Equals(aw))
				{
					if(aw.GridPositions.HasRow(firstrow - 1) && aw.GridPositions.HasColumn(columns))
					{
						retval = true;
						break;
					}
				}
			}
			return retval;
		}

		/// <summary>
		/// All sets that pass the WindowSetBelow test, used to hang the horizontal mull's top
		/// references.
		/// </summary>
		private ArrayList GetLowerWindowSets(AWindowset ws, int row, ArrayList columns)
		{
			ArrayList retval = new ArrayList();
            foreach (AWindowset aw in (ArrayList)oWG.WindowSets)
			{
				if(!ws.Equals(aw))
				{
					if(aw.GridPositions.HasRow(row - 1) && aw.GridPositions.HasColumn(columns))
					{
						retval.Add(aw);
					}
				}
			}
			return retval;
		}

		/// <summary>
		/// First set covering row - 1 in any column, or null.
		/// </summary>
		private AWindowset GetLowerWindowSet(int row)
		{
			AWindowset retval = null;
            foreach (AWindowset aw in (ArrayList)oWG.WindowSets)
			{
				if(aw.GridPositions.HasRow(row - 1))
				{
					retval = aw;
					break;
				}
			}
			return retval;
		}
	}
}
