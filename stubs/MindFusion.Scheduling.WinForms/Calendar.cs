// Stand-in for the MindFusion calendar control (a whole product): it keeps the schedule, contacts, date and item
// selections and settings that its callers set and read, raises its events to them, and draws a plain list of the
// visible items instead of the real month and timetable views. Written from the callers in this suite.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using MindFusion.Scheduling;

namespace MindFusion.Scheduling.WinForms
{
    public enum CalendarView { SingleMonth, MonthRange, Timetable }
    public enum ThemeType { Vista, Blue, Silver, Custom, Office }
    public enum State { Disabled, Enabled, Auto, No = Disabled }
    public enum GroupType { None, FilterByContacts, GroupByContacts }
    [Flags] public enum CustomDrawElements { None = 0, TimetableCell = 1 }

    /// <summary>A set of looks that ApplyTheme gives a calendar.</summary>
    public class Theme
    {
        public Color BackColor { get; set; } = SystemColors.Window;
        public Style ItemStyle { get; } = new Style();
    }

    public class ItemSettings
    {
        public Style Style { get; } = new Style { HeaderFont = Control.DefaultFont };
    }

    public class MonthRangeSettings
    {
        public int MonthsPerRow { get; set; } = 1;
        public int NumberOfMonths { get; set; } = 1;
        public int ScrollInterval { get; set; } = 1;
        public int VisibleRows { get; set; } = 1;
    }

    public class TimetableSettings
    {
        public State AllowResizeColumns { get; set; }
        public int CellSize { get; set; } = 20;
        public TimeSpan CellTime { get; set; } = TimeSpan.FromMinutes(30);
        public List<DateTime> Dates { get; } = new List<DateTime>();
        /// <summary>Where the timetable's day starts, in minutes from midnight (194 reads it so).</summary>
        public int StartTime { get; set; }
        public int TimelineSize { get; set; }
        public int VisibleColumns { get; set; } = 1;
        public int WorkTimeStartHour { get; set; } = 8;
        public int WorkTimeEndHour { get; set; } = 17;
        public int MinColumnSize { get; set; }
        public int MinItemSize { get; set; }
    }

    public class PrintOptions
    {
        public bool FitToPage { get; set; }
    }

    /// <summary>The selected dates: Ranges holds each range as its start then its end.</summary>
    public class Selection
    {
        public event EventHandler Changed;
        public State Enabled { get; set; } = State.Enabled;
        public State AllowMultiple { get; set; } = State.Enabled;
        public State Continuous { get; set; }
        public List<DateTime> Ranges { get; } = new List<DateTime>();
        public bool IsEmpty { get { return Ranges.Count == 0; } }
        public Contact Resource { get; private set; }

        /// <summary>Selects one whole day: the range's end is the next day, as every range's end lies past its last day.</summary>
        public void Set(DateTime date)
        {
            Set(date.Date, date.Date.AddDays(1), null, null, null, null);
        }

        public void Set(DateTime start, DateTime end, Contact contact, object location, object resource, object task)
        {
            Ranges.Clear();
            Ranges.Add(start);
            Ranges.Add(end);
            Resource = contact;
            Changed?.Invoke(this, EventArgs.Empty);
        }

        public void Reset()
        {
            Ranges.Clear();
            Resource = null;
            Changed?.Invoke(this, EventArgs.Empty);
        }
    }

    public class ItemSelection
    {
        public List<Item> Items { get; } = new List<Item>();
        public int Count { get { return Items.Count; } }
        public void Add(Item item) { if (!Items.Contains(item)) Items.Add(item); }
        public void Clear() { Items.Clear(); }
    }

    public class Calendar : Control, ISupportInitialize
    {
        private Schedule schedule = new Schedule();

        public event TooltipEventHandler TooltipDisplaying;
        public event ItemTooltipEventHandler ItemTooltipDisplaying;
        public event ResourceDateEventHandler DateClick;
        public event ItemMouseEventHandler ItemClick;
        public event ItemConfirmEventHandler ItemDeleting;
        public event ItemModifiedEventHandler ItemModified;
        public event CustomDraw Draw;

