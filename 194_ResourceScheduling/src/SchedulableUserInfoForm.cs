/*
 * Edits one user's availability and contact preference in a modal dialog backed by
 * IResourceSchedulingDataAccess. Initialize must run before the form is shown: it loads the user's
 * saved unavailable dates and paints them on the month calendar, with the user's own dates in red
 * and resource-group dates in orange. Selecting days and clicking the availability button, or
 * choosing dates in AdvancedAvailabilityForm, only edits in-memory date lists, and SetDateStyles
 * repaints from them after each change. Nothing is stored until Accept, which checks newly blocked
 * dates for appointment conflicts, saves the date edits and any changed contact type, queues a
 * notification email when dates changed, and closes with OK.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using MindFusion.Scheduling.WinForms;

using ResourceSchedulingClassLibrary;
using ResourceSchedulingThemes;

using ZALDETIA.IDataAccess;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CustomUIFramework;
using ZALDETIA.CustomUIFramework.Regions;

namespace ResourceScheduling
{
    public partial class SchedulableUserInfoForm : Form
    {
        /// <summary>
        /// Wires F1 and the caption Help button to a fixed topic in a compiled help file; the
        /// constructor sets it up.
        /// </summary>
        private HelpProvider hpHelpProvider = null;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        private IResourceSchedulingDataAccess m_oDataAccess;
        private Guid m_gUserID;
        private string m_sEmail;
        private string m_sCurrentUserEmail;
        /// <summary>
        /// Contact type as loaded; Accept compares it with m_eNewContactType and saves only when
        /// they differ.
        /// </summary>
        private ContactType m_eContactType;
        private ContactType m_eNewContactType;

        /// <summary>
        /// Dates already stored as unavailable, loaded once in Initialize; this list is never
        /// edited afterwards.
        /// </summary>
        private List<DateTime> m_alExistingUnavailableDates = new List<DateTime>();
        /// <summary>
        /// Days newly marked unavailable in this session, not yet saved.
        /// </summary>
        private List<DateTime> m_alCurrentUnavailableDates = new List<DateTime>();
        /// <summary>
        /// Stored unavailable days the user has freed in this session; a day here is drawn as
        /// available even though it is still in the stored list.
        /// </summary>
        private List<DateTime> m_alModifiedDates = new List<DateTime>();
        /// <summary>
        /// Union of every resource group's unavailable dates, added to on each repaint without
        /// duplicates and used only by the tooltip.
        /// </summary>
        private List<DateTime> m_alResourceGroupUnavailableDates = new List<DateTime>();

        private AProgrammingPoints m_oAProgrammingPoints;
        private clsApplicationObject m_oAppObject;
        private IRegionWrapper m_oRegionWrapper;
        private int m_iLicenseID;

        public SchedulableUserInfoForm()
        {
            InitializeComponent();
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
        }

        /// <summary>
        /// Must be called once before the form is shown. m_iLicenseID and m_oDataAccess are
        /// assigned before LoadUnavailableDates because SetDateStyles uses both to load resource
        /// groups.
        /// </summary>
        public void Initialize(IResourceSchedulingDataAccess dataAccess, Guid userID, AProgrammingPoints programmingPoints, clsApplicationObject appObject, string username, string email, ContactType contactType, string currentUserEmail, int licenseID)
        {
            m_oDataAccess = dataAccess;
            m_gUserID = userID;
            m_sEmail = email;
            m_eContactType = contactType;
            m_eNewContactType = contactType;
            m_sCurrentUserEmail = currentUserEmail;
            m_iLicenseID = licenseID;

            this.Text = username.ToString();

            // Runs before the selection handler is attached, so loading and painting do not update
            // the availability button.
            LoadUnavailableDates();
            SetContactType();

            mfMonth.ApplyTheme(new BlueTheme());
            mfMonth.Date = DateTime.Today;

            mfMonth.Selection.Changed += new EventHandler(mfMonthSelection_Changed);

            m_oAProgrammingPoints = programmingPoints;
            m_oAppObject = appObject;
            // When the framework returns no bootstrapper, no custom region is loaded and
            // m_oRegionWrapper stays null.
            ABootstrapper customUIFrameworkInstance = m_oAProgrammingPoints.GetCustomUIFrameworkInstance();
            if (customUIFrameworkInstance != null)
            m_oRegionWrapper = customUIFrameworkInstance.LoadCustomRegion(this.customPanel, "CustomUserShippingControlModule", new ResourceScheduling.CustomUI.ResourceSchedulingCustomUIParameters { AppObject = m_oAppObject, UserID = userID });
        }

        private void LoadUnavailableDates()
        {
            m_alExistingUnavailableDates = m_oDataAccess.GetUnavailableDatesForUser(m_gUserID, false);

            this.SetDateStyles();
        }

        private void SetContactType()
        {
            if (m_eContactType == ContactType.SendAppointment)
                this.rbSendAppt.Checked = true;
            else if (m_eContactType == ContactType.SendEmail)
                this.rbSendEmail.Checked = true;
            else
                this.rbNone.Checked = true;
        }

        /// <summary>
        /// Shows an error and returns true on the first selected day before today. An empty
        /// selection returns false.
        /// </summary>
        private bool DatesInPast()
        {
            if (!mfMonth.Selection.IsEmpty)
            {
                foreach (DateTime range in mfMonth.Selection.Ranges)
                {
                    if (range.Date < DateTime.Today.Date)
                    {
                        MessageBox.Show(ResourceSchedulingResource.Strings.AtLeastOneOfTheSelectedDaysIsInThePast, ResourceSchedulingResource.Strings.CannotSetAvailability, MessageBoxButtons.OK, MessageBoxIcon.Error);
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Runs after Accept has merged freed days into m_alCurrentUnavailableDates, so the sorted
        /// list holds both kinds. Days also found in m_alModifiedDates are labelled Available and
        /// all others Unavailable. The body and subject are fixed English text.
        /// </summary>
        private void EmailUser()
        {
            string emailBody = "Your availability has been changed for the following days: " + Environment.NewLine + Environment.NewLine;

            m_alCurrentUnavailableDates.Sort();

            foreach (DateTime day in m_alCurrentUnavailableDates)
            {
                emailBody += day.ToShortDateString();
                if (m_alModifiedDates.Contains(day))
                    emailBody += " - Available";
                else
                    emailBody += " - Unavailable";
                emailBody += Environment.NewLine;
            }

            m_oDataAccess.AddToEmailQueue(Guid.Empty, m_sCurrentUserEmail, m_sEmail, emailBody, "Your Availability has Changed", string.Empty);
        }

        /// <summary>
        /// Picks the button's action from the selection. Ranges is read as start/end pairs, and
        /// each day from the start up to but not including the end's date is checked. For example,
        /// the pair Nov 3 and Nov 6 visits Nov 3, 4 and 5.
        /// </summary>
        private void SetAvailableButton()
        {
            if (!mfMonth.Selection.IsEmpty)
            {
                bool hasOptionToSetAsUnavailable = false;
                bool hasOptionToSetAsAvailable = false;

                for (int i = 0; i < mfMonth.Selection.Ranges.Count - 1; i += 2)
                {
                    for (DateTime d = mfMonth.Selection.Ranges[i]; d.Date < mfMonth.Selection.Ranges[i + 1].Date; d = d.AddDays(1))
                    {
                        // A day can be blocked if it is unavailable in neither list, or if it is a
                        // stored date that was freed this session.
                        if ((!m_alExistingUnavailableDates.Contains(d.Date) && !m_alCurrentUnavailableDates.Contains(d.Date)) || m_alModifiedDates.Contains(d.Date))
                            hasOptionToSetAsUnavailable = true;
                        if (m_alExistingUnavailableDates.Contains(d.Date) || m_alCurrentUnavailableDates.Contains(d.Date))
                        {
                            if (!m_alModifiedDates.Contains(d.Date))
                                hasOptionToSetAsAvailable = true;
                        }
                    }
                }

                // If either option is possible, "Mark as Unavailable" wins. If no day was visited,
                // the text stays as it was.
                if (hasOptionToSetAsUnavailable)
                    btnAvailability.Text = "Mark as Unavailable";
                else if (hasOptionToSetAsAvailable)
                    btnAvailability.Text = "Mark as Available";

                // A selection that mixes free and blocked days disables the button, so one click
                // never has to do both.
                if (hasOptionToSetAsAvailable && hasOptionToSetAsUnavailable)
                    btnAvailability.Enabled = false;
                else
                    btnAvailability.Enabled = true;
            }
        }

        /// <summary>
        /// Rebuilds all calendar day styles from the lists. A user date gets red unless it has been
        /// freed. Resource groups are reloaded from the data source on every call.
        /// </summary>
        private void SetDateStyles()
        {
            List<DateTime> alAllUnavailableDates = new List<DateTime>(m_alExistingUnavailableDates);
            alAllUnavailableDates.AddRange(m_alCurrentUnavailableDates);

            List<DateStyle> alDateStyles = new List<DateStyle>();
            DateStyle style = null;

            foreach (DateTime day in alAllUnavailableDates)
            {
                if (!m_alModifiedDates.Contains(day))
                {
                    style = AppointmentStyle.RedDate();
                    style.From = day;
                    style.To = day;
                    alDateStyles.Add(style);
                }
            }

            mfMonth.DayStyles.Clear();
            foreach (DateStyle dateStyle in alDateStyles)
            {
                mfMonth.DayStyles.Add(dateStyle);
            }

            alDateStyles.Clear();
            foreach (ResourceGroup grp in m_oDataAccess.LoadResourceGroups(m_gUserID, m_iLicenseID))
            {
                foreach (DateTime day in grp.UnavailableDates)
                {
                    style = AppointmentStyle.OrangeDate();
                    style.From = day;
                    style.To = day;
                    alDateStyles.Add(style);

                    if (!m_alResourceGroupUnavailableDates.Contains(day))
                        m_alResourceGroupUnavailableDates.Add(day);
                }
            }

            foreach (DateStyle dateStyle in alDateStyles)
            {
                // Orange is added only for dates missing from the combined user list, so no day
                // gets both styles.
                if(!alAllUnavailableDates.Contains(dateStyle.To.Date))
                    mfMonth.DayStyles.Add(dateStyle);
            }

            mfMonth.Invalidate();
        }

        private void btnAvailability_Click(object sender, EventArgs e)
        {
            if (DatesInPast())
                return;

            // The button's text is the mode switch. These strings must match the ones written in
            // SetAvailableButton exactly, or the click does nothing.
            if (btnAvailability.Text == "Mark as Unavailable")
            {
                if (!mfMonth.Selection.IsEmpty)
                {
                    for (int i = 0; i < mfMonth.Selection.Ranges.Count - 1; i += 2)
                    {
                        for (DateTime d = mfMonth.Selection.Ranges[i]; d.Date < mfMonth.Selection.Ranges[i + 1].Date; d = d.AddDays(1))
                        {
                            // Re-blocking a stored day that was freed this session just cancels
                            // the freeing. Other days are added to the new list once.
                            if (m_alModifiedDates.Contains(d.Date))
                                m_alModifiedDates.Remove(d.Date);
                            else if (!m_alCurrentUnavailableDates.Contains(d))
                                m_alCurrentUnavailableDates.Add(d);
                        }
                    }
                }
            }
            else if (btnAvailability.Text == "Mark as Available")
            {
                if (!mfMonth.Selection.IsEmpty)
                {
                    for (int i = 0; i < mfMonth.Selection.Ranges.Count - 1; i += 2)
                    {
                        for (DateTime d = mfMonth.Selection.Ranges[i].Date; d < mfMonth.Selection.Ranges[i + 1].Date; d = d.AddDays(1))
                        {
                            // Freeing a day blocked in this session just drops it. Any other day
                            // is recorded as a freed stored day.
                            if (m_alCurrentUnavailableDates.Contains(d))
                                m_alCurrentUnavailableDates.Remove(d);
                            else
                                m_alModifiedDates.Add(d);
                        }
                    }
                }
            }

            // The button is refreshed before the repaint because the lists have changed while the
            // selection stays the same.
            this.SetAvailableButton();
            this.SetDateStyles();
        }

        private void mfMonthSelection_Changed(object sender, EventArgs e)
        {
            this.SetAvailableButton();
        }

        private void btnAccept_Click(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // Only newly blocked days are checked for conflicts. Freed days are merged into this
            // list after the check.
            List<DateTime> conflicts = m_oDataAccess.CheckUserAvailability(m_gUserID, m_alCurrentUnavailableDates);

            if (conflicts.Count > 0)
            {
                this.Cursor = Cursors.Default;

                string message = ResourceSchedulingResource.Strings.ThisUserIsAlreadyScheduledForAppointmentsOnTheFollowingDaySAndCanNotBeMarkedAsUnavailable + Environment.NewLine + Environment.NewLine;

                foreach (DateTime day in conflicts)
                {
                    message += day.ToShortDateString() + Environment.NewLine;
                }

                MessageBox.Show(message, ResourceSchedulingResource.Strings.CannotMarkDatesAsUnavailable, MessageBoxButtons.OK, MessageBoxIcon.Error);
                // Returning without setting DialogResult keeps the dialog open so the user can
                // adjust the dates.
                return;
                
            }

            // From here on this list holds both new and freed days, and the data layer receives
            // them in a single save call.
            m_alCurrentUnavailableDates.AddRange(m_alModifiedDates);

            if (m_alCurrentUnavailableDates.Count > 0)
            {
                m_oDataAccess.SaveUnavailableDatesForUser(m_gUserID, m_alCurrentUnavailableDates);

                this.EmailUser();
            }

            if (m_eContactType != m_eNewContactType)
                m_oDataAccess.SaveUserContactType(m_gUserID, m_eNewContactType);

            // Setting DialogResult closes the modal dialog. Cancel does the same through
            // btnCancel.
            this.DialogResult = DialogResult.OK;
            this.Cursor = Cursors.Default;
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
        }

        private void btnSetMultiple_Click(object sender, EventArgs e)
        {
            AdvancedAvailabilityForm frmAdvancedavailability = new AdvancedAvailabilityForm();
            frmAdvancedavailability.ShowDialog();

            // Picked dates go through the same undo-first rules as the availability button.
            // Unblocking ignores days that are in neither list. The button text is not refreshed
            // here, only the day styles.
            if (frmAdvancedavailability.DialogResult == DialogResult.OK)
            {
                if (frmAdvancedavailability.SetAsUnavailable)
                {
                    foreach (DateTime day in frmAdvancedavailability.Dates)
                    {
                        if (!m_alCurrentUnavailableDates.Contains(day) && !m_alExistingUnavailableDates.Contains(day) && !m_alModifiedDates.Contains(day))
                            m_alCurrentUnavailableDates.Add(day);
                        else
                            if(m_alModifiedDates.Contains(day))
                                m_alModifiedDates.Remove(day);
                    }
                }
                else
                {
                    foreach (DateTime day in frmAdvancedavailability.Dates)
                    {
                        if (m_alCurrentUnavailableDates.Contains(day))
                            m_alCurrentUnavailableDates.Remove(day);
                        else if (m_alExistingUnavailableDates.Contains(day))
                            m_alModifiedDates.Add(day);
                    }
                }
            }
            this.SetDateStyles();
        }

        /// <summary>
        /// Each radio handler runs when its button is checked or unchecked, and it writes its own
        /// value without reading Checked.
        /// </summary>
        private void rbSendAppt_CheckedChanged(object sender, EventArgs e)
        {
            m_eNewContactType = ContactType.SendAppointment;
        }

        private void rbSendEmail_CheckedChanged(object sender, EventArgs e)
        {
            m_eNewContactType = ContactType.SendEmail;
        }

        private void rbNone_CheckedChanged(object sender, EventArgs e)
        {
            m_eNewContactType = ContactType.None;
        }

        /// <summary>
        /// Sets the tooltip only for days that have a style whose end date is the hovered day. User
        /// unavailability is reported before resource-group unavailability, and other days keep the
        /// default tooltip.
        /// </summary>
        private void mfMonth_TooltipDisplaying(object sender, TooltipEventArgs e)
        {

            foreach (DateStyle day in mfMonth.DayStyles)
            {
                bool UserIsUnavailable = (m_alCurrentUnavailableDates.Contains(e.Time.Date) || m_alExistingUnavailableDates.Contains(e.Time.Date)) && !m_alModifiedDates.Contains(e.Time.Date);
                bool resourceGroupIsUnavailable = m_alResourceGroupUnavailableDates.Contains(e.Time.Date);

                if (e.Time.Date == day.To.Date)
                {
                    if (UserIsUnavailable)
                        e.Tooltip = "The user is unavailable on this date.";
                    else if (resourceGroupIsUnavailable)
                        e.Tooltip = "At least one of the Resource Groups this user is a member of is unavailable on this date.";
                }
            }
        }
    }
}
