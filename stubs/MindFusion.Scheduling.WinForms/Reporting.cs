// Stand-in for the MindFusion scheduler's report (a whole product): columns of item properties, sorted, shown in a
// plain grid for the dates asked for. Written from the callers in this suite.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using MindFusion.Scheduling;

namespace MindFusion.Scheduling.Reporting
{
    public enum Sort { None, Ascending, Descending }

    public class ReportStyle
    {
        public Color TextColor { get; set; } = SystemColors.WindowText;
    }

    public class ReportColumn
    {
        public string Property { get; set; }
        public string Header { get; set; }
        public int Width { get; set; }
        public Sort Sort { get; set; }
        public int SortPriority { get; set; }
        public ReportStyle Style { get; } = new ReportStyle();
        public ReportStyle AlternativeStyle { get; } = new ReportStyle();
    }

    public class ReportOptions
    {
        public bool FixedRowHeight { get; set; } = true;
        public bool AbsoluteColumnWidth { get; set; } = true;
    }

    public class Report
    {
        public List<ReportColumn> Columns { get; } = new List<ReportColumn>();
        public ReportOptions Options { get; } = new ReportOptions();
        public Schedule Schedule { get; set; }

        public ReportColumn CreateColumn() { return new ReportColumn(); }

        /// <summary>The items that start from one date through the other, sorted by the sorted columns (higher priority first).</summary>
        public List<Item> GetItems(DateTime from, DateTime to)
        {
            IEnumerable<Item> items = Schedule.Items.Where(i => i.StartTime.Date >= from.Date && i.StartTime.Date <= to.Date);
            IOrderedEnumerable<Item> sorted = null;
            foreach (ReportColumn column in Columns.Where(c => c.Sort != Sort.None).OrderByDescending(c => c.SortPriority))
            {
                Func<Item, object> key = i => Value(i, column.Property);
                bool down = column.Sort == Sort.Descending;
                sorted = sorted == null ? (down ? items.OrderByDescending(key) : items.OrderBy(key)) : (down ? sorted.ThenByDescending(key) : sorted.ThenBy(key));
            }
            return (sorted ?? items).ToList();
        }

        public void Preview(DateTime from, DateTime to)
        {
            using (Form form = new Form { Text = "Report", Width = 800, Height = 600 })
            {
                DataGridView grid = new DataGridView { Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false };
                foreach (ReportColumn column in Columns)
                    grid.Columns.Add(new DataGridViewTextBoxColumn { HeaderText = column.Header, Width = column.Width, DefaultCellStyle = { ForeColor = column.Style.TextColor } });
                foreach (Item item in GetItems(from, to))
                    grid.Rows.Add(Columns.Select(c => Value(item, c.Property)).ToArray());
                form.Controls.Add(grid);
                form.ShowDialog();
            }
        }

        private static object Value(Item item, string property)
        {
            return item.GetType().GetProperty(property)?.GetValue(item, null);
        }
    }
}
