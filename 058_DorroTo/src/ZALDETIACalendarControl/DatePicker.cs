// DatePicker, used by 123's ship date screens: a date field whose Value is DateTime.MinValue when no date is
// set, with a Today and a None button and the dates its ExcludedDays refuse (refused outright when
// LockExcludedDays is set).
using System;
using System.Windows.Forms;

namespace DorroTo.ZALDETIACalendarControl
{
    public class DatePicker : UserControl
    {
        private readonly DateTimePicker picker = new DateTimePicker { Format = DateTimePickerFormat.Short, ShowCheckBox = true, Dock = DockStyle.Fill };
        private readonly Button btnToday = new Button { Text = "Today", Dock = DockStyle.Right, Width = 50 };
        private readonly Button btnNone = new Button { Text = "None", Dock = DockStyle.Right, Width = 50 };
        private DateTime value = DateTime.MinValue;
        private bool setting;

        public event EventHandler DateChanged;

        public ExcludedDates ExcludedDays { get; set; } = new ExcludedDates { MinDate = DateTime.MinValue, MaxDate = DateTime.MaxValue };
        public bool LockExcludedDays { get; set; }

        public DatePicker()
        {
            Height = picker.Height;
            Controls.Add(picker);
            Controls.Add(btnToday);
            Controls.Add(btnNone);
            picker.ValueChanged += (s, e) => { if (!setting) Pick(picker.Checked ? picker.Value.Date : DateTime.MinValue); };
            btnToday.Click += (s, e) => Pick(DateTime.Today);
            btnNone.Click += (s, e) => Pick(DateTime.MinValue);
        }

        public DateTime Value
        {
            get { return value; }
            set
            {
                DateTime date = value == DateTime.MinValue ? value : value.Date;
                if (date == this.value) return;
                this.value = date;
                Show(date);
                DateChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public void EnableTodayButton(bool enable) => btnToday.Visible = enable;
        public void EnableNoneButton(bool enable) => btnNone.Visible = enable;

        // The first day from today on (or the first allowed day) that ExcludedDays lets through; MinValue if none.
        public DateTime NextAvailDate()
        {
            DateTime day = DateTime.Today > ExcludedDays.MinDate ? DateTime.Today : ExcludedDays.MinDate.Date;
            for (int i = 0; i < 3660 && day < DateTime.MaxValue.Date; i++, day = day.AddDays(1))
                if (!ExcludedDays.IsExcluded(day)) return day;
            return DateTime.MinValue;
        }

        // The first available day from today on: 123's name for NextAvailDate.
        public DateTime FirstAvailDate() => NextAvailDate();

        // The set date if ExcludedDays lets it through, else the first day after it that does (MinValue if none);
        // no date set stays MinValue.
        public DateTime GetAvailDate()
        {
            if (value == DateTime.MinValue) return value;
            DateTime day = value;
            for (int i = 0; i < 3660 && day < DateTime.MaxValue.Date; i++, day = day.AddDays(1))
                if (!ExcludedDays.IsExcluded(day)) return day;
            return DateTime.MinValue;
        }

        // Sets the date and raises DateChanged even when the date stays the same.
        public void SetDateAndFireEvent(DateTime date)
        {
            if ((date == DateTime.MinValue ? date : date.Date) == value)
                DateChanged?.Invoke(this, EventArgs.Empty);
            else
                Value = date;
        }

        // Drops a calendar down at the given point of the parent (070's ship date grid opens a hidden picker over the
        // clicked cell this way); the day chosen there is picked as if typed in, and the calendar closes.
        public void LaunchDatePicker(System.Drawing.Point location)
        {
            MonthCalendar calendar = new MonthCalendar { MaxSelectionCount = 1 };
            if (ExcludedDays.MinDate > calendar.MinDate && ExcludedDays.MinDate < calendar.MaxDate) calendar.MinDate = ExcludedDays.MinDate.Date;
            if (ExcludedDays.MaxDate < calendar.MaxDate && ExcludedDays.MaxDate > calendar.MinDate) calendar.MaxDate = ExcludedDays.MaxDate.Date;
            if (value != DateTime.MinValue && value >= calendar.MinDate && value <= calendar.MaxDate) calendar.SetDate(value);
            ToolStripDropDown dropDown = new ToolStripDropDown { Padding = Padding.Empty };
            dropDown.Items.Add(new ToolStripControlHost(calendar) { Padding = Padding.Empty });
            calendar.DateSelected += (s, e) => { dropDown.Close(); Pick(e.Start.Date); };
            dropDown.Closed += (s, e) => dropDown.Dispose();
            Control owner = Parent ?? this;
            dropDown.Show(owner, location);
        }

        // A date the user picks: refused (the shown date goes back) when it is excluded and the days are locked.
        private void Pick(DateTime date)
        {
            if (LockExcludedDays && date != DateTime.MinValue && ExcludedDays.IsExcluded(date))
                Show(value);
            else
                Value = date;
        }

        private void Show(DateTime date)
        {
            setting = true;
            picker.Checked = date != DateTime.MinValue;
            if (date != DateTime.MinValue && date >= picker.MinDate && date <= picker.MaxDate) picker.Value = date;
            setting = false;
        }
    }
}
