/*
 * Forms the common base for a work-sheet cell control: it keeps the cell's grid position, its
 * selection, lock and border flags, and a CellFormat, and turns WinForms input into cell-specific
 * events. Setters act only when the value really changes, and a change to Text, Row, Col or the
 * format raises CellPropertiesChanged. The mouse and click overrides replace the standard Control
 * events with the Cell* events. Drag events reach subscribers only when the cell is selected.
 * Painting is left to subclasses, which read MouseOver as the enter and leave handlers keep it
 * current.
 */
using System;
using System.Windows.Forms;
namespace ZALDETIA
{
	/// <summary>
	/// Base class for a single cell of the work sheet.
	/// </summary>
	public abstract class Cell : Control
	{
		/// <summary>
		/// The format is held by reference, so every cell given the same CellFormat object reads
		/// the same values.
		/// </summary>
		private CellFormat cellformat;
		private int row;
		private int col;
		private bool m_bSelected;
		private bool locked;
		private bool mouseover; 
		private bool leftBorder;
		private bool topBorder;
		private bool rightBorder;
		private bool bottomBorder;
        public event EventHandler CellPropertiesChanged;

        public event EventHandler AfterSelected;

        public event EventHandler AfterUnselected;

        public event MouseEventHandler CellMouseDown;

        public event MouseEventHandler CellMouseUp;

        public event MouseEventHandler CellMouseMove;

        public event EventHandler CellClick;

        public event DragEventHandler CellDragEnter;

        public event DragEventHandler CellDragDrop;

        public event EventHandler AfterLocked;

        public event EventHandler AfterUnlocked;

		#region	Constructors
		protected Cell()
		{
			cellformat = new CellFormat();
			
			// -1 marks a cell not yet placed in the grid; GetRowAndColumnCount counts -1 as one
			// more distinct row and column value.
			row = -1;
			col = -1;
		}

		/// <summary>
		/// Unlike the parameterless constructor, this one turns on user painting, double buffering
		/// and redraw on resize, and lets the cell accept drops; cells built without a format get
		/// none of these.
		/// </summary>
		protected Cell(CellFormat format)
		{
			this.cellformat = format;
			
			row = -1;
			col = -1;

			this.leftBorder = false;
			this.rightBorder = false;
			this.topBorder = false;
			this.bottomBorder = false;
			
			this.AllowDrop = true;

			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.ResizeRedraw, true);
			SetStyle(ControlStyles.DoubleBuffer, true);
		}
		#endregion

		#region	Property
		/// <summary>
		/// Border flags raise no event and do not invalidate, so callers must repaint the cell
		/// themselves after changing them.
		/// </summary>
		public bool LeftBorder 
		{
			get 
			{ 
				return this.leftBorder; 
			}
			set 
			{
				if( this.leftBorder != value ) 
				{
					this.leftBorder = value; 
				}
			}
		}

		public bool RightBorder 
		{
			get 
			{ 
				return this.rightBorder; 
			}
			set 
			{
				if( this.rightBorder != value ) 
				{
					this.rightBorder = value; 
				}
			}
		}

		public bool TopBorder 
		{
			get 
			{ 
				return this.topBorder; 
			}
			set 
			{
				if( this.topBorder != value ) 
				{
					this.topBorder = value; 
				}
			}
		}

		public bool BottomBorder 
		{
			get 
			{ 
				return this.bottomBorder; 
			}
			set 
			{
				if( this.bottomBorder != value ) 
				{
					this.bottomBorder = value; 
				}
			}
		}

		public override string Text 
		{
			get 
			{ 
				return base.Text; 
			}
			set 
			{
				if( base.Text != value) 
				{
					base.Text = value;
					// The event is raised after base.Text is stored and before the repaint is
					// queued, so handlers already see the new text.
					this.OnCellPropertiesChanged(EventArgs.Empty);
					this.Invalidate();
				}

			}
		}

		public int Row 
		{
			get 
			{ 
				return this.row; 
			}
			set 
			{
				if( this.row !=value ) 
				{
					this.row = value;
					this.OnCellPropertiesChanged(EventArgs.Empty);
				}
			}
		}

		public int Col 
		{
			get 
			{ 
				return this.col; 
			}
			set 
			{
				if( this.col != value ) 
				{
					this.col = value;
					this.OnCellPropertiesChanged(EventArgs.Empty);
				}
			}
		}

		protected CellFormat CellFormat 
		{
			get 
			{ 
				return this.cellformat; 
			}
			set 
			{ 
				if( this.cellformat != value ) 
				{
					this.cellformat = value; 
					this.OnCellPropertiesChanged(EventArgs.Empty);
				}
			}
		}

