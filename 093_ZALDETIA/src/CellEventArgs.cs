/*
 * Carries a collection of cells along with a grid event, starting with an empty one.
 */
using System;

namespace ZALDETIA
{
	/// <summary>
	/// Summary description for CellEventArgs.
	/// </summary>
	public class CellEventArgs : EventArgs
	{
		private CellCollection cells;
		public CellEventArgs()
		{
			this.cells = new CellCollection();
		}

		public CellCollection Cells
		{
			get 
			{
				// A null set earlier is replaced by a new empty collection, so readers never get
				// null.
				if(this.cells == null) 
				{
					this.cells = new CellCollection();
				}
				return this.cells; 
			}
			set 
			{
				if(this.cells != value) 
				{
					this.cells = value;
				}
			}
		}
	}
}
