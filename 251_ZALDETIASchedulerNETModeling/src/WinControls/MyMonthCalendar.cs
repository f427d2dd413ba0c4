// ZALDETIA.WinControls' month calendar: the maker's control library is not in the checkout; written from its caller
// (ModelCalenderControl): a month of day cells, each with its shifts drawn as coloured bars (name and icon), that
// reports a click on a day or on one of its shifts, and a schedule ID dropped on a day's shift.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.WinControls.Component;

namespace ZALDETIA.WinControls.Component
{
	public delegate void ShiftMouseEventHandler(Cell sender, Shift shift, EventArgs e);

	/// <summary>A shift shown in a day's cell.</summary>
	public class Shift
	{
		public string ShiftID;
		public string ShiftInstanceID;
		public string Name;
		public Icon ShiftIcon;
		public Color ShiftColor;
	}

	/// <summary>A day of the month shown and its shifts.</summary>
	public class Cell
	{
		public DateTime CellDate;
		public List<Shift> Shifts = new List<Shift>();
		internal Rectangle Bounds;
	}

	/// <summary>What was dropped (a master schedule's ID) and the day and shift it was dropped on.</summary>
	public class MasterDropData
	{
		public object MasterID;
		public Cell DestinationCell;
		public Shift DestinationShift;
	}
}

namespace ZALDETIA.WinControls
{
	public class MyMonthCalendar : Control
	{
		private const int HeaderHeight = 20;
		private const int ShiftHeight = 14;
		private DateTime m_dtCurrentMonth;
		private List<Cell> m_alDays = new List<Cell>();

		/// <summary>A day was clicked outside its shifts; the sender is the Cell.</summary>
		public event EventHandler DateClicked;
		public event ShiftMouseEventHandler DateShiftClicked;
		/// <summary>A schedule ID was dropped on a day; the sender is the MasterDropData.</summary>
		public event DragEventHandler CellDragDrop;

		public MyMonthCalendar()
		{
			SetStyle(ControlStyles.ResizeRedraw | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer, true);
			GridColor = Color.Gray;
			CurrentMonth = DateTime.Today;
		}

		public Color GridColor { get; set; }

		/// <summary>Any date of the month shown; setting it makes new cells for each day of that month.</summary>
		public DateTime CurrentMonth
		{
			get { return m_dtCurrentMonth; }
			set
			{
				m_dtCurrentMonth = value;
				m_alDays = new List<Cell>();
				DateTime first = new DateTime(value.Year, value.Month, 1);
				for (DateTime d = first; d.Month == first.Month; d = d.AddDays(1))
					m_alDays.Add(new Cell { CellDate = d });
				Invalidate();
			}
		}

		/// <summary>The days of the month shown, first to last.</summary>
		public List<Cell> Days
		{
			get { return m_alDays; }
		}

		private void Layout(Graphics g)
		{
			int width = Math.Max(ClientSize.Width / 7, 1);
			int height = Math.Max((ClientSize.Height - HeaderHeight) / 6, 1);
			int offset = (int)m_alDays[0].CellDate.DayOfWeek;
			for (int i = 0; i < m_alDays.Count; i++)
			{
				int slot = i + offset;
				m_alDays[i].Bounds = new Rectangle(slot % 7 * width, HeaderHeight + slot / 7 * height, width, height);
			}
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			Layout(e.Graphics);
			int width = Math.Max(ClientSize.Width / 7, 1);
			using (Pen grid = new Pen(GridColor))
			using (Brush text = new SolidBrush(ForeColor))
			{
				e.Graphics.DrawString(m_dtCurrentMonth.ToString("MMMM yyyy"), Font, text, 2, 2);
				foreach (Cell cell in m_alDays)
				{
					e.Graphics.DrawRectangle(grid, cell.Bounds);
					e.Graphics.DrawString(cell.CellDate.Day.ToString(), Font, text, cell.Bounds.X + 2, cell.Bounds.Y + 2);
					for (int i = 0; i < cell.Shifts.Count; i++)
					{
						Shift shift = cell.Shifts[i];
						Rectangle bar = ShiftBounds(cell, i);
						using (Brush fill = new SolidBrush(shift.ShiftColor))
							e.Graphics.FillRectangle(fill, bar);
						int x = bar.X;
						if (shift.ShiftIcon != null)
						{
							e.Graphics.DrawIcon(shift.ShiftIcon, new Rectangle(x, bar.Y, ShiftHeight, ShiftHeight));
							x += ShiftHeight;
						}
						e.Graphics.DrawString(shift.Name, Font, text, new RectangleF(x, bar.Y, bar.Right - x, bar.Height));
					}
				}
			}
		}

		private static Rectangle ShiftBounds(Cell cell, int index)
		{
			return new Rectangle(cell.Bounds.X + 2, cell.Bounds.Y + 16 + index * ShiftHeight, cell.Bounds.Width - 4, ShiftHeight - 1);
		}

		/// <summary>The day under a point, and the shift under it (null when none).</summary>
		private Cell HitTest(Point p, out Shift shift)
		{
			using (Graphics g = CreateGraphics())
				Layout(g);
			shift = null;
			foreach (Cell cell in m_alDays)
			{
				if (!cell.Bounds.Contains(p))
					continue;
				for (int i = 0; i < cell.Shifts.Count; i++)
					if (ShiftBounds(cell, i).Contains(p))
						shift = cell.Shifts[i];
				return cell;
			}
			return null;
		}

		protected override void OnMouseUp(MouseEventArgs e)
		{
			base.OnMouseUp(e);
			Shift shift;
			Cell cell = HitTest(e.Location, out shift);
			if (cell == null)
				return;
			if (shift != null && DateShiftClicked != null)
				DateShiftClicked(cell, shift, EventArgs.Empty);
			else if (shift == null && DateClicked != null)
				DateClicked(cell, EventArgs.Empty);
		}

		protected override void OnDragOver(DragEventArgs e)
		{
			base.OnDragOver(e);
			Shift shift;
			e.Effect = e.Data.GetDataPresent(typeof(string)) && HitTest(PointToClient(new Point(e.X, e.Y)), out shift) != null && shift != null
				? DragDropEffects.Move : DragDropEffects.None;
		}

		protected override void OnDragDrop(DragEventArgs e)
		{
			base.OnDragDrop(e);
			Shift shift;
			Cell cell = HitTest(PointToClient(new Point(e.X, e.Y)), out shift);
			if (cell == null || shift == null || !e.Data.GetDataPresent(typeof(string)) || CellDragDrop == null)
				return;
			MasterDropData drop = new MasterDropData();
			drop.MasterID = e.Data.GetData(typeof(string));
			drop.DestinationCell = cell;
			drop.DestinationShift = shift;
			CellDragDrop(drop, e);
		}
	}
}