		public bool Selected 
		{
			get 
			{ 
				return m_bSelected; 
			}
			set 
			{ 
				if( this.m_bSelected != value ) 
				{
					this.m_bSelected = value;

					// Selecting goes through OnAfterSelected, which sends EventArgs.Empty;
					// unselecting raises AfterUnselected directly with null as its arguments, so
					// handlers must not read them.
					if( value ) 
					{
						OnAfterSelected(EventArgs.Empty);
					}
					else 
					{
						if( AfterUnselected != null) 
						{
							AfterUnselected( this, null);
						}
					}
				}
			}
		}

		public bool Locked 
		{
			get 
			{ 
				return locked; 
			}
			set 
			{ 
				if( this.locked != value ) 
				{
					this.locked = value; 
					if(value) 
					{
						if(this.AfterLocked != null) 
						{
							this.AfterLocked(this, EventArgs.Empty);
						}
					}
					else 
					{
						if(this.AfterUnlocked != null) 
						{
							this.AfterUnlocked(this, EventArgs.Empty);
						}
					}
				}
			}
		}

		protected bool MouseOver 
		{
			get 
			{ 
				return this.mouseover; 
			}
			set 
			{ 
				this.mouseover = value; 
			}
		}

		#endregion

		#region	Methods
		/// <summary>
		/// Resets the fields directly, so no AfterUnselected or AfterUnlocked event fires; only the
		/// Text assignment notifies, raising CellPropertiesChanged and a repaint when the text was
		/// not already empty. Removing child controls drops any image the cell was showing.
		/// </summary>
		public void Clear() 
		{
			this.m_bSelected = false;
			this.locked = false;
			this.Text = "";
			
			this.leftBorder = false;
			this.rightBorder = false;
			this.topBorder = false;
			this.bottomBorder = false;

			this.AllowDrop = true;

			this.Controls.Clear();
		}
		#endregion

		#region	Overrides
		protected override void OnDragEnter(DragEventArgs e)
		{
			// Only a selected cell accepts a drop; for any other cell the effect is None and
			// CellDragEnter is not raised.
			if( this.m_bSelected) 
			{
				e.Effect = DragDropEffects.All;
			}
			else 
			{
				e.Effect = DragDropEffects.None;
			}
			
			base.OnDragEnter (e);

			if( m_bSelected && CellDragEnter != null) 
			{
				CellDragEnter(this, e);
			}
		}

		protected override void OnDragDrop(DragEventArgs e)
		{
			base.OnDragDrop (e);
			if( m_bSelected && CellDragDrop != null) 
			{
				CellDragDrop(this, e);
			}
		}

		/// <summary>
		/// Base is not called, so the standard MouseDown event does not fire and subscribers must
		/// use CellMouseDown; the up, move and click overrides work the same way.
		/// </summary>
		protected override void OnMouseDown(MouseEventArgs e)
		{
			OnCellMouseDown(e);
		}

		protected override void OnMouseUp(MouseEventArgs e)
		{
			OnCellMouseUp(e);
		}

		protected override void OnMouseMove(MouseEventArgs e)
		{
			OnCellMouseMove(e);
		}
		protected override void OnMouseEnter(EventArgs e)
		{
			mouseover = true;
			Invalidate();
		}

		protected override void OnClick(EventArgs e)
		{
			// Selected is set before CellClick, so click handlers already see the cell as
			// selected, and on a newly selected cell AfterSelected has fired first.
			Selected = true;
			OnCellClick(e);
		}

		protected override void OnMouseLeave(EventArgs e)
		{
			mouseover = false;
			Invalidate();
		}
		#endregion

		#region	Events
		/// <summary>
		/// The e argument is ignored and EventArgs.Empty is passed on.
		/// </summary>
		protected void OnAfterSelected(EventArgs e) 
		{
			if( this.AfterSelected != null) 
			{
				this.AfterSelected(this, EventArgs.Empty);
			}
		}

		protected void OnCellPropertiesChanged(EventArgs e) 
		{
			if( this.CellPropertiesChanged != null) 
			{
				this.CellPropertiesChanged(this, EventArgs.Empty);
			}
		}

		protected void OnCellMouseDown(MouseEventArgs e) 
		{
			if( this.CellMouseDown != null) 
			{
				this.CellMouseDown(this, e);
			}
		}

		protected void OnCellMouseUp(MouseEventArgs e) 
		{
			if( this.CellMouseUp != null) 
			{
				this.CellMouseUp(this, e);
			}
		}

		protected void OnCellMouseMove(MouseEventArgs e) 
		{
			if( this.CellMouseMove != null) 
			{
				this.CellMouseMove(this, e);
			}
		}

		protected void OnCellClick(EventArgs e) 
		{
			if(this.CellClick != null) 
			{
				this.CellClick(this, e);
			}
		}
		#endregion

        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // Cell
            // 
            this.ResumeLayout(false);

        }
	}
}
