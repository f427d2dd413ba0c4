/*
 * Keeps windows on a rectangular grid indexed by column then row, alongside a flat WindowList of
 * the same windows. NumberWide and NumberHigh set the size, and once both hold a value above -1,
 * each change reallocates the grid and empties the list, so dimensions must be set before windows
 * are added. The AddWindow overloads place a window in one or more cells, adopt it into this
 * grid's Windowset, and raise WindowAdded and WindowAddedWithArgs. WindowLocations and GetWindow
 * read the grid back.
 */
using System;
using System.Collections;
using System.Collections.Generic;

namespace WeltaRia
{
	/// <summary>
	/// WindowGrid
	/// </summary>
	public class WindowGrid : MarshalByRefObject, IDisposable
	{
		private AWindowset oWindowset;
		private int rows;
		private int columns;
		private WindowList windows;
		private AWindow[,] gridwindows;

		public WindowGrid()
		{
			this.windows = new WindowList();
			// -1 marks a dimension as unset, and the resize in NumberWide and NumberHigh waits
			// until both are above it.
			this.rows = this.columns = -1;
		}

		public delegate void OnWindowAddedHandler();
		public event OnWindowAddedHandler WindowAdded;

		public class WindowAddedEventArgs : EventArgs
		{
			public WindowAddedEventArgs()
			{ }

			public WindowAddedEventArgs(AWindow value)
			{
				this.mWindow = value;
			}

			private AWindow mWindow;

			public AWindow Window
			{
				get
				{
					return this.mWindow;
				}
				set
				{
					this.mWindow = value;
				}
			}
		}

		public delegate void OnWindowAddedWithArgsHandler(object sender, WindowAddedEventArgs e);
		public event OnWindowAddedWithArgsHandler WindowAddedWithArgs;

		public void Dispose()
		{
			// The windows are copied first, since removing from windows while enumerating it would
			// break the enumeration.
			ArrayList arMyWindows = new ArrayList();
			foreach ( AWindow win in this.windows )
			{
				arMyWindows.Add ( win );
			}

			foreach ( AWindow win in arMyWindows )
			{
				win.Dispose ();
				this.windows.Remove ( win );
			}

			this.gridwindows = null;
		}

		#region " LifeTime Service Overrides "

		/// <summary>
		/// Returning null gives this remoted object a lease that never expires.
		/// </summary>
		public override object InitializeLifetimeService()
		{
			return null;
		}

		#endregion // LifeTime Service Overrides

		public AWindowset Windowset
		{
			get
			{
				return this.oWindowset;
			}
			set
			{
				this.oWindowset = value;
			}
		}

		public WindowList Windows
		{
			get
			{
				return this.windows;
			}
		}

		/// <summary>
		/// Scans every cell and returns each position holding the window, with each position built
		/// as row then column; it returns null, not an empty array, when nothing matches.
		/// </summary>
		public GridPosition[] WindowLocations(AWindow windowin)
		{
			List<GridPosition> locations = new List<GridPosition>();
			GridPosition[] retval = null;

			for (Int32 c = 0; c < this.columns; c++)
			{
				for (Int32 r = 0; r < this.rows; r++)
				{
					if (this.gridwindows[c, r] != null && this.gridwindows[c, r].Equals(windowin))
					{
						locations.Add(new GridPosition(r, c));
					}
				}
			}

			if (0 < locations.Count)
			{
				retval = locations.ToArray();
			}

			return retval;
		}

		public void AddWindow(GridPosition pos, AWindow windowin)
		{
			this.AddWindow(pos, windowin, true);
		}

