/*
 * A date picker that a DataGridView hosts while a CalendarCell is being edited; it reports its
 * value back to the grid as short date text. Its check box shows whether a date is present. When
 * the box is cleared, by the user or by Delete or Backspace, the formatted value is an empty
 * string. Value changes mark the grid's current cell dirty.
 */
using System;
using System.Windows.Forms;

namespace ZALDETIA.CommonLibrary
{
    class CalendarEditingControl : DateTimePicker, IDataGridViewEditingControl
    {
        private DataGridView dataGridView;
        /// <summary>
        /// The grid reads and writes this through EditingControlValueChanged; it is set on each
        /// value change and on Delete or Backspace.
        /// </summary>
        private bool valueChanged = false;
        private int rowIndex;

        public CalendarEditingControl()
        {
            this.Format = DateTimePickerFormat.Short;
            this.KeyDown += new KeyEventHandler(CalendarEditingControl_KeyDown);
        }

        #region IDataGridViewEditingControl Members

        public object EditingControlFormattedValue
        {
            get
            {
                // SQL server has a min date time which C# and java don't
                // until .net 2.0!  This is to avoid losing data if the user
                // clicks into the cell and leaves without editing anything
                if (this.Checked)
                    return this.Value.ToShortDateString();
                else
                    return string.Empty;
            }
            // Only strings are parsed, using the current culture; other values are ignored, and
            // text that cannot be parsed throws FormatException.
            set
            {
                string newValue = value as string;
                if (newValue != null)
                {
                    this.Value = DateTime.Parse(newValue);
                }
            }
        }

        public object GetEditingControlFormattedValue(DataGridViewDataErrorContexts context)
        {
            return EditingControlFormattedValue;
        }

        public void ApplyCellStyleToEditingControl(DataGridViewCellStyle dataGridViewCellStyle)
        {
            this.Font = dataGridViewCellStyle.Font;
            // Only the drop-down calendar takes the cell's colours; the picker's own text area is
            // not restyled here.
            this.CalendarForeColor = dataGridViewCellStyle.ForeColor;
            this.CalendarMonthBackground = dataGridViewCellStyle.BackColor;
        }

        public int EditingControlRowIndex
        {
            get
            {
                return rowIndex;
            }
            set
            {
                rowIndex = value;
            }
        }

        public bool EditingControlWantsInputKey(Keys key, bool dataGridViewWantsInputKey)
        {
            // Let the DateTimePicker handle the keys listed.
            Keys keyPressed = (key & Keys.KeyCode);
            // Masking with KeyCode drops modifiers, so Shift+Left counts as Left. The listed keys
            // stay in the picker so it can move between date parts. Every other key goes to the
            // grid, whatever dataGridViewWantsInputKey says.
            switch (keyPressed)
            {
                case Keys.Left:
                case Keys.Up:
                case Keys.Down:
                case Keys.Right:
                case Keys.Home:
                case Keys.End:
                case Keys.PageDown:
                case Keys.PageUp:
                    return true;
                default:
                    return false;
            }
        }

        public void PrepareEditingControlForEdit(bool selectAll)
        {
            // No preparation needs to be done.
        }

        public bool RepositionEditingControlOnValueChange
        {
            get
            {
                return false;
            }
        }

        public DataGridView EditingControlDataGridView
        {
            get
            {
                return dataGridView;
            }
            set
            {
                dataGridView = value;
            }
        }

        public bool EditingControlValueChanged
        {
            get
            {
                return valueChanged;
            }
            set
            {
                valueChanged = value;
            }
        }

        public Cursor EditingPanelCursor
        {
            get { return base.Cursor; }
        }

        #endregion

        protected override void OnValueChanged(EventArgs eventargs)
        {
            // Notify the DataGridView that the contents of the cell
            // have changed.
            valueChanged = true;
            // This requires the grid to have set EditingControlDataGridView first; the grid then
            // knows to commit the value when the edit ends.
            this.EditingControlDataGridView.NotifyCurrentCellDirty(true);
            base.OnValueChanged(eventargs);
        }

        private void CalendarEditingControl_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Delete || e.KeyCode == Keys.Back)
            {
                // Clearing the check box makes EditingControlFormattedValue return an empty
                // string; the changed flag is set directly, without calling
                // NotifyCurrentCellDirty.
                this.Text = string.Empty;
                this.Checked = false;
                this.EditingControlValueChanged = true;
            }
        }
    }
}
