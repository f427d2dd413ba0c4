/*
 * Holds the colours, font and text alignment that EditCell reads on every paint, grouped by cell
 * state: normal, selected, locked, and locked while selected. Each setter stores the value and
 * raises the private CellFormatChanged only when the new value differs from the old one. Cells
 * keep a reference to a format, so one instance can style many cells at once.
 */
using System;
using System.Drawing;
namespace ZALDETIA
{
	/// <summary>
	/// Display settings for the cells of the work sheet.
	/// </summary>
	public class CellFormat
	{
		#region	Fields
		/// <summary>
		/// Mapped by EditCell.DrawText to horizontal and vertical StringAlignment; a value outside
		/// the nine named positions leaves text at top left.
		/// </summary>
		private ContentAlignment textAlignment;
		private Font font;
		/// <summary>
		/// Background used when the cell is neither locked nor selected.
		/// </summary>
		private Color backColor;
		private Color foreColor;
		private Color selectionForeColor;
		private Color selectionBackColor;
		/// <summary>
		/// Outline colour at one pixel wide; while the mouse is over the cell, EditCell draws a
		/// 4-pixel red outline instead.
		/// </summary>
		private Color borderColor;

		//Locked cell colors
		private Color lockCellBackColor;
		/// <summary>
		/// Text colour for a locked cell that is not selected.
		/// </summary>
		private Color lockCellForeColor;

		//Locked cell color choice when selected
		private Color lockSelectedColor;
		/// <summary>
		/// Text colour when a cell is both locked and selected, which takes precedence over both
		/// the locked and the selected text colour.
		/// </summary>
		private Color lockSelectedForeColor;

		//Color for group border
		private Color groupColor;

		/// <summary>
		/// Raised through OnCellFormatChanged by each setter after a real change.
		/// </summary>
		private event EventHandler CellFormatChanged;
		#endregion

		#region	Constructor
		/// <summary>
		/// These defaults equal the values ZALDETIAGrid's designer code sets, so a fresh format
		/// looks like the grid's initial style.
		/// </summary>
		public CellFormat()
		{
			textAlignment = ContentAlignment.MiddleCenter;
			font = new Font("Arial",8);
			backColor = Color.AliceBlue;
			foreColor = Color.Black;
			selectionBackColor = Color.SteelBlue;
			selectionForeColor = Color.White;
			borderColor = Color.Blue;
			this.lockCellBackColor = Color.LightGray;
			this.lockCellForeColor = Color.White;
			this.lockSelectedColor = Color.DarkBlue;
			this.lockSelectedForeColor = Color.White;
			this.groupColor = Color.SkyBlue;
		}
		#endregion

		#region	Properties
		public ContentAlignment TextAlignment 
		{
			get 
			{ 
				return this.textAlignment; 
			}
			set 
			{ 
				if( this.textAlignment != value) 
				{
					textAlignment = value; 
					OnCellFormatChanged(EventArgs.Empty);
				}
			}
		}

		public Font Font 
		{
			get 
			{ 
				return this.font; 
			}
			set 
			{
				if( this.font != value) 
				{
					this.font = value;
					OnCellFormatChanged(EventArgs.Empty);
				}
			}
		}

		public Color BackColor 
		{
			get 
			{
				return this.backColor; 
			}
			set 
			{
				if( this.backColor != value) 
				{
					this.backColor = value;
					OnCellFormatChanged(EventArgs.Empty);
				}
			}
		}

		public Color ForeColor 
		{
			get 
			{
				return this.foreColor; 
			}
			set 
			{
				if( this.foreColor != value) 
				{
					this.foreColor =value;
					OnCellFormatChanged(EventArgs.Empty);
				}
			}
		}

		public Color SelectionForeColor 
		{
			get 
			{
				return this.selectionForeColor; 
			}
			set 
			{
				if( this.selectionForeColor != value) 
				{
					this.selectionForeColor = value; 
					OnCellFormatChanged(EventArgs.Empty);
				}
			}
		}

		public Color SelectionBackColor 
		{
			get 
			{
				return this.selectionBackColor; 
			}
			set 
			{
				if( this.selectionBackColor != value) 
				{
					this.selectionBackColor = value; 
					OnCellFormatChanged(EventArgs.Empty);
				}
			}
		}

		public Color BorderColor 
		{
			get 
			{
				return this.borderColor; 
			}
			set 
			{
				if( this.borderColor != value) 
				{
					this.borderColor = value;
					OnCellFormatChanged(EventArgs.Empty);
				}
			}
		}

		public Color LockCellBackColor 
		{
			get 
			{
				return this.lockCellBackColor; 
			}
			set 
			{
				if( this.lockCellBackColor != value) 
				{
					this.lockCellBackColor = value; 
					OnCellFormatChanged(EventArgs.Empty);
				}
			}
		}

		public Color LockCellForeColor 
		{
			get 
			{
				return this.lockCellForeColor; 
			}
			set 
			{
				if( this.lockCellForeColor != value) 
				{
					this.lockCellForeColor = value;
					OnCellFormatChanged(EventArgs.Empty);
				}
			}
		}

		/// <summary>
		/// In EditCell this background takes precedence over LockCellBackColor and
		/// SelectionBackColor whenever a cell is both locked and selected.
		/// </summary>
		public Color LockAndSelectedColor 
		{
			get 
			{
				return this.lockSelectedColor;
			}
			set 
			{
				if( this.lockSelectedColor != value ) 
				{
					this.lockSelectedColor = value;
					OnCellFormatChanged(EventArgs.Empty);
				}
			}
		}

		public Color LockAndSelectedForeColor 
		{
			get 
			{
				return this.lockSelectedForeColor;
			}
			set 
			{
				if( this.lockSelectedForeColor != value ) 
				{
					this.lockSelectedForeColor = value;
					OnCellFormatChanged(EventArgs.Empty);
				}
			}
		}

		/// <summary>
		/// Colour of the 6-pixel lines EditCell draws on the edges whose border flags are set.
		/// </summary>
		public Color GroupColor 
		{
			get 
			{
				return this.groupColor; 
			}
			set 
			{
				if( this.groupColor != value ) 
				{
					this.groupColor = value;
					OnCellFormatChanged(EventArgs.Empty);
				}
			}
		}
		#endregion

		#region	Methods
		/// <summary>
		/// Passes the caller's arguments through unchanged, unlike the cell's raisers that
		/// substitute EventArgs.Empty.
		/// </summary>
		private void OnCellFormatChanged(EventArgs e) 
		{
			if( this.CellFormatChanged != null) 
			{
				this.CellFormatChanged(this, e);
			}
		}
		#endregion
	}
}
