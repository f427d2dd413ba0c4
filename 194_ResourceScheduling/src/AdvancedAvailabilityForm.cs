/*
 * Collects calendar dates from a dialog where the user picks a date range, ticks weekdays and
 * chooses available or unavailable. On Accept, BuildDateList walks each day of the range, and
 * AddToList keeps only the days whose weekday box is ticked, adding them to the list exposed
 * through Dates. Callers read Dates and SetAsUnavailable after the dialog returns OK. Before
 * Accept, the list is empty.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace ResourceScheduling
{
    public partial class AdvancedAvailabilityForm : Form
    {
        /// <summary>
        /// Shows a fixed topic from the compiled help file when help is requested on the form.
        /// </summary>
        private HelpProvider hpHelpProvider = null;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        public AdvancedAvailabilityForm() : this(DateTime.Today)
        {
        }

        private List<DateTime> m_alDates = new List<DateTime>();

        /// <summary>
        /// Both pickers start on the suggested date, so accepting without changes yields at most
        /// that one day, and only if its weekday box is ticked.
        /// </summary>
        public AdvancedAvailabilityForm(DateTime suggestedDate)
        {
            InitializeComponent();

            hpHelpProvider = new HelpProvider();
            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            dtpFrom.Value = suggestedDate;
            dtpTo.Value = suggestedDate;
        }

        public List<DateTime> Dates
        {
            get
            {
                return m_alDates;
            }
        }

        /// <summary>
        /// True when the Unavailable option is chosen, which the designer checks by default.
        /// </summary>
        public bool SetAsUnavailable
        {
            get
            {
                return rbUnavailable.Checked;
            }
        }

        private void BuildDateList()
        {
            // Taking .Date drops the time of day, so whole days are compared and the end date is
            // included.
            DateTime StartDate = dtpFrom.Value.Date;
            DateTime EndDate = dtpTo.Value.Date;

            // Swaps the ends so a reversed range still works; From the 10th and To the 7th walks
            // the 7th through the 10th.
            if(EndDate < StartDate)
            {
                StartDate = dtpTo.Value.Date;
                EndDate = dtpFrom.Value.Date;
            }

            while(StartDate <= EndDate)
            {
                AddToList(StartDate);
                StartDate = StartDate.AddDays(1);
            }
        }

        private void AddToList(DateTime date)
        {
            switch (date.DayOfWeek)
            {
                case DayOfWeek.Monday:
                    if (chkMonday.Checked)
                    {
                        m_alDates.Add(date);
                    }
                    break;
                case DayOfWeek.Tuesday:
                    if (chkTuesday.Checked)
                    {
                        m_alDates.Add(date);
                    }
                    break;
                case DayOfWeek.Wednesday:
                    if (chkWednesday.Checked)
                    {
                        m_alDates.Add(date);
                    }
                    break;
                case DayOfWeek.Thursday:
                    if (chkThursday.Checked)
                    {
                        m_alDates.Add(date);
                    }
                    break;
                case DayOfWeek.Friday:
                    if (chkFriday.Checked)
                    {
                        m_alDates.Add(date);
                    }
                    break;
                case DayOfWeek.Saturday:
                    if (chkSaturday.Checked)
                    {
                        m_alDates.Add(date);
                    }
                    break;
                case DayOfWeek.Sunday:
                    if (chkSunday.Checked)
                    {
                        m_alDates.Add(date);
                    }
                    break;
                default:
                    return;
            }
        }

        private void btnAccept_Click(object sender, EventArgs e)
        {
            this.BuildDateList();
            // The Accept button has no DialogResult of its own, so setting it here closes the
            // modal dialog with OK.
            this.DialogResult = DialogResult.OK;
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
        }
    }
}
