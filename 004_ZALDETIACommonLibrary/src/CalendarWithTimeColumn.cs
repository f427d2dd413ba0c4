/*
 * Provides a DataGridView column for values with both a date and a time, edited through a
 * CalendarWithTimeEditingControl. Unlike CalendarColumn, this column keeps its limits in its own
 * fields, which start at the SQLHelper small-datetime minimum and maximum. Its cells read these
 * limits from the owning column each time editing starts. A change to MinDate or MaxDate therefore
 * takes effect at the next edit, and the cell holds no copy of them.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
namespace ZALDETIA.CommonLibrary
{
    public class CalendarWithTimeColumn : DataGridViewColumn
    {
        private DateTime m_dtMinDate = SQLHelper.GetMinSmallDateTime();
        private DateTime m_dtMaxDate = SQLHelper.GetMaxSmallDateTime();
        /// <summary>
        /// The column shows the check box by default; the cell's own flag starts false and is not
        /// read when editing starts.
        /// </summary>
        private bool m_ShowCheckbox = true;

        public CalendarWithTimeColumn()
            : base(new CalendarWithTimeCell())
        {
        }

        /// <summary>
        /// Copies the limits and the flag from this column's fields into the clone, because cells
        /// read them from their column.
        /// </summary>
        public override object Clone()
        {
            CalendarWithTimeColumn calColumn = base.Clone() as CalendarWithTimeColumn;
            calColumn.MaxDate = this.MaxDate;
            calColumn.MinDate = this.MinDate;
            calColumn.ShowCheckbox = this.ShowCheckbox;

            return calColumn;
        }

        private CalendarWithTimeCell CalendarCellTemplate
        {
            get { return (CalendarWithTimeCell)this.CellTemplate; }
        }

        public override DataGridViewCell CellTemplate
        {
            get
            {
                return base.CellTemplate;
            }
            set
            {
                // The same rule as in CalendarColumn: null passes; otherwise an instance of
                // CalendarWithTimeCell must be assignable to the value's runtime type.
                if (value != null && !value.GetType().IsAssignableFrom(typeof(CalendarWithTimeCell)))
                {
                    throw new InvalidCastException("Must be a CalendarWithTimeCell");
                }
                base.CellTemplate = value;
            }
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
            }
        }

        public bool ShowCheckbox
        {
            get { return this.m_ShowCheckbox; }
            set { this.m_ShowCheckbox = value; }
        }

        #region Component Designer generated code
        private void InitializeComponent()
        {
        }
        #endregion
    }

    class CalendarWithTimeCell : DataGridViewTextBoxCell
    {
        private bool m_ShowCheckbox = false;

        public CalendarWithTimeCell()
            : base()
        {
            // hh is the 12-hour clock and tt the AM/PM designator, so a time of 14:05 displays as
            // 02:05 PM.
            this.Style.Format = "MM/dd/yyyy hh:mm tt";
        }

        public override void InitializeEditingControl(int rowIndex, object initialFormattedValue, DataGridViewCellStyle dataGridViewCellStyle)
        {
            base.InitializeEditingControl(rowIndex, initialFormattedValue,
                dataGridViewCellStyle);
            this.EditingCalendar = this.DataGridView.EditingControl as CalendarWithTimeEditingControl;

            // Dynamically sets wheter or not to show the checkbox
            EditingCalendar.ShowCheckBox = (this.DataGridView.Columns[this.ColumnIndex] as CalendarWithTimeColumn).ShowCheckbox;

            try
            {
                // A null value skips this block, keeping whatever value and check state the picker
                // had from its last edit.
                if (this.Value != null)
                {
                    if (this.Value is DateTime)
                    {
                        this.EditingCalendar.Value = (DateTime)this.Value;
                        this.EditingCalendar.Checked = true;
                    }
                    else if (this.Value is string && ((string)this.Value).Length > 0)
                    {
                        this.EditingCalendar.Value = System.DateTime.Parse((string)this.Value);
                        this.EditingCalendar.Checked = true;
                    }
                    else
                    {
                        // An empty string, or a value of another type, shows the current time with
                        // the check box cleared.
                        this.EditingCalendar.Value = System.DateTime.Now;
                        this.EditingCalendar.Checked = false;
                    }
                }

                // Replaces the minimum date with the current date.
                if (this.EditingCalendar.Value == SQLHelper.GetMinSmallDateTime())
                    this.EditingCalendar.Value = System.DateTime.Now;

                // The limits come from the owning column after the value is set, with MaxDate
                // applied before MinDate; any exception in this block stops the remaining steps
                // and is discarded.
                this.EditingCalendar.MaxDate = ((CalendarWithTimeColumn)this.OwningColumn).MaxDate;
                this.EditingCalendar.MinDate = ((CalendarWithTimeColumn)this.OwningColumn).MinDate;
            }
            catch
            {
                // Not sure why, but exception was occuring ocassionally
            }
        }

        public override Type EditType
        {
            get
            {
                return typeof(CalendarWithTimeEditingControl);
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
        /// Evaluated each time a new row is added, which gives the row the current date and time.
        /// </summary>
        public override object DefaultNewRowValue
        {
            get
            {
                return System.DateTime.Now;
            }
        }

        /// <summary>
        /// Only updates a picker already attached to this cell; editing reads the column's
        /// ShowCheckbox instead.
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
		private CalendarWithTimeEditingControl EditingCalendar { get; set; }
    }
}
