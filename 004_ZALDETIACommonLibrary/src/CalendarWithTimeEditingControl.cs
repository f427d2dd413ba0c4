// CalendarWithTimeEditingControl, used by CalendarWithTimeColumn, whose cell edits with it. The date picker of
// CalendarEditingControl, showing and handing back the time too.
using System;
using System.Globalization;
using System.Windows.Forms;

namespace ZALDETIA.CommonLibrary
{
    class CalendarWithTimeEditingControl : CalendarEditingControl, IDataGridViewEditingControl
    {
        // The format of CalendarWithTimeCell's style.
        private const string DATE_TIME_FORMAT = "MM/dd/yyyy hh:mm tt";

        public CalendarWithTimeEditingControl()
        {
            this.Format = DateTimePickerFormat.Custom;
            this.CustomFormat = DATE_TIME_FORMAT;
        }

        public new object EditingControlFormattedValue
        {
            get { return this.Checked ? this.Value.ToString(DATE_TIME_FORMAT, CultureInfo.CurrentCulture) : string.Empty; }
            set
            {
                string newValue = value as string;
                if (newValue != null)
                {
                    this.Value = DateTime.Parse(newValue);
                }
            }
        }

        public new object GetEditingControlFormattedValue(DataGridViewDataErrorContexts context)
        {
            return EditingControlFormattedValue;
        }
    }
}