        public DateTime CurrentTime { get; set; } = DateTime.Now;
        public DateTime Date { get; set; } = DateTime.Today;
        public DateTime EndDate { get; set; } = DateTime.Today;
        public DateTimeFormatInfo DateTimeFormat { get; set; } = CultureInfo.CurrentCulture.DateTimeFormat;
        public CultureInfo Culture { get; set; } = CultureInfo.CurrentCulture;
        public ThemeType Theme { get; set; }
        public Theme AppliedTheme { get; private set; }
        public bool ShowToolTips { get; set; }
        public ToolTip ToolTip { get; } = new ToolTip();
        public CalendarView CurrentView { get; set; }
        public CustomDrawElements CustomDraw { get; set; }
        public bool AllowAutoScroll { get; set; } = true;
        public bool AllowInplaceCreate { get; set; } = true;
        public bool AllowInplaceEdit { get; set; } = true;
        public bool DragItemsOnDisabledAreas { get; set; } = true;
        public GroupType GroupType { get; set; }
        public Point ScrollPosition { get; set; }
        public int VScrollPos { get { return ScrollPosition.Y; } set { ScrollPosition = new Point(ScrollPosition.X, value); } }
        public Schedule Schedule { get { return schedule; } set { schedule = value ?? new Schedule(); Invalidate(); } }
        public ContactList Contacts { get; } = new ContactList();
        public List<DateStyle> DayStyles { get; } = new List<DateStyle>();
        public Selection Selection { get; } = new Selection();
        public ItemSelection ItemSelection { get; } = new ItemSelection();
        public MonthRangeSettings MonthRangeSettings { get; } = new MonthRangeSettings();
        public TimetableSettings TimetableSettings { get; } = new TimetableSettings();
        public ItemSettings ItemSettings { get; } = new ItemSettings();
        public PrintOptions PrintOptions { get; } = new PrintOptions();

        public void BeginInit() { }
        public void EndInit() { }
        /// <summary>
        /// Empty in this stub, since no drag is ever tracked here; the library cancels a drag that
        /// is in progress.
        /// </summary>
        public void ResetDrag() { }

        public void ApplyTheme(Theme theme)
        {
            // Only the theme's BackColor reaches the control in this stub. The theme's ItemStyle
            // stays in AppliedTheme and is never used to draw, whereas the library restyles the
            // whole calendar from the theme.
            AppliedTheme = theme;
            BackColor = theme.BackColor;
            Invalidate();
        }

        /// <summary>The plain view draws no cells, so no point lies on a date or a contact's column.</summary>
        public DateTime GetDateAt(Point point) { return DateTime.MinValue; }
        public Contact GetContactAt(Point point) { return null; }
        public Contact GetContactAt(int x, int y) { return GetContactAt(new Point(x, y)); }

        /// <summary>The first day the view shows: the first of the month of Date in the month views.</summary>
        public DateTime GetFirstDate()
        {
            return new DateTime(Date.Year, Date.Month, 1);
        }

        public DateTime GetFirstVisibleDate()
        {
            return TimetableSettings.Dates.Count > 0 ? TimetableSettings.Dates[0] : Date;
        }

        public DateTime GetLastVisibleDate()
        {
            return TimetableSettings.Dates.Count > 0 ? TimetableSettings.Dates[TimetableSettings.Dates.Count - 1] : EndDate;
        }

        /// <summary>Prints the visible items as the plain view shows them.</summary>
        public void Print()
        {
            using (var doc = new System.Drawing.Printing.PrintDocument())
            {
                doc.PrintPage += (s, e) => PaintItems(e.Graphics);
                doc.Print();
            }
        }

        public void PrintPreview()
        {
            using (var doc = new System.Drawing.Printing.PrintDocument())
            using (var dialog = new PrintPreviewDialog { Document = doc })
            {
                doc.PrintPage += (s, e) => PaintItems(e.Graphics);
                dialog.ShowDialog(this);
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            PaintItems(e.Graphics);
        }

        private void PaintItems(Graphics graphics)
        {
            float y = 2;
            // Date, CurrentView and the visible dates filter nothing here: every visible item of
            // Schedule is listed in collection order, one line each from the top. The library
            // shows only the items that fall in the dates in view.
            foreach (Item item in Schedule.Items)
            {
                if (!item.Visible) continue;
                graphics.DrawString(item.StartTime.ToString("g", DateTimeFormat) + " - " + item.EndTime.ToString("t", DateTimeFormat) + "  " + item.HeaderText, Font, SystemBrushes.WindowText, 2, y);
                y += Font.Height + 2;
            }
        }

        /// <summary>
        /// Nothing in this stub calls these methods, so the events fire only when a subclass calls
        /// them; the library raises them as the user clicks, edits and hovers and as it draws.
        /// </summary>
        protected virtual void OnTooltipDisplaying(TooltipEventArgs e) { TooltipDisplaying?.Invoke(this, e); }
        protected virtual void OnItemTooltipDisplaying(ItemTooltipEventArgs e) { ItemTooltipDisplaying?.Invoke(this, e); }
        protected virtual void OnDateClick(ResourceDateEventArgs e) { DateClick?.Invoke(this, e); }
        protected virtual void OnItemClick(ItemMouseEventArgs e) { ItemClick?.Invoke(this, e); }
        protected virtual void OnItemDeleting(ItemConfirmEventArgs e) { ItemDeleting?.Invoke(this, e); }
        protected virtual void OnItemModified(ItemModifiedEventArgs e) { ItemModified?.Invoke(this, e); }
        protected virtual void OnDraw(CustomDrawArgs e) { Draw?.Invoke(this, e); }
    }
}
