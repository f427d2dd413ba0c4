/*
 * Provides a DataGridView column whose cells show dates and edit them with a
 * CalendarEditingControl date picker. CalendarColumn keeps MinDate and MaxDate on its CalendarCell
 * template and copies any change down to the cells of existing rows. ShowCheckbox is stored on the
 * column itself. When editing starts, CalendarCell.InitializeEditingControl takes the grid's
 * editing control, widens its limits, loads the cell value, and then narrows the limits to those
 * of the owning column, which must be a CalendarColumn.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
namespace ZALDETIA.CommonLibrary
{
    public class CalendarColumn : DataGridViewColumn
    {
        /// <summary>
        /// Read by CalendarCell.InitializeEditingControl on each edit to set the picker's check
        /// box; unlike the date limits, it is kept here and not on the template.
        /// </summary>
        bool m_ShowCheckbox = false;

        public CalendarColumn()
            : base(new CalendarCell())
        {
        }

        /// <summary>
        /// The limits are copied through the setters, so the clone's own template carries them; a
        /// clone that is not in a grid only has its template updated.
        /// </summary>
        public override object Clone()
        {
            CalendarColumn calColumn = base.Clone() as CalendarColumn;
            calColumn.MaxDate = this.MaxDate;
            calColumn.MinDate = this.MinDate;
            calColumn.ShowCheckbox = this.ShowCheckbox;

            return calColumn;
        }

        public override DataGridViewCell CellTemplate
        {
            get
            {
                return base.CellTemplate;
            }
            set
            {
                // Null is allowed; otherwise an instance of CalendarCell must be assignable to the
                // value's runtime type, or InvalidCastException is thrown.
                if (value != null && !value.GetType().IsAssignableFrom(typeof(CalendarCell)))
                {
                    throw new InvalidCastException("Must be a CalendarCell");
                }
                base.CellTemplate = value;
            }
        }

        /// <summary>
        /// A hard cast; a null template gives null, which the MaxDate and MinDate getters turn into
        /// InvalidOperationException.
        /// </summary>
        private CalendarCell CalendarCellTemplate
        {
            get { return (CalendarCell)this.CellTemplate; }
        }

        public DateTime MaxDate
        {
            get
            {
                if (this.CalendarCellTemplate == null)
                {
                    throw new InvalidOperationException("A cell template is required.");
                }
                return this.CalendarCellTemplate.MaxDate;
            }
            set
            {
                // The comparison goes through the getter, so a column without a template throws
                // here too; an unchanged value does nothing.
                if (this.MaxDate != value)
                {
                    this.CalendarCellTemplate.MaxDate = value;
                    if (this.DataGridView != null)
                    {
                        DataGridViewRowCollection rows = this.DataGridView.Rows;
                        int rowCount = rows.Count;
                        for (int i = 0; i < rowCount; i++)
                        {
                            // SharedRow returns the row without unsharing it, so the new limit
                            // reaches this column's cell in every row, shared ones included; cells
                            // of another type fail the as-cast and are skipped.
                            CalendarCell dateCell = rows.SharedRow(i).Cells[this.Index] as CalendarCell;
                            if (dateCell != null)
                            {
                                dateCell.MaxDate = value;
                            }
                        }
                    }
                }
            }
        }

        public DateTime MinDate
        {
            get
            {
                if (this.CalendarCellTemplate == null)
                {
                    throw new InvalidOperationException("A cell template is required.");
                }
                return CalendarCellTemplate.MinDate;
            }
            set
            {
                if (this.MinDate != value)
                {
                    this.CalendarCellTemplate.MinDate = value;
                    if (this.DataGridView != null)
                    {
                        DataGridViewRowCollection rows = this.DataGridView.Rows;
                        int rowCount = rows.Count;
                        for (int i = 0; i < rowCount; i++)
                        {
                            CalendarCell dateCell = rows.SharedRow(i).Cells[this.Index] as CalendarCell;
                            if (dateCell != null)
                            {
                                dateCell.MinDate = value;
                            }
                        }
                    }
                }
            }
        }

        public bool ShowCheckbox
        {
            get { return this.m_ShowCheckbox; }
            set { this.m_ShowCheckbox = value; }
        }

        #region Component Designer generated code
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        private void InitializeComponent()
        {
        }
        #endregion

        private System.ComponentModel.IContainer components;
    }

    /// <summary>
    /// A text box cell whose value type is DateTime and whose editor is a CalendarEditingControl;
    /// it keeps its own copy of the limits so it can push them into the picker while it is being
    /// edited.
    /// </summary>
    public class CalendarCell : DataGridViewTextBoxCell
    {
        private DateTime m_dtMinDate;
        private DateTime m_dtMaxDate;
        private bool m_ShowCheckbox = false;

        public CalendarCell()
            : base()
        {
            this.Style.Format = "d";
        }

        public DateTime MaxDate
        {
            get
            {
                return m_dtMaxDate;
            }
            set
            {
                m_dtMaxDate = value;
                // Only a cell that has run InitializeEditingControl holds a picker; other cells
                // just store the value for their next edit.
                if (this.EditingCalendar != null)
                {
                    this.EditingCalendar.MaxDate = value;
                }
            }
        }

        public DateTime MinDate
        {
            get
            {
                return m_dtMinDate;
            }
            set
            {
                m_dtMinDate = value;
                if (this.EditingCalendar != null)
                {
                    this.EditingCalendar.MinDate = value;
                }
            }
        }

        public override void InitializeEditingControl(int rowIndex, object initialFormattedValue, DataGridViewCellStyle dataGridViewCellStyle)
        {
            base.InitializeEditingControl(rowIndex, initialFormattedValue,
                dataGridViewCellStyle);
            // The grid creates or reuses the control named by EditType before this call, so the
            // as-cast yields the picker that the grid hosts for this edit.
            this.EditingCalendar = this.DataGridView.EditingControl as CalendarEditingControl;

            // Dynamically sets wheter or not to show the checkbox
            EditingCalendar.ShowCheckBox = (this.DataGridView.Columns[this.ColumnIndex] as CalendarColumn).ShowCheckbox;

            // The picker is reused between cells, so its limits are opened up before the value is set.
            this.EditingCalendar.MinDate = DateTimePicker.MinimumDateTime;
            this.EditingCalendar.MaxDate = DateTimePicker.MaximumDateTime;

            // A null value leaves the picker's previous Value and Checked state in place.
            if (this.Value != null)
            {
                if (this.Value is DateTime)
                {
                    this.EditingCalendar.Value = (DateTime)this.Value;
                }
                else if (this.Value is string)
                {
                    // The text is parsed with the current culture; text that is not a date throws
                    // FormatException out of this method.
                    this.EditingCalendar.Value = System.DateTime.Parse((string)this.Value);
                }
                this.EditingCalendar.Checked = true;
            }

            // Replaces the minimum date with the current date.
            if (this.EditingCalendar.Value == SQLHelper.GetMinSmallDateTime())
                this.EditingCalendar.Value = System.DateTime.Now;

            // Applies the column's limits; unset limits leave the picker's own range.
            CalendarColumn calColumn = this.DataGridView.Columns[this.ColumnIndex] as CalendarColumn;
            // An unset MinDate holds default(DateTime), which is below
            // DateTimePicker.MinimumDateTime, so the widened lower limit stays.
            if (calColumn.MinDate > DateTimePicker.MinimumDateTime)
                this.EditingCalendar.MinDate = calColumn.MinDate;
            // An unset MaxDate is default(DateTime) and fails the first test; a MaxDate at or
            // beyond the picker's maximum is also skipped.
            if (calColumn.MaxDate > DateTimePicker.MinimumDateTime && calColumn.MaxDate < DateTimePicker.MaximumDateTime)
                this.EditingCalendar.MaxDate = calColumn.MaxDate;
        }

        /// <summary>
        /// InitializeEditingControl reads the column's ShowCheckbox, not this field; this setter
        /// only changes a picker that is already attached to the cell.
        /// </summary>
        public bool ShowCheckbox
        {
            get { return this.m_ShowCheckbox; }
            set
            {
                this.m_ShowCheckbox = value;

                // IMPORTANT: This needs to apply to any existing and future editing controls
                if (this.EditingCalendar != null) this.EditingCalendar.ShowCheckBox = value;
            }
        }

		/// <summary>
		/// Gets or sets the editing calendar.
		/// </summary>
		/// <value>
		/// 	<c>The editing calendar.</c>.
		/// </value>
		private CalendarEditingControl EditingCalendar { get; set; }

        public override Type EditType
        {
            get
            {
                return typeof(CalendarEditingControl);
            }
        }

        public override Type ValueType
        {
            get
            {
                return typeof(DateTime);
            }
        }

        /// <summary>
        /// Read each time a new row is added, so a new row gets the current date and time, not a
        /// fixed value.
        /// </summary>
        public override object DefaultNewRowValue
        {
            get
            {
                return System.DateTime.Now;
            }
        }
    }
}
