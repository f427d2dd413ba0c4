// Stand-in for MindFusion.Diagramming.Lanes (see the project file): the lane grid of rows and columns of cells.
using System;
using System.Collections.Generic;
using System.Drawing;
using Brush = MindFusion.Drawing.Brush;
using Pen = MindFusion.Drawing.Pen;

namespace MindFusion.Diagramming.Lanes
{
    public delegate void CellBoundsEventHandler(object sender, CellBoundsEventArgs e);
}

namespace MindFusion.Diagramming.Lanes
{
    public enum ResizeType { None, NoResize, Resize, Proportional }

    /// <summary>How a header or cell is drawn.</summary>
    public class Style
    {
        public Brush BackgroundBrush { get; set; }
        public Pen LeftBorderPen { get; set; }
        public Pen RightBorderPen { get; set; }
        public Pen TopBorderPen { get; set; }
        public Pen BottomBorderPen { get; set; }
    }

    /// <summary>A row or column header; a column header with sub-headers spans them, and the leaf columns are the grid's columns.</summary>
    public class Header
    {
        public Header() : this(string.Empty) { }
        public Header(string title)
        {
            Title = title;
            SubHeaders = new HeaderCollection();
            Visible = true;
            Width = 50;
            Height = 20;
        }

        public string Title { get; set; }
        public float Width { get; set; }
        public float Height { get; set; }
        public bool Visible { get; set; }
        public Style Style { get; set; }
        public ResizeType ResizeType { get; set; }
        public HeaderCollection SubHeaders { get; private set; }
    }

    public class HeaderCollection : List<Header> { }

    public interface ICell
    {
        Style Style { get; set; }
        string Text { get; set; }
    }

    public class Cell : ICell
    {
        internal Cell(int column, int row) { Column = column; Row = row; }
        internal int Column { get; private set; }
        internal int Row { get; private set; }
        public Style Style { get; set; }
        public string Text { get; set; }
    }

    public class CellBoundsEventArgs : EventArgs
    {
        public CellBoundsEventArgs(ICell cell, RectangleF bounds) { Cell = cell; Bounds = bounds; }
        public ICell Cell { get; private set; }
        public RectangleF Bounds { get; private set; }
    }

    public class HeaderResizeEventArgs : EventArgs
    {
        public HeaderResizeEventArgs(Header header, bool isHorizontal) { Header = header; IsHorizontal = isHorizontal; }
        public Header Header { get; private set; }
        public bool IsHorizontal { get; private set; }
        public bool IsVertical { get { return !IsHorizontal; } }
    }

    /// <summary>The lane grid: column headers (nested one level by sub-headers) over rows, and the cells where they meet.
    /// Cells are kept per leaf column and row, so a style set on a cell stays with it.</summary>
    public class Grid
    {
        private readonly Dictionary<long, Cell> m_cells = new Dictionary<long, Cell>();

        public Grid()
        {
            ColumnHeaders = new HeaderCollection();
            RowHeaders = new HeaderCollection();
        }

        public HeaderCollection ColumnHeaders { get; private set; }
        public HeaderCollection RowHeaders { get; private set; }
        public float MinHeaderSize { get; set; }
        public bool AllowResizeHeaders { get; set; }

        public event CellBoundsEventHandler CellBoundsChanged;
        public event EventHandler<HeaderResizeEventArgs> HeaderStartResizing;
        public event EventHandler<HeaderResizeEventArgs> HeaderResized;

        /// <summary>The number of leaf columns; setting it trims or pads the top-level column headers.</summary>
        public int ColumnCount
        {
            get { return LeafColumns().Count; }
            set { Resize(ColumnHeaders, value); m_cells.Clear(); }
        }

        public int RowCount
        {
            get { return RowHeaders.Count; }
            set { Resize(RowHeaders, value); m_cells.Clear(); RaiseCellBoundsChanged(); }
        }

