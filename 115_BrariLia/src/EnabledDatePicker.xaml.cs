/*
 * A user control that pairs a check box named dateEnabled with a date picker named picker, and
 * re-raises the handler methods' routed events as DateEnabled or DateDisabled. MinDate and MaxDate
 * store their values and copy each change into the picker's display range. SelectedDate keeps its
 * own backing field and, on each change, raises DateChanged and then PropertyChanged.
 */
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;

namespace BrariLia
{
    /// <summary>
    /// Interaction logic for EnabledDatePicker.xaml
    /// </summary>
    public partial class EnabledDatePicker : UserControl, INotifyPropertyChanged
    {
        public event EventHandler DateChanged;
        public event EventHandler DateDisabled;
        public event EventHandler DateEnabled;

        public EnabledDatePicker()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Passes on the original sender and routed arguments rather than this control, so
        /// listeners see the element that raised the event.
        /// </summary>
        private void DateEnabledChecked(object sender, RoutedEventArgs e)
        {
            if (DateEnabled != null)
                DateEnabled(sender, e);
        }

        private void DateEnabledUnchecked(object sender, RoutedEventArgs e)
        {
            if (DateDisabled != null)
                DateDisabled(sender, e);
        }

        DateTime? m_minDate = null, m_maxDate = null;
        DateTime? m_selectedDate = null; 

        public bool? IsDateEnabled
        {
            get
            {
                // Reads the check box directly with no cached copy, so null here means the box is
                // indeterminate.
                return dateEnabled.IsChecked;
            }
            set
            {
                dateEnabled.IsChecked = value;
            }
        }

        public DateTime? MinDate
        {
            get
            {
                return m_minDate;
            }
            set
            {
                // Lifted nullable comparison: null to null counts as equal, so repeating a value
                // never touches the picker.
                if (m_minDate != value)
                {
                    m_minDate = value;
                    picker.DisplayDateStart = value;
                }
            }
        }

        public DateTime? MaxDate
        {
            get
            {
                return m_maxDate;
            }
            set
            {
                if (m_maxDate != value)
                {
                    m_maxDate = value;
                    picker.DisplayDateEnd = value;
                }
            }
        }

        public DateTime? SelectedDate
        {
            get
            {
                return m_selectedDate;
            }
            set
            {
                // Setting the same date, or null twice, raises nothing; going from a date to null
                // counts as a change.
                if (m_selectedDate != value)
                {
                    m_selectedDate = value;
                    // DateChanged runs before PropertyChanged, and both see the new value already
                    // stored.
                    if (DateChanged != null)
                        DateChanged(this, new EventArgs());
                    OnPropertyChanged("SelectedDate");
                }
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;
        private void OnPropertyChanged(string propertyName)
        {
            if (this.PropertyChanged != null)
                this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
