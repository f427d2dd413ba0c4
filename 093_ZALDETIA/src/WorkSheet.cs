/*
 * Lays out a grid of Cell controls on a panel and turns their mouse, click and drag events into
 * rectangular selections, lock groups and notifications to a parent ZALDETIAGrid. The constructor
 * subscribes to the CellFactory's events, and then InitTable builds a 10 by 6 grid. RedimEditRow
 * and RedimEditColumn grow or shrink the grid, and ReArrangeCell re-adds the cells as child
 * controls and sizes the panel, whose resize then spreads the cells evenly. Mouse-down on a cell
 * fixes the start cell, moves extend the selection to the cell under the pointer, and mouse-up
 * raises AfterSelected. The context menu locks or unlocks the selection as groups tracked in
 * lockedCellCollections.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.ZALDETIAGridResources;

#endregion

namespace ZALDETIA
{
	/// <summary>
	/// Summary description for WorkSheet.
	/// </summary>
	public class WorkSheet : System.Windows.Forms.Panel
	{
		#region Private Fields

		private int rows;                 // number of rows
		private int cols;                 // number of columns
		private Cell [,] cells;           // Cell array
		/// <summary>
		/// Pixel gap between neighbouring cells, used in every layout calculation; nothing here
		/// assigns it, so it stays 0 and the cells touch.
		/// </summary>
		private int cellSpace;      
		private CellFactory cellfactory;  // CellFactory instance
		private ImageObjectCollection images;

		/// <summary>
		/// Anchor of a drag selection, set on mouse-down. endSelectCell is the cell last under the
		/// pointer, so SelectCell runs only when the pointer enters a different cell.
		/// </summary>
		private Cell startSelectCell;
		private Cell endSelectCell;

		/// <summary>
		/// Left and top margins set by OnResize so the evenly sized cells are centred;
		/// SetCellsWidth and SetCellsHeight start the first column and the first row here.
		/// </summary>
		private int xOffset=0;
		private int yOffset=0;

		private CellFormat editCellformat;
		/// <summary>
		/// True while a drag selection is in progress; OnCellMouseMove and OnCellClick do nothing
		/// unless it is set.
		/// </summary>
		private bool selectMode;
        /// <summary>
        /// Cells in the order they became selected, without duplicates; the lock menu and
        /// DrawGroupCell depend on that order.
        /// </summary>
        private CellCollection selectedCells;
        /// <summary>
        /// Holds one CellCollection per lock operation; unlocking any member releases its whole
        /// group.
        /// </summary>
        private ArrayList lockedCellCollections;
        private bool m_bAddImageMenuOptionVisible;
		#endregion Private Fields

        #region Event And Delegate

        public event System.EventHandler AfterSelected;

        public event System.Windows.Forms.MouseEventHandler CellMouseDown;
        public event System.Windows.Forms.MouseEventHandler CellMouseUp;
        public event System.Windows.Forms.MouseEventHandler CellMouseMove;
        public event System.EventHandler CellClick;
        public event System.Windows.Forms.DragEventHandler CellDragEnter;
        public event System.Windows.Forms.DragEventHandler CellDragDrop;
        #endregion Event And Delegate

        #region Private Components
        private ContextMenu cellMenu;
        private MenuItem menuAddImage;
        private MenuItem menuSeparator;
        private MenuItem menuLockCell;
        private MenuItem menuUnlockCell;
        private System.ComponentModel.Container components;
        #endregion

		#region Read-Write default properties
		/// <summary>
		/// Size given to newly created cells; SetCellsWidth and SetCellsHeight overwrite these
		/// values with the size from the last resize.
		/// </summary>
		private int defaultCellWidth = 50;
		private int defaultCellHeight = 25;
		#endregion

		#region Construction and Destruction
		public WorkSheet()
		{
			InitializeComponent();
			// The panel paints itself, double-buffered, and repaints whenever it is resized.
			this.SetStyle(ControlStyles.UserPaint,true);
			this.SetStyle(ControlStyles.AllPaintingInWmPaint,true);
			this.SetStyle(ControlStyles.ResizeRedraw,true);
			this.SetStyle(ControlStyles.DoubleBuffer,true);

			editCellformat = new CellFormat();
			cellfactory = new CellFactory();
			// The handlers are attached before InitTable creates any cells, so no factory event
			// raised while the grid is built is missed.
			cellfactory.AfterSelected +=new EventHandler(OnCellsAfterSelected);
			cellfactory.AfterUnselected+=new EventHandler(OnCellsAfterUnselected);
			cellfactory.CellMouseDown+=new MouseEventHandler(OnCellMouseDown);
			cellfactory.CellMouseUp+=new MouseEventHandler(OnCellMouseUp);
			cellfactory.CellMouseMove+=new MouseEventHandler(OnCellMouseMove);
            cellfactory.CellClick +=new EventHandler(OnCellClick);
			cellfactory.CellDragEnter+=new DragEventHandler(OnCellDragEnter);
			cellfactory.CellDragDrop+=new DragEventHandler(OnCellDragDrop);
			images = new ImageObjectCollection();
			selectedCells = new CellCollection();
            lockedCellCollections = new ArrayList();
            m_bAddImageMenuOptionVisible = true;
			InitTable();
		}

		/// <summary>
		/// Resource Clean Up
		/// </summary>
		/// <param name="disposing"></param>
		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
                // Clear walks the cell array, so it must run before cells is set to null.
                this.Clear();
				cells = null;
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WorkSheet));

            this.cellMenu = new System.Windows.Forms.ContextMenu();
            this.menuAddImage = new System.Windows.Forms.MenuItem();
            this.menuSeparator = new System.Windows.Forms.MenuItem();
            this.menuLockCell = new System.Windows.Forms.MenuItem();
            this.menuUnlockCell = new System.Windows.Forms.MenuItem();
            this.SuspendLayout();
            // 
            // cellMenu
            // 
            this.cellMenu.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuAddImage,
            this.menuSeparator,
            this.menuLockCell,
            this.menuUnlockCell});
            // 
            // menuAddImage
            // 
            this.menuAddImage.Index = 0;
            resources.ApplyResources(this.menuAddImage, "menuAddImage");
            this.menuAddImage.Click += new System.EventHandler(this.menuAddImage_Click);
            // 
            // menuSeparator
            // 
            this.menuSeparator.Index = 1;
            resources.ApplyResources(this.menuSeparator, "menuSeparator");
            // 
            // menuLockCell
            // 
            this.menuLockCell.Index = 2;
            resources.ApplyResources(this.menuLockCell, "menuLockCell");
            this.menuLockCell.Click += new System.EventHandler(this.menuLockCell_Click);
            // 
            // menuUnlockCell
            // 
            this.menuUnlockCell.Index = 3;
            resources.ApplyResources(this.menuUnlockCell, "menuUnlockCell");
            this.menuUnlockCell.Click += new System.EventHandler(this.menuUnlockCell_Click);
            // 
            // WorkSheet
            // 
            this.ContextMenu = this.cellMenu;
            resources.ApplyResources(this, "$this");
            this.ResumeLayout(false);

        }

        private void SetMenu()
        {
            bool bLockExist = false;
            bool bUnlockExist = false;
            // Scans the selection once, noting whether it holds locked cells, unlocked cells or
            // both.
            for (int i = 0; i < selectedCells.Count; i++)
            {
                if (((Cell)selectedCells[i]).Locked)
                    bLockExist = true;
                else
                    bUnlockExist = true;
            }
            this.menuAddImage.Visible = m_bAddImageMenuOptionVisible;
            // Index 1 is the separator, which is hidden together with the add-image item.
            this.cellMenu.MenuItems[1].Visible = m_bAddImageMenuOptionVisible;
            // A mixed selection allows lock and unlock but no image. An all-locked selection
            // allows only unlock, and an all-unlocked one allows image and lock. An empty
            // selection disables all three. E.g. two selected cells, one of them locked, enable
            // both lock items and disable add-image.
            if (bLockExist && bUnlockExist)
            {
                this.menuAddImage.Enabled = false;
                this.menuLockCell.Enabled = true;
                this.menuUnlockCell.Enabled = true;
            }
            else if (bLockExist)
            {
                this.menuAddImage.Enabled = false;
                this.menuLockCell.Enabled = false;
                this.menuUnlockCell.Enabled = true;
            }
            else if (bUnlockExist)
            {
                this.menuAddImage.Enabled = true;
                this.menuLockCell.Enabled = true;
                this.menuUnlockCell.Enabled = false;
            }
            else
            {
                this.menuAddImage.Enabled = false;
                this.menuLockCell.Enabled = false;
                this.menuUnlockCell.Enabled = false;
            }
        }
		#endregion

		#region Public Properties and Methods
        public bool AddImageMenuOptionVisible
        {
            get
            {
                return this.m_bAddImageMenuOptionVisible;
            }
            set
            {
                this.m_bAddImageMenuOptionVisible = value;
            }
        }

		public CellFormat CellStyle 
		{
			get
			{
				if (editCellformat==null)
				{
					// Created lazily, so the getter still returns a usable format after null has
					// been set.
					editCellformat = new CellFormat();
				}
				return editCellformat;
			}
			set
			{
				// Replaces only the reference and repaints; cells created afterwards by
				// AddNewEditRow and AddNewEditColumn receive the new format through the factory.
				if (editCellformat !=value)
				{
					editCellformat = value;
					this.Refresh();
				}
			}
		}

		/// <summary>
		///  Get or Set the number of rows in the current WorkSheet 
		/// </summary>
		public int Rows
		{
			get
			{
				return rows;
			}
			set
			{
				// The change test runs before clamping. With rows at 1, setting 0 passes the test
				// and is clamped to 1, and OnRowChanged still runs and re-adds every cell without
				// resizing anything.
				if (rows!=value)
				{
					if(value<1)
					{
						value=1;
					}
					rows=value;
					OnRowChanged();
				}
			}
		}

		/// <summary>
		///  Get or Set the number of cols in the current WorkSheet 
		/// </summary>
		public int Cols
		{
			get
			{
				return cols;
			}
			set
			{
				// Same order as Rows: a value below 1 becomes 1 after the change test, and the
				// grid is then rebuilt.
				if (cols!=value)
				{
					if(value<1)
					{
						value=1;
					}
					cols=value;
					OnColumnChanged();
				}
			}
		}

        public CellCollection SelectedCells
        {
            get
            {
                return this.selectedCells;
            }
        }

		/// <summary>
		/// Two-dimension array of Cell 
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Cell [,] Cells
		{
			get
			{
				return cells;
			}
			set
			{
				// Replaces the array without touching rows or cols, so the caller must supply an
				// array whose lengths equal them, because every loop here indexes by those fields.
				if (cells!=value)
				{
					cells = value;
				}
			}
		}
		
		public bool SelectMode
		{
			get{return selectMode;}
			set{selectMode = value;}
		}

		/// <summary>
		/// Clear all the contents in the current WorkSheet
		/// </summary>
		public void Clear()
		{
			this.images.Clear();
			// Cells are emptied in place rather than removed, so the grid keeps its dimensions;
			// the selection and lock-group lists are emptied afterwards.
			for (int i = 0; i<rows ;i++)
				for (int j=0;j<cols;j++)
			{
                this.cells[i, j].Clear();
			}
            this.selectedCells.Clear();
            this.lockedCellCollections.Clear();
		    this.Invalidate(true);
            
		}

        /// <summary>
        /// An empty list does nothing and raises no event. A null cellText leaves each cell's text
        /// as it is; any other value, even an empty string, overwrites it. Parent must be a
        /// ZALDETIAGrid, or the cast below throws.
        /// </summary>
        public void LockCells(CellCollection lockCells,bool lockedCell,string cellText) 
        {
            if (lockCells.Count == 0)
                return;
            CellEventArgs e = new CellEventArgs();
            CellCollection changedCells = new CellCollection();
            e.Cells = changedCells;

            // Locking marks only cells that are not yet locked and records them as one new group,
            // even when none changed; DrawGroupCell then borders that group.
            if (lockedCell)
            {
                foreach (Cell cell in lockCells)
                {
                    if (!cell.Locked)
                    {
                        if(cellText != null)
                            cell.Text = cellText;
                        cell.Locked = true;
                        changedCells.Add(cell);
                    }
                } 
                this.lockedCellCollections.Add(changedCells);
                this.DrawGroupCell(changedCells);
            }
            else
            {
                foreach (Cell cell in lockCells)
                {
                    if (cell.Locked)
                    {
                        bool cellUnlocked = false;
                        if (this.lockedCellCollections != null && this.lockedCellCollections.Count > 0)
                        {
                            // Collections are removed only after the scan, because removing from
                            // lockedCellCollections inside its own foreach would make the
                            // enumerator throw.
                            List<CellCollection> removeLockedCollections = new List<CellCollection>();
                            foreach (CellCollection cellCollection in this.lockedCellCollections)
                            {
                                // Unlocking one member releases its whole group. E.g. if cells
                                // (0,0) to (1,1) were locked together and only (1,1) is unlocked,
                                // all four cells unlock and appear in changedCells.
                                if (cellCollection.Contains(cell))
                                {
                                    cellUnlocked = true;
                                    foreach (Cell groupCell in cellCollection)
                                    {
                                        if (groupCell.Locked)
                                        {
                                            if (cellText != null)
                                                groupCell.Text = cellText;
                                            groupCell.Locked = false;
                                            changedCells.Add(groupCell);
                                        }
                                    }
                                    removeLockedCollections.Add(cellCollection);
                                }
                            }
                            foreach (CellCollection removeCollection in removeLockedCollections)
                            {
                                this.lockedCellCollections.Remove(removeCollection);
                            }
                        }
                        // A locked cell that belongs to no recorded group is unlocked on its own.
                        if (!cellUnlocked)
                        {
                            if (cellText != null)
                                cell.Text = cellText;
                            cell.Locked = false;
                            changedCells.Add(cell);
                        }
                    }
                }
                ClearGroupBorder(changedCells);
            }
            foreach (Cell changedCell in changedCells)
            {
                changedCell.Refresh();
            }
            // The grid's After events receive the changed cells both as an argument and in
            // e.Cells, which is the same collection.
            ZALDETIAGrid grid = (ZALDETIAGrid)this.Parent;
            if (lockedCell)
                grid.RaiseAfterLocked(changedCells, e);
            else
            {
                grid.RaiseAfterUnlocked(changedCells, e);
                // Drops groups that have no locked members left after this pass.
                this.CheckUnlockCell();
            }
        }

		
		/// <summary>
		/// Returns the cell on a specific point
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		/// <returns></returns>
		public Cell GetCellAtPosition(int x, int y)
		{
			// Rows are located from column 0's Y positions and columns from row 0's X positions,
			// so rows and columns must be aligned across the grid.
			int i;
			int rowAt=-1;
			int colAt=-1;
			// find row
			for(i=1; i< rows ; i++)
			{
				// Picks the row before the first row that starts below y. E.g. with rows at Y=10,
				// 35 and 60 and y=40, i=1 fails (40<35 is false) and i=2 succeeds, giving row 1. A
				// y above the grid gives row 0.
				if(y< cells[i,0].Location.Y)
				{
					rowAt = (i-1);
					break;
				}
			}
			// Any y at or below the last row's top, even past the grid's bottom, maps to the last
			// row; this also sets the row when the loop never broke.
			if (y>=cells[rows-1,0].Location.Y)
			{
				rowAt=rows-1;
			}
			// find col
			for(i=1; i< cols ; i++)
			{
				if(x< cells[0,i].Location.X)
				{
					colAt = (i-1);
					break;
				}
			}
			if(x>=cells[0,cols-1].Location.X)
			{
				colAt=cols-1;
			}

			// Null arises only for a one-row or one-column grid, where the loop does not run and a
			// point before the first cell leaves -1.
			if( colAt ==-1 || rowAt ==-1)
			{
				return null;
			}

			// return a cell
			return cells[rowAt, colAt];
		}
        #endregion

		#region Private Methods

		#region Structure Methods

		private void InitTable()
		{
			// Starts from a single cell at (10,10) that fixes the first row's and first column's
			// position and size. The rows are grown first, with one column, and then the columns
			// are added across all 10 rows.
			cells = new Cell [1,1];
			Cell cell = cellfactory.CreateInstance(CellTypes.EditCell,editCellformat);
			cell.Location = new Point(10,10);
			cell.Size = new Size(defaultCellWidth, defaultCellHeight);
			cell.Row = 0;
			cell.Col = 0;
			cells[0,0] = cell;
			rows=1;
			cols=1;
			RedimEditRow(10);
			RedimEditColumn(6);
			ReArrangeCell();			
		}

		/// <summary>
		/// redimension the matrix or resize without losing references
		/// </summary>
		/// <param name="newrows"></param> The number of rows after redimension
		/// <param name="newcols"></param> The number of columns after redimension
		private void RedimMatrix(int newrows, int newcols)	// matrix redimension
		{
			// if matrix was NULL
			if(cells == null)
			{
				cells = new Cell [newrows , newcols];
			}
			else	// matrix resize
			{
				// if the matrix dimensions are not equal to new dimensions
				if(newrows != rows || newcols != cols)
				{
					// hold the matrix on another
					Cell [,] TempCell = cells;
					// find the minimum rows and columns for copy references

					int min_rows = Math.Min(TempCell.GetLength(0), newrows);
					int min_cols = Math.Min(TempCell.GetLength(1), newcols);

					// remove and destroy extra rows
					for( int i = min_rows; i < TempCell.GetLength(0); i++)
					{
						for( int j = 0; j < TempCell.GetLength(1); j++)
						{
							this.RemoveCell(i, j);
						}
					}

					// remove and destroy extra cols
					for( int i = 0; i < min_rows; i++)
					{
						for( int j = min_cols; j < TempCell.GetLength(1); j++)
						{
                            this.RemoveCell(i, j);
						}
					}						

					// redimension the matrix
					cells = new Cell [newrows , newcols];

					// reassign the references
					for( int i = 0; i < min_rows; i++)
					{
						for( int j = 0; j < min_cols; j++)
						{
							cells[i, j] = TempCell [i , j];
						}
					}
				}
			}
			// re-calculating rows and columns number
			rows = cells.GetLength(0);
			cols = cells.GetLength(1);
		}

        private void RemoveCell(int row, int col)
        {
            // Deselects the cell before releasing the slot; the Cell control stays among Controls
            // until ReArrangeCell clears them.
            if (cells[row, col] != null)
            {
                cells[row, col].Selected = false;
                cells[row, col] = null;
            }
        }
		/// <summary>
		/// Add new editRow when redimension the Table
		/// </summary>
		/// <param name="row"></param>
		private void AddNewEditRow(int row)
		{
			// Row 0 is skipped because every new cell is placed from the cell above it; rows must
			// therefore be added in ascending order so that row-1 already exists.
			if(row==0)return;
			for (int j=0;j<cols;j++)
			{
				cells[row, j] = cellfactory.CreateInstance(CellTypes.EditCell, editCellformat);
				int leftPosition;
				if (j!=0)
				{
					// The left edge follows the left neighbour in the same row, and the first
					// column aligns with cell (0,0).
					leftPosition = cells[row,j-1].Right+cellSpace;
				}
				else
				{
					leftPosition = cells[0,0].Left;
				}

				// The top sits cellSpace below the cell above, e.g. 35 when that cell's bottom is
				// 35 and cellSpace is 0. The width is copied from row 0 of the same column.
				cells[row, j].Location = new Point(leftPosition, cells[row-1,j].Bottom+cellSpace);
				cells[row, j].Size = new Size(cells[0,j].Width,defaultCellHeight);
				cells[row, j].Row = row;
				cells[row, j].Col = j;
			}
		}
		/// <summary>
		///  Add new editColumn when redimension the Table
		/// </summary>
		/// <param name="col"></param>
		private void AddNewEditColumn(int col)
		{
			// Column 0 is skipped. Each new cell takes its x from row 0's previous column, its top
			// from the cell above in the new column and its height from its left neighbour, so
			// columns must be added left to right.
			if(col==0)return;

			for (int i=0;i<rows ;i++)
			{
				cells[i, col] = cellfactory.CreateInstance(CellTypes.EditCell,editCellformat);
				int topPosition;
				if (i!=0)
				{
					topPosition = cells[i-1,col].Bottom+cellSpace;
				}
				else
				{
					topPosition = cells[0,0].Top;
				}
				cells[i, col].Location = new Point(cells[0,col-1].Right+cellSpace, topPosition);
				cells[i, col].Size = new Size(defaultCellWidth,cells[i,col-1].Height);
				cells[i, col].Row = i;
				cells[i, col].Col = col;
			}
		}

		/// <summary>
		/// redimension to new EditRows size
		/// </summary>
		/// <param name="newRows"></param>
		private void RedimEditRow(int newRows)
		{
			// Requires cols to equal the array's column count, because both the new array and
			// AddNewEditRow use that field.
			if(cells ==null) 
				throw new Exception("Cell is null");

			int i,j;
			Cell [,] tmpCells = cells;
			int oldRow = tmpCells.GetLength(0);       
			int minRow =  Math.Min(tmpCells.GetLength(0),newRows);

			if(oldRow!=newRows)
			{		
				// When shrinking, cells in rows at or beyond newRows are deselected and dropped
				// before the copy.
				for(i=minRow;i<tmpCells.GetLength(0);i++)
					for(j=0;j<tmpCells.GetLength(1);j++)
                    {
                        this.RemoveCell(i, j);
                    }

				cells = new Cell[newRows, cols];
				for(i=0;i<minRow; i++)
					for(j=0;j<cols;j++)
					{
						cells[i,j]= tmpCells[i,j];
					}

				// add new editRows
				for(i=minRow; i<newRows;i++)
					this.AddNewEditRow(i); 
			}
			tmpCells=null;
			// rows is updated last; AddNewEditRow uses only cols, so it works before this
			// assignment.
			rows = newRows;
		}

		/// <summary>
		/// redimension to new EditColumn size
		/// </summary>
		/// <param name="newCols"></param>
		private void RedimEditColumn(int newCols)
		{
			// Mirrors RedimEditRow but needs rows to equal the array's row count, because both the
			// new array and AddNewEditColumn loop over that field.
			if(cells ==null) 
				throw new Exception("Cell is null");

			int oldCol,minCol;
			int i, j;
			Cell [,] tmpCells = cells;			
			minCol=Math.Min(tmpCells.GetLength(1),newCols);
			oldCol=tmpCells.GetLength(1);
			if(oldCol!=newCols)
			{
				// remove and destroy extra cols
				for(i= 0;i<tmpCells.GetLength(0);i++)
					for(j=minCol;j<tmpCells.GetLength(1);j++)
                    {
                        this.RemoveCell(i, j);
                    }

				cells = new Cell[rows,newCols];

				for(i=0;i<rows; i++)
					for(j=0;j<minCol;j++)
					{
						cells[i,j]= tmpCells[i,j];
					}

				// add new editColumns
				for(i=minCol; i<newCols;i++)
					this.AddNewEditColumn(i); 

			}

			tmpCells=null;
			cols = newCols;
		}

		/// <summary>
		/// rearrange the cells
		/// </summary>
		private void ReArrangeCell()
		{
			 // Removes every child control and re-adds the current cells, so the controls of
			 // dropped cells disappear.
			 this.Controls.Clear();
			
			for (int i = 0; i < rows; i++)
				for (int j = 0; j < cols; j++)
					if (cells[i, j] != null)
						this.Controls.Add(cells[i, j]);
			
			// Sizes the panel to the last column's right edge and the last row's bottom. E.g.
			// after InitTable, six 50-pixel cells from x=10 give Width 310, and ten 25-pixel rows
			// from y=10 give Height 260. A change raises OnResize, which redistributes the cells.
			if (cells[0, cols - 1] != null)
				this.Width = cells[0, cols - 1].Right;
			if (cells[rows - 1, 0] != null)
				this.Height = cells[rows - 1, 0].Bottom;
		}

		#endregion

		#region Cell Event
		protected void OnCellsAfterSelected(object sender, System.EventArgs e) 
		{	
			Cell cell = (Cell)sender;
			// Ignores repeated notifications so each cell appears only once; the cell is repainted
			// either way.
			if (!this.selectedCells.Contains(cell))
			{
                this.selectedCells.Add(cell);
			}
			cell.Invalidate();
		}

		protected void OnCellsAfterUnselected(object sender, System.EventArgs e) 
		{
			Cell cell = (Cell)sender;
			if (this.selectedCells.Contains(cell))
			{
                this.selectedCells.Remove(cell);
				cell.Invalidate(true);
			}
		}

		private void RaiseAfterSelected(object sender, System.EventArgs e) 
		{
            if (this.AfterSelected != null)
            {
                this.AfterSelected(sender, e);
            }
		}


		protected void OnCellMouseDown(object sender, System.Windows.Forms.MouseEventArgs e) 
		{
			Cell cellSender = (Cell)sender;

			// A left press always starts a new selection. A right press keeps the current
			// multi-cell selection only when it lands on one of its cells, so the context menu
			// acts on that selection. E.g. a right-click inside a 4-cell selection keeps all four
			// cells, while a right-click elsewhere selects only the clicked cell.
			if (e.Button == MouseButtons.Left || this.selectedCells.Count <= 1 || !this.selectedCells.Contains(cellSender))
			{
                this.startSelectCell = cellSender;
				this.selectMode = false;
				this.ClearSelectedItems();
				this.startSelectCell.Selected=true;
				this.selectMode = true;
			}
            // The menu state is set on every press, from the selection just made or kept, before
            // the menu can open.
            this.SetMenu();
            if (this.CellMouseDown != null)
            {
				this.CellMouseDown(sender, e);
			}
		}

		protected void OnCellMouseUp(object sender, System.Windows.Forms.MouseEventArgs e) 
		{
			this.selectMode=false;
			// On a left release the anchor cell is selected again before AfterSelected is raised.
			if (e.Button == MouseButtons.Left && this.startSelectCell!=null)
			{
				this.startSelectCell.Selected=true;
			}
            if (this.selectedCells.Count > 0)
			{
				RaiseAfterSelected(this, System.EventArgs.Empty);
			}
            if (this.CellMouseUp != null)
            {
				this.CellMouseUp(sender, e);
			}
		}

		protected void OnCellMouseMove(object sender, System.Windows.Forms.MouseEventArgs e) 
		{
			if (!this.selectMode) return;
			Cell cellSender = (Cell)sender;

			// e is relative to the sender, the cell where the press started, so adding that cell's
			// location gives sheet coordinates. E.g. with the sender at (60,35) and e at (70,5),
			// the point (130,40) falls in row 1 and column 2 when rows start at 10, 35, 60 and
			// columns at 10, 60, 110, 160.
			int x = cellSender.Location.X + e.X;
			int y = cellSender.Location.Y + e.Y;
			Cell cell = GetCellAtPosition(x,y);
			if (this.endSelectCell != cell)
			{
				this.endSelectCell = cell;
                this.SelectCell(this.startSelectCell, this.endSelectCell);
			}
            if (this.CellMouseMove != null)
            {
				// Subscribers receive the cell under the pointer as sender, which may be null.
				this.CellMouseMove(cell, e);
			}
		}

        protected void OnCellClick(object sender, System.EventArgs e)
        {
            // Forwards a click only during a selection gesture and ends that gesture, so later
            // moves stop extending the selection.
            if (!this.selectMode) return;
            this.selectMode = false;
            if (this.CellClick != null)
            {
                this.CellClick(sender, e);
            }
        }
		protected void OnCellDragEnter(object sender, System.Windows.Forms.DragEventArgs e) 
		{
			// Parent must be a ZALDETIAGrid or the cast throws; the grid is notified before the
			// sheet's own subscribers.
			ZALDETIAGrid grid= (ZALDETIAGrid)this.Parent;
			grid.RaiseCellDragEnter(e);
            if (this.CellDragEnter != null)
            {
				this.CellDragEnter(sender, e);
			}
		}

		protected void OnCellDragDrop(object sender, System.Windows.Forms.DragEventArgs e) 
		{
			Cell cellSender = (Cell)sender;			
			// Replaces the drop's screen coordinates with the target cell's location inside the
			// sheet and passes this copy to both the grid and the sheet's own subscribers.
			DragEventArgs currentEvent=new DragEventArgs(e.Data,e.KeyState,cellSender.Location.X,cellSender.Location.Y, e.AllowedEffect,e.Effect);

			ZALDETIAGrid grid= (ZALDETIAGrid)this.Parent;
			grid.RaiseCellDragDrop(currentEvent);
            if (this.CellDragDrop != null)
            {
				this.CellDragDrop(sender, currentEvent);
			}
		}
		#endregion

		#region size event handle

		private void OnRowChanged()
		{
			if (this.cells !=null)
			{
				// The setter has already stored the new count, and RedimEditRow receives it as the
				// target size.
				this.RedimEditRow(rows);
				this.ReArrangeCell();
			}
		}
		private void OnColumnChanged()
		{
			if (this.cells !=null)
			{
				this.RedimEditColumn(cols);
				this.ReArrangeCell();
			}
		}

		#endregion

        #region My Event Handle
        protected override void OnMouseDown(System.Windows.Forms.MouseEventArgs e)
        {
            base.OnMouseDown(e);
            // Captures the mouse so the sheet keeps receiving moves and the release while the
            // pointer is outside it.
            this.Capture = true;
        }

        protected override void OnMouseUp(System.Windows.Forms.MouseEventArgs e)
        {
            base.OnMouseUp(e);
            this.Capture = false;
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
        }

        private void menuAddImage_Click(object sender, EventArgs e)
        {
            OpenFileDialog imageFile = new OpenFileDialog();
            imageFile.Filter = "Images File|*.bmp;*.png;*.jpg;*.jpge;*.gif";
            
            if (imageFile.ShowDialog(this) == DialogResult.OK)
            {
                // The selection is checked after the dialog closes, and the image goes only to the
                // first selected cell.
                if (this.selectedCells.Count == 0)
                    return;
                                
                this.AddImage((Cell)this.selectedCells[0], imageFile.FileName);
            }
        }

        private void menuLockCell_Click(object sender, EventArgs e)
        {
            if (this.selectedCells.Count > 0)
            {
                // Null text keeps the cells' contents when locking; unlocking passes an empty
                // string, which clears the text of each cell it unlocks.
                this.LockCells(this.selectedCells, true,null);
            }
        }

        private void menuUnlockCell_Click(object sender, EventArgs e)
        {
            if (this.selectedCells.Count > 0)
            {
                this.LockCells(this.selectedCells, false, string.Empty);
            }
        }

        private void DrawGroupCell(CellCollection groupCells)
        {
            if (groupCells.Count > 0)
            {
                // The group's corners are taken from its first and last members, so the outline is
                // right only when the first member is top-left and the last is bottom-right. E.g.
                // cells (0,0), (0,1), (1,0) and (1,1) in that order give (0,1) a top and a right
                // border and give (1,0) a left and a bottom border.
                Cell firstCell = groupCells[0];
                int firstRow = firstCell.Row;
                int firstCol = firstCell.Col;

                Cell lastCell = groupCells[groupCells.Count - 1];
                int lastRow = lastCell.Row;
                int lastCol = lastCell.Col;
                int currentCellCol;
                int currentCellRow;
                foreach (Cell cell in groupCells)
                {
                    currentCellCol = cell.Col;
                    cell.LeftBorder = currentCellCol == firstCol;
                    cell.RightBorder = currentCellCol == lastCol;

                    currentCellRow = cell.Row;
                    cell.TopBorder = currentCellRow == firstRow;
                    cell.BottomBorder = currentCellRow == lastRow;
                }
            }
        }

        private void ClearGroupBorder(CellCollection groupCells)
        {
            if (groupCells.Count == 0)
                return;
            for (int i = 0; i < groupCells.Count; i++)
            {
                groupCells[i].LeftBorder = false;
                groupCells[i].RightBorder = false;
                groupCells[i].TopBorder = false;
                groupCells[i].BottomBorder = false;
                // Resets all four borders on every cell and repaints it.
                groupCells[i].Invalidate();
            }
        }

        private void CheckUnlockCell()
        {
            int collectionIndex;
            int cellIndex;
            bool cellLocked = false;
            // Finds groups with no locked member left, clears their borders and removes them from
            // lockedCellCollections.
            for (collectionIndex = 0; collectionIndex < this.lockedCellCollections.Count; collectionIndex++)
            {
                cellLocked = false;
                CellCollection cells = (CellCollection)this.lockedCellCollections[collectionIndex];
                for (cellIndex = 0; cellIndex < cells.Count; cellIndex++)
                {
                    if (cells[cellIndex].Locked)
                        cellLocked = true;
                }
                if (!cellLocked)
                {
                    ClearGroupBorder(cells);
                    this.lockedCellCollections.RemoveAt(collectionIndex);
                }
            }
        }
        #endregion
        #region Set Properties

        private void SetCellsWidth(int width)
		{
			int i, j, left;
			for(i = 0 ; i < rows ; i ++)
			{
				for(j = 0 ; j < cols ; j ++)
				{
					// Columns are laid out from xOffset, each starting cellSpace after its left
					// neighbour's new right edge, which is why j must run in ascending order.
					left = xOffset;
                    if (j != 0)
                    {
                        left = cells[i, j - 1].Right + this.cellSpace;
                    }
					cells[i ,j].Width = width;
					cells[i ,j].Left = left;
				}
			}
			// Columns created later take this width.
			defaultCellWidth = width;
		}

		private void SetCellsHeight(int height)
		{
			int i, j, top;
			for(i = 0 ; i < rows ; i ++)
			{
				for(j = 0 ; j < cols ; j ++)
				{
					// Rows are stacked from yOffset, each starting cellSpace below the already
					// moved cell above it.
					top = yOffset;
                    if (i != 0)
                    {
                        top = cells[i - 1, j].Bottom + this.cellSpace;
                    }
					cells[i ,j].Height = height;
					cells[i ,j].Top = top;
				}
			}
			defaultCellHeight = height;
		}
		#endregion

		#region Other Methods
		private void SelectCell(Cell from, Cell to)
		{
            int col = 0;
            int row = 0;
			try
			{
				if(from==null || to == null) 
					return;
				int startRow = Math.Min(from.Row,to.Row);
				int endRow = Math.Max(from.Row,to.Row);
				int startCol = Math.Min(from.Col,to.Col);
				int endCol = Math.Max(from.Col,to.Col);
                // When more than one cell is already selected, the area from the new rectangle's
                // start out to the selection's farthest row and column is deselected first, so
                // shrinking a drag drops the cells that fall outside.
                if (this.selectedCells.Count > 1)
                {
                    int maxRow = 0, maxCol = 0;
                    for (row = 0; row < this.selectedCells.Count; row++)
                    {
                        Cell sendCell = this.selectedCells[row];
                        maxRow = Math.Max(sendCell.Row, maxRow);
                        maxCol = Math.Max(sendCell.Col, maxCol);
                    }
                    for (row = 0; row <= maxRow; row++)
                        for (col = startCol; col <= maxCol; col++)
                            cells[row, col].Selected = false;
                    for (col = 0; col <= maxCol; col++)
                        for (row = startRow; row <= maxRow; row++)
                            cells[row, col].Selected = false;
                }
				// Selects every cell of the rectangle spanned by the two corners in either drag
				// direction. E.g. dragging from (3,2) to (1,1) selects rows 1 to 3 and columns 1
				// to 2, six cells.
				for (row = startRow; row <=endRow ;row++)
					for (col =startCol; col<=endCol;col++)
						cells[row, col].Selected = true;
			}
			catch(Exception ex)
			{
                // A failure is shown in a message box, with the row and column the loops had
                // reached, instead of propagating.
                System.Windows.Forms.MessageBox.Show(ex.Message + Strings.Row + row.ToString()+Strings.Col+col.ToString());
			}
		}

		public void ClearSelectedItems()
		{
			for (int i = 0; i < rows ; i++)
				for (int j =0; j < cols ; j++)
			{
				// Walks the whole grid rather than the selection list, and then empties the list.
				cells[i, j].Selected = false;
			}
            this.selectedCells.Clear();
		}

		//add image for cell 
		public void AddImage(Cell cell, string filename)
		{
			// A blank or whitespace-only name, or a null cell, is ignored; a missing or unreadable
			// file makes Image.FromFile throw.
			if (filename.Trim().Equals("") || cell==null)
			{
				return;
			}
			ImageObject image = new ImageObject();
			image.Image = Image.FromFile(filename);
			// The image control is added hidden and replaces every existing child of the cell.
			image.Visible = false;
			cell.Controls.Clear();
			cell.Controls.Add(image);
			cell.Refresh();
		}
		
		#endregion Other Methods

		protected override void OnResize(EventArgs e)
		{
			base.OnResize(e);
			if (cells==null)
			{
				return;
			}
			this.SuspendLayout();
			// Divides the panel evenly and centres the leftover pixels. E.g. Width 310 with 6
			// columns gives newWidth 51 and xOffset round(4/2)=2, and Height 260 with 10 rows
			// gives newHeigth 26 and yOffset 0.
			int newWidth = this.Width/cols;
			int newHeigth = this.Height/rows;

			xOffset = (int)Math.Round((this.Width - newWidth * (cols))/2.0);
			yOffset = (int)Math.Round((this.Height - newHeigth * (rows))/2.0);

			this.SetCellsWidth(newWidth);
			this.SetCellsHeight(newHeigth);
			this.ResumeLayout(true);
			this.Invalidate(true);			
		}
		#endregion Private Methods

	}
}