		private void AddWindow(GridPosition pos, AWindow windowin, Boolean RaiseEvent)
		{
			// With no array yet but both dimensions positive, the grid is reset to one column by
			// one row without raising WindowAdded; with unset dimensions the call throws.
			if (null == this.gridwindows)
			{
				// we assume that if we get here, the user set up the columns and rows before adding the window
				if (this.rows > 0 && this.columns > 0)
				{
					this.rows = this.columns = 1;

					this.ResizeMe(false);
				}
				else
				{
					throw new Exception("Rows and Columns are not specified.");
				}
			}

			windowin.GridPositions.Add(pos);

			this.windows.Add(windowin);

			if (this.oWindowset != null && windowin.ParentWindowset != this.oWindowset)
			{
				windowin.ParentWindowset = this.Windowset;
			}

			// Cells are indexed column first, and a window already in the cell is overwritten here
			// but not removed from Windows.
			this.gridwindows[pos.Column, pos.Row] = windowin;

			if (RaiseEvent == true)
			{
				if (null != this.WindowAdded)
				{
					this.WindowAdded();
				}

				if (null != this.WindowAddedWithArgs)
				{
					this.WindowAddedWithArgs(this, new WindowAddedEventArgs(windowin));
				}
			}
		}

		public AWindow GetWindow(GridPosition pos)
		{
			AWindow retWindow = null;

			// A position past the upper bound of either dimension yields null instead of an
			// exception.
			if (this.gridwindows.GetUpperBound(0) >= pos.Column && this.gridwindows.GetUpperBound(1) >= pos.Row)
			{
				retWindow = this.gridwindows[pos.Column, pos.Row];
			}

			return retWindow;
		}

		/// <summary>
		/// Events are held back per cell and raised once after every position is placed, while
		/// Windows gets the window once per position.
		/// </summary>
		public void AddWindow(GridPosition[] pos, AWindow windowin)
		{
			foreach (GridPosition p in pos)
			{
				this.AddWindow(p, windowin, false);
			}

			if (null != this.WindowAdded)
			{
				this.WindowAdded();
			}

			if (null != this.WindowAddedWithArgs)
			{
				this.WindowAddedWithArgs(this, new WindowAddedEventArgs(windowin));
			}
		}

		public void AddWindow(AWindow windowin)
		{
			if (null == this.gridwindows)
			{
				// we assume that if we get here, the user set up the columns and rows before adding the window
				if (this.rows > 0 && this.columns > 0)
				{
					this.rows = this.columns = 1;
					this.ResizeMe(false);
				}
				else
				{
					throw new Exception("Rows and Columns are not specified.");
				}
			}

			this.windows.Add(windowin);

			if (this.oWindowset != null && windowin.ParentWindowset != this.oWindowset)
			{
				windowin.ParentWindowset = this.Windowset;
			}

			// Uses the positions already stored on the window, so they must be set before this
			// call.
			foreach (GridPosition p in windowin.GridPositions)
			{
				this.gridwindows[p.Column, p.Row] = windowin;
			}

			if (null != this.WindowAdded)
			{
				this.WindowAdded();
			}

			if (null != this.WindowAddedWithArgs)
			{
				this.WindowAddedWithArgs(this, new WindowAddedEventArgs(windowin));
			}
		}

		public int NumberWide
		{
			get
			{
				return this.columns;
			}
			set
			{
				this.columns = value;
				if (this.rows > -1)
				{
					this.ResizeMe(true);
				}
			}
		}

		public int NumberHigh
		{
			get
			{
				return this.rows;
			}
			set
			{
				this.rows = value;
				if (this.columns > -1)
				{
					this.ResizeMe(true);
				}
			}
		}

		/// <summary>
		/// Reallocating discards every placed window; for example, 3 wide by 2 high gives a 3x2
		/// array of empty cells, and Windows is emptied to match.
		/// </summary>
		private void ResizeMe(Boolean RaiseEvent)
		{
			this.windows.Clear();
			this.gridwindows = new AWindow[this.columns, this.rows];

			if (RaiseEvent == true)
			{
				if (null != this.WindowAdded)
				{
					this.WindowAdded();
				}
			}
		}
	}
}
