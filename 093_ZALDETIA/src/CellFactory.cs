/*
 * Builds cells for the grid and attaches to each new cell whatever handlers have been added to the
 * factory's events. Every cell type yields an EditCell, but only the EditCell case wires events;
 * ImageCell and any other value return a cell with no subscribers.
 */
using System;

namespace ZALDETIA
{
	/// <summary>
	/// Summary description for CellFactory.
	/// </summary>
	public class CellFactory
	{
		#region	Constructors
		public CellFactory()
		{	
			
		}
		#endregion
		#region	Events
		public event EventHandler AfterSelected;
	
		public event EventHandler AfterUnselected;

		public event System.Windows.Forms.MouseEventHandler CellMouseDown;

		public event System.Windows.Forms.MouseEventHandler CellMouseUp;

		public event System.Windows.Forms.MouseEventHandler CellMouseMove;

		public event EventHandler CellClick;

		public event System.Windows.Forms.DragEventHandler CellDragEnter;

		public event System.Windows.Forms.DragEventHandler CellDragDrop;

		public event EventHandler AfterLocked;

		public event EventHandler AfterUnlocked;
		#endregion 

		#region	Methods
		public Cell CreateInstance(CellTypes type, CellFormat format) 
		{
			switch( type) 
			{
				case CellTypes.EditCell:
					EditCell cell = new EditCell(format);
					if( this.AfterSelected != null) 
					{
						// += copies the factory's current invocation list into the cell, so
						// handlers added to the factory after this call never reach cells already
						// made.
						cell.AfterSelected += this.AfterSelected;
					}
					if( this.AfterUnselected != null) 
					{
						cell.AfterUnselected += this.AfterUnselected;
					}
					if( this.CellMouseDown != null)
					{
						cell.CellMouseDown += this.CellMouseDown;
					}
					if( this.CellMouseUp != null) 
					{
						cell.CellMouseUp += this.CellMouseUp;
					}
					if( this.CellMouseMove != null)
					{
						cell.CellMouseMove += this.CellMouseMove;
					}
					if( this.CellClick != null) 
					{
						cell.CellClick += this.CellClick;
					}
					if( this.CellDragEnter != null)
					{
						cell.CellDragEnter += this.CellDragEnter;
					}
					if( this.CellDragDrop != null)
					{
						cell.CellDragDrop += this.CellDragDrop;
					}
					if( this.AfterLocked != null) 
					{
						cell.AfterLocked += this.AfterLocked;
					}
					if( this.AfterUnlocked != null) 
					{
						cell.AfterUnlocked += this.AfterUnlocked;
					}
					
					return cell;
				case CellTypes.ImageCell:
					// No handlers are attached here, so none of the factory's subscribers hear
					// from this cell.
					return new EditCell(format);
				default:
					return new EditCell(format);
			}
		}
		#endregion
	}
}