        /// <summary>Tells the handlers of every cell's (new) bounds, as the grid does when its rows are laid out.</summary>
        private void RaiseCellBoundsChanged()
        {
            if (CellBoundsChanged == null)
                return;
            List<Header> leaves = LeafColumns();
            float y = HeaderDepth();
            for (int r = 0; r < RowHeaders.Count; r++)
            {
                float x = RowHeaderWidth();
                for (int c = 0; c < leaves.Count; c++)
                {
                    CellBoundsChanged(this, new CellBoundsEventArgs(this[c, r], new RectangleF(x, y, leaves[c].Width, RowHeaders[r].Height)));
                    x += leaves[c].Width;
                }
                y += RowHeaders[r].Height;
            }
        }

        private static void Resize(HeaderCollection headers, int count)
        {
            while (headers.Count > count)
                headers.RemoveAt(headers.Count - 1);
            while (headers.Count < count)
                headers.Add(new Header());
        }

        private List<Header> LeafColumns()
        {
            List<Header> leaves = new List<Header>();
            foreach (Header h in ColumnHeaders)
            {
                if (h.SubHeaders.Count > 0)
                    leaves.AddRange(h.SubHeaders);
                else
                    leaves.Add(h);
            }
            return leaves;
        }

        private float HeaderDepth()
        {
            float depth = 0;
            foreach (Header h in ColumnHeaders)
            {
                float d = h.Height + (h.SubHeaders.Count > 0 ? h.SubHeaders[0].Height : 0);
                depth = Math.Max(depth, d);
            }
            return depth;
        }

        private float RowHeaderWidth()
        {
            return RowHeaders.Count > 0 ? RowHeaders[0].Width : 0;
        }

        /// <summary>The area the column headers take: the width of all leaf columns (after the row headers).</summary>
        public RectangleF GetColumnHeaderBounds()
        {
            float width = RowHeaderWidth();
            foreach (Header h in LeafColumns())
                width += h.Width;
            return new RectangleF(0, 0, width, HeaderDepth());
        }

        /// <summary>The cell under the point (below the column headers, right of the row headers), with its bounds; null
        /// outside the grid.</summary>
        public ICell GetCellFromPoint(PointF point, ref RectangleF cellBounds)
        {
            List<Header> leaves = LeafColumns();
            float x = RowHeaderWidth();
            for (int c = 0; c < leaves.Count; c++)
            {
                if (point.X >= x && point.X < x + leaves[c].Width)
                {
                    float y = HeaderDepth();
                    for (int r = 0; r < RowHeaders.Count; r++)
                    {
                        if (point.Y >= y && point.Y < y + RowHeaders[r].Height)
                        {
                            cellBounds = new RectangleF(x, y, leaves[c].Width, RowHeaders[r].Height);
                            return this[c, r];
                        }
                        y += RowHeaders[r].Height;
                    }
                    return null;
                }
                x += leaves[c].Width;
            }
            return null;
        }

        public Cell this[int column, int row]
        {
            get
            {
                long key = ((long)column << 32) | (uint)row;
                Cell cell;
                if (!m_cells.TryGetValue(key, out cell))
                {
                    cell = new Cell(column, row);
                    m_cells[key] = cell;
                }
                return cell;
            }
        }

        public int GetCellColumn(ICell cell)
        {
            Cell c = cell as Cell;
            return c == null ? -1 : c.Column;
        }

        public int GetCellRow(ICell cell)
        {
            Cell c = cell as Cell;
            return c == null ? -1 : c.Row;
        }

        /// <summary>The leaf column header at that index.</summary>
        public Header GetColumn(int index)
        {
            List<Header> leaves = LeafColumns();
            return index >= 0 && index < leaves.Count ? leaves[index] : null;
        }

        /// <summary>The column header (top-level first, then sub-headers) with that title, or null.</summary>
        public Header FindColumn(string title)
        {
            foreach (Header h in ColumnHeaders)
                if (h.Title == title)
                    return h;
            foreach (Header h in LeafColumns())
                if (h.Title == title)
                    return h;
            return null;
        }

        public Header GetHeaderParent(Header header)
        {
            foreach (Header h in ColumnHeaders)
                if (h.SubHeaders.Contains(header))
                    return h;
            return null;
        }
    }
}
