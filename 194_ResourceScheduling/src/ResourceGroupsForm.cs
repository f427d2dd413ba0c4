/*
 * Edits a resource group in a dialog. Initialize copies the group's settings into the controls,
 * fills a member grid from the schedulable users and a visibility grid from the user table, and
 * loads the group's stored unavailable days onto the calendar. While the dialog is open, calendar
 * and button handlers track day changes in three lists: stored unavailable days, days newly marked
 * unavailable, and stored days marked available again. SetDateStyles repaints the calendar from
 * these lists. Ticking a member also ticks that user in the visibility grid. On Accept,
 * ValidateForm runs first, and only if it passes are the controls and date lists written back into
 * the group exposed by the ResourceGroup property.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;

using ZALDETIA.IDataAccess;
using ResourceSchedulingClassLibrary;

using MindFusion.Scheduling.WinForms;

namespace ResourceScheduling
{
    public partial class ResourceGroupsForm : Form
    {
        /// <summary>
        /// Help file and topic opened by the form's help provider, which is set up in the
        /// constructor.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = @"CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        private HelpProvider hpHelpProvider;

        /// <summary>
        /// Group being edited. When Initialize receives a group, this is that same object, so
        /// Accept changes the caller's instance in place.
        /// </summary>
        ResourceGroup m_oGroup = null;
        /// <summary>
        /// Set only in Initialize. Every data lookup in this class goes through it, including the
        /// appointment check in ValidateForm.
        /// </summary>
        IResourceSchedulingDataAccess m_oDataAccess = null;

        /// <summary>
        /// License passed to the user and schedulable-user queries made in Initialize.
        /// </summary>
        int m_iLicenseID = 0;
        /// <summary>
        /// Unavailable days already stored for the group. LoadUnavailableDays loads them, and no
        /// handler in this dialog changes them.
        /// </summary>
        List<DateTime> m_alExistingUnavailableDates = new List<DateTime>();
        /// <summary>
        /// Days marked unavailable during this dialog. On Accept it also receives m_alModifiedDates
        /// and becomes the group's UnavailableDates.
        /// </summary>
        List<DateTime> m_alCurrentUnavailableDates = new List<DateTime>();
        /// <summary>
        /// Days taken back out of unavailability. SetDateStyles and the tooltip treat a day listed
        /// here as available even if it is also in another list. All three lists are searched with
        /// exact DateTime equality, so a differing time part keeps a day from matching.
        /// </summary>
        List<DateTime> m_alModifiedDates = new List<DateTime>();

        /// <summary>
        /// Initializes a new instance of the <see cref="ResourceGroupsForm"/> class.
        /// </summary>
        public ResourceGroupsForm()
        {
            InitializeComponent();

            // Pressing F1 or the title-bar help button opens the topic above in the help file,
            // through HelpNavigator.Topic.
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
        }

        /// <summary>
        /// Initializes the specified group.
        /// </summary>
        /// <param name="oGroup">The group.</param>
        /// <param name="oDataAccess">The data access.</param>
        /// <param name="AlternateRowColor">Color of the alternate row.</param>
        public void Initialize(ResourceGroup oGroup, IResourceSchedulingDataAccess oDataAccess, 
            Color AlternateRowColor, bool allowExternalUsers, int licenseID)
        {
            // Stored before any lookup, since every query below and the later LoadUnavailableDays
            // call read this field.
            m_oDataAccess = oDataAccess;

            dgvContacts.AlternatingRowsDefaultCellStyle.BackColor = AlternateRowColor;
            dgvUserSecurity.AlternatingRowsDefaultCellStyle.BackColor = AlternateRowColor;

            m_iLicenseID = licenseID;

            // The member grid is built from this list whether the group is new or existing.
            List<ContactObject> allUsers = m_oDataAccess.GetSchedulableUsers(m_iLicenseID);

            // A null group means a new one. The controls then take the defaults of a fresh
            // ResourceGroup, and the name box stays empty.
            if (oGroup == null)
            {
                m_oGroup = new ResourceGroup();
            }
            else
            {
                m_oGroup = oGroup;

                txtGroupName.Text = oGroup.GroupName;
            }

            dtpHoursOperationStart.Value = m_oGroup.OperationHoursStart;
            dtpHoursOperationEnd.Value = m_oGroup.OperationHoursEnd;
            // NumericUpDown throws ArgumentOutOfRangeException for values outside Minimum and
            // Maximum. Durations and slot size must therefore lie in 15 to 1440 as set in the
            // designer, and the skill level in 0 to 10.
            nudMinApptDuration.Value = Convert.ToDecimal(m_oGroup.MinApptDuration);
            nudMaxApptDuration.Value = Convert.ToDecimal(m_oGroup.MaxApptDuration);

            // A stored slot size of 0 falls back to the minimum duration. For example, a group
            // with MinApptDuration 30 and TimeSlotSize 0 shows 30 here.
            if (m_oGroup.TimeSlotSize == 0)
            {
                nudTimeSlotSize.Value = Convert.ToDecimal(m_oGroup.MinApptDuration);
            }
            else
            {
                nudTimeSlotSize.Value = Convert.ToDecimal(m_oGroup.TimeSlotSize);
            }

            nudSkillLevel.Value = Convert.ToDecimal(m_oGroup.SkillLevel);

            // One row per schedulable user, with the ContactObject kept in the row's Tag so Accept
            // and the CellValueChanged handler can read it back.
            foreach (ContactObject oContact in allUsers)
            {
                int iRowIndex = dgvContacts.Rows.Add();
                dgvContacts.Rows[iRowIndex].Cells["chUser"].Value = oContact.Name;
                dgvContacts.Rows[iRowIndex].Tag = oContact;

                // Ticks the row when the group's contacts hold a contact with the same Id, and the
                // break stops at the first match. Setting the tick raises CellValueChanged. The
                // visibility grid is still empty at that point, so ChangeSecurityUser finds no row
                // and the visibility ticks loaded below are not overwritten.
                foreach (ContactObject oGroupContact in m_oGroup.Contacts)
                {
                    if (oGroupContact.Id == oContact.Id)
                    {
                        dgvContacts.Rows[iRowIndex].Cells["chCheck"].Value = true;
                        break;
                    }
                    
                }
                dgvContacts.Rows[iRowIndex].Tag = oContact;
            }

            // Adjacent data rows with the same userid collapse into one grid row, because only a
            // change from the previous userid starts a new row.
            DataTable dtSecurity = m_oDataAccess.GetAllUsers(m_oGroup.ResourceGroupID, allowExternalUsers, m_iLicenseID);

            // With no table the visibility grid stays empty, and Accept then clears SecurityUsers
            // and adds nothing back.
            if (dtSecurity != null)
            {

                Guid LastUserID = Guid.Empty;
                Guid gCurUserID = Guid.Empty;

                int iRowID = 0;
                foreach (DataRow drRow in dtSecurity.Rows)
                {
                    gCurUserID = (Guid)drRow["userid"];

                    if (gCurUserID != LastUserID)
                    {
                        iRowID = dgvUserSecurity.Rows.Add();

                        dgvUserSecurity.Rows[iRowID].Cells["chSecurityUser"].Value = drRow["Name"].ToString();
                        dgvUserSecurity.Rows[iRowID].Tag = gCurUserID;

                        LastUserID = gCurUserID;

                        // Only the first data row of each user is compared with this group, and a
                        // new group with ID 0 never pre-ticks anyone. Example: with this group 7
                        // and rows (A, group 5) then (A, group 7), A stays unticked because the
                        // second row is skipped.
                        if (m_oGroup.ResourceGroupID != 0 && Convert.ToInt32(drRow["ResourceGroupID"]) == m_oGroup.ResourceGroupID)
                        {
                            dgvUserSecurity.Rows[iRowID].Cells["chSecurityCheck"].Value = true;
                        }

                        dgvUserSecurity.Rows[iRowID].Tag = gCurUserID;
                    }
                }
            }

            // SetDateStyles, called inside, replaces the calendar's DayStyles with the stored
            // days.
            this.LoadUnavailableDays();

            this.mfAvailability.ApplyTheme(new ResourceSchedulingThemes.BlueTheme());
            this.mfAvailability.Date = DateTime.Today;
            // The selection handler is attached here rather than in the designer, so the
            // availability button follows the selection only after Initialize has run.
            this.mfAvailability.Selection.Changed += 
                new EventHandler(mfAvailabilitySelection_Changed);
        }

        /// <summary>
        /// Gets the resource group.
        /// </summary>
        /// <value>The resource group.</value>
        public ResourceGroup ResourceGroup
        {
            get
            {
                // Holds edited values only after a successful Accept. After Cancel it is the group
                // as passed in, or a fresh ResourceGroup for a new one.
                return m_oGroup;
            }
        }

        /// <summary>
        /// Runs its checks in order, stopping at the first failure, and each failure shows its own
        /// message box. The checks are: a non-blank name, an end time after the start, confirmation
        /// of a slot smaller than the minimum duration, and no clash between ticked members'
        /// appointments and newly marked days.
        /// </summary>
        bool ValidateForm()
        {
            if (String.IsNullOrEmpty(txtGroupName.Text.Trim()))
            {
                MessageBox.Show(ResourceSchedulingResource.Strings.ANameIsRequiredForTheGroup, 
                    ResourceSchedulingResource.Strings.ResourceGroup, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }

            DateTime dtEndTime = dtpHoursOperationEnd.Value;

            // CompareTo compares whole DateTime values, date part included, although the pickers
            // show only the time. Equal values fail, so 09:00 to 09:00 is rejected.
            if (dtEndTime.CompareTo(dtpHoursOperationStart.Value) <= 0)
            {
                MessageBox.Show(ResourceSchedulingResource.Strings.
                    TheEndingTimeOfOperationNeedsToBeAfterTheStartingTime, 
                    ResourceSchedulingResource.Strings.ResourceGroup,
                    MessageBoxButtons.OK, 
                    MessageBoxIcon.Warning);
                return false;
            }

            // If time slot size is set lower than min appointment duration, confirm with the user
            if (nudTimeSlotSize.Value < nudMinApptDuration.Value &&
                MessageBox.Show(ResourceSchedulingResource.Strings.DoYouWantTheTimeSlotSizeToBeLessThanTheMinimumAppointmentDuration,
                    ResourceSchedulingResource.Strings.ResourceGroup,
                     MessageBoxButtons.YesNo,
                    MessageBoxIcon.Question) == DialogResult.No)
            {
                return false;
            }

            // Check that current Resource Group users are not already scheduled for an Appt. on a date being marked unavailable
            List<DateTime> dates = null;
            StringBuilder sb = new StringBuilder();
            // Members are the users ticked in the grid, because grid ticks are copied into
            // m_oGroup.Contacts only after validation passes. Only days marked in this
            // dialog are checked, not days already stored.
            foreach (DataGridViewRow row in dgvContacts.Rows)
            {
                // Cells never ticked hold null rather than false, so both count as unticked.
                if (row.Cells["chCheck"].Value == null || !(bool)row.Cells["chCheck"].Value)
                {
                    continue;
                }
                ContactObject user = (ContactObject)row.Tag;
                // The dates returned for this user are reported as conflicts. new Guid throws a
                // FormatException if the contact Id is not a GUID string.
                dates = m_oDataAccess.CheckUserAvailability(new Guid(user.Id), m_alCurrentUnavailableDates);
                if (dates.Count > 0)
                {
                    sb.Append(System.Environment.NewLine + System.Environment.NewLine + user.Name + System.Environment.NewLine);
                    foreach (DateTime date in dates)
                    {
                        sb.Append(date.ToShortDateString() + System.Environment.NewLine);
                    }
                }
            }

            // Any conflict blocks Accept. The message lists each affected user after a blank line,
            // followed by one short date per line.
            if (sb.ToString() != string.Empty)
            {
                MessageBox.Show(ResourceSchedulingResource.Strings.
                    TheFollowingUsersInTheResourceGroupAreAlreadyScheduledForAppointmentsOnTheFollowingDays +
                    System.Environment.NewLine +
                    ResourceSchedulingResource.Strings.AndTheseDaysCanNotBeMarkedAsUnavailableForTheGroup + 
                    System.Environment.NewLine +
                    sb.ToString(),
                    ResourceSchedulingResource.Strings.CannotMarkDatesAsUnavailable,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Handles the Click event of the btnAccept control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void btnAccept_Click(object sender, EventArgs e)
        {
            // Nothing is copied into the group unless validation passes. A rejected Accept
            // therefore leaves the group untouched and the dialog open.
            if (ValidateForm())
            {
                m_oGroup.GroupName = txtGroupName.Text;
                m_oGroup.OperationHoursStart = dtpHoursOperationStart.Value;
                m_oGroup.OperationHoursEnd = dtpHoursOperationEnd.Value;
                m_oGroup.MinApptDuration = Convert.ToInt32(nudMinApptDuration.Value);
                m_oGroup.MaxApptDuration = Convert.ToInt32(nudMaxApptDuration.Value);
                m_oGroup.TimeSlotSize = Convert.ToInt32(nudTimeSlotSize.Value);
                m_oGroup.SkillLevel = Convert.ToInt32(nudSkillLevel.Value);

                // Members are rebuilt from the ticks rather than merged, so a user unticked here
                // is dropped from the group.
                m_oGroup.Contacts.Clear();

                if (dgvContacts.Rows != null && dgvContacts.Rows.Count > 0)
                {
                    for (int iRow = 0; iRow < dgvContacts.Rows.Count; iRow++)
                    {
                        if (dgvContacts.Rows[iRow].Cells["chCheck"].Value != null &&
                            (bool)dgvContacts.Rows[iRow].Cells["chCheck"].Value)
                        {
                            ContactObject oContact = (ContactObject)dgvContacts.Rows[iRow].Tag;
                            m_oGroup.Contacts.Add(oContact);
                        }
                    }
                }

                // Visibility users are rebuilt the same way, from the Guid held in each ticked
                // row's Tag.
                m_oGroup.SecurityUsers.Clear();
                if (dgvUserSecurity.Rows != null && dgvUserSecurity.Rows.Count > 0)
                {
                    for (int iSecRow = 0; iSecRow < dgvUserSecurity.Rows.Count; iSecRow++)
                    {
                        if (dgvUserSecurity.Rows[iSecRow].Cells["chSecurityCheck"].Value != null &&
                            (bool)dgvUserSecurity.Rows[iSecRow].Cells["chSecurityCheck"].Value)
                        {
                            m_oGroup.SecurityUsers.Add((Guid)dgvUserSecurity.Rows[iSecRow].Tag);
                        }
                    }
                }

                // After this AddRange, the list given to the group holds the days newly marked
                // unavailable followed by the stored days marked available again, in one list.
                this.m_alCurrentUnavailableDates.AddRange(m_alModifiedDates);
                
                m_oGroup.UnavailableDates = m_alCurrentUnavailableDates;
                
                // Setting DialogResult closes the modal dialog with OK.
                this.DialogResult = DialogResult.OK;
            }
        }

        /// <summary>
        /// Handles the Click event of the btnCancel control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            // Closes the dialog without touching the group. The designer also gives this button
            // DialogResult.Cancel and makes it the form's CancelButton.
            this.DialogResult = DialogResult.Cancel;
        }

        /// <summary>
        /// Handles the CellValueChanged event of the dgvContacts control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.Forms.DataGridViewCellEventArgs"/> instance containing the event data.</param>
        private void dgvContacts_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            // Only tick-column changes on real rows with a value are mirrored. Header cells, with
            // RowIndex -1, and null values are ignored.
            if (e.ColumnIndex == chCheck.Index &&
                e.RowIndex >= 0 &&
                dgvContacts.Rows[e.RowIndex].Cells[e.ColumnIndex].Value != null)
            {

                bool Check = Convert.ToBoolean(dgvContacts.Rows[e.RowIndex].Cells[e.ColumnIndex].Value);
                // The row Tag set in Initialize is cast to the scheduling library's Contact to
                // read its Id.
                MindFusion.Scheduling.Contact oCurUser = (MindFusion.Scheduling.Contact)dgvContacts.Rows[e.RowIndex].Tag;

                // Ticking a member ticks the same user in the visibility grid, and unticking
                // clears it. The visibility tick can still be changed by hand afterwards.
                ChangeSecurityUser(new Guid(oCurUser.Id),Check);
            }
        }

        /// <summary>
        /// Changes the security user.
        /// </summary>
        /// <param name="gUserID">The g user ID.</param>
        /// <param name="Check">if set to <c>true</c> [check].</param>
        private void ChangeSecurityUser(Guid gUserID, bool Check)
        {
            // Linear search by the Guid in each row's Tag. It stops at the first match and does
            // nothing if the user has no visibility row.
            for (int iCurRow = 0; iCurRow < dgvUserSecurity.Rows.Count; iCurRow++)
            {
                if ((Guid)dgvUserSecurity.Rows[iCurRow].Tag == gUserID)
                {
                    dgvUserSecurity.Rows[iCurRow].Cells["chSecurityCheck"].Value = Check;
                    return;
                }
            }
        }

        /// <summary>
        /// Loads the unavailable days.
        /// </summary>
        void LoadUnavailableDays()
        {
            // Replaces the stored list from the data layer. The current and modified lists are
            // kept as they are.
            m_alExistingUnavailableDates = m_oDataAccess.GetUnavailableDatesForResourceGroup(m_oGroup.ResourceGroupID, false);
            SetDateStyles();
        }

        /// <summary>
        /// Adds to the DayStyles collection for the calendar.
        /// </summary>
        private void SetDateStyles()
        {
            // Copies the stored days so that adding the current ones leaves
            // m_alExistingUnavailableDates unchanged. A day in both lists just gets two identical
            // styles.
            List<DateTime> alUnavailableDates = new List<DateTime>(m_alExistingUnavailableDates);
            alUnavailableDates.AddRange(this.m_alCurrentUnavailableDates);
            DateStyle dStyle = null;

            // Styles are rebuilt from scratch on each call, so a day removed from every list loses
            // its red marking.
            this.mfAvailability.DayStyles.Clear();
            foreach (DateTime date in alUnavailableDates)
            {
                //exclude any dates that have been marked as available again
                if (!m_alModifiedDates.Contains(date))
                {
                    // Each unavailable day gets its own one-day red style, with From and To on the
                    // same date.
                    dStyle = AppointmentStyle.RedDate();
                    dStyle.From = date;
                    dStyle.To = date;
                    this.mfAvailability.DayStyles.Add(dStyle);
                }
            }

            // Forces a repaint so the new styles show at once.
            mfAvailability.Invalidate();
        }

        /// <summary>
        /// Cannot select dates in the past for setting unavailabilit
        /// </summary>
        private bool DatesInPast()
        {
            DateTime current;
            if (!this.mfAvailability.Selection.IsEmpty)
            {
                // Only the first range pair of the selection is checked here, while
                // btnAvailability_Click walks every pair. The walk stops before the end's date, so
                // a range from the 18th to the 20th tests the 18th and 19th.
                current = this.mfAvailability.Selection.Ranges[0];
                while (current.Date < this.mfAvailability.Selection.Ranges[1].Date)
                {
                    // A day before today shows a message and returns true, and the click handler
                    // then changes nothing.
                    if (current.Date < DateTime.Today.Date)
                    {
                        MessageBox.Show(ResourceSchedulingResource.Strings.
                            AtLeastOneOfTheSelectedDaysIsInThePast,
                            ResourceSchedulingResource.Strings.CannotSetAvailability,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error);
                        return true;
                    }
                    current = current.AddDays(1);
                }
            }
            return false;
        }

        /// <summary>
        /// Sets the available button. The calendar handles multiple selections,
        /// so if there are existing unavailable dates and new scheduled dates selected
        /// then then this button is disabled. If only new or existing dates
        /// are selected it lets you mark as avaidable or unavailable depending on the condition.
        /// </summary>
        private void SetAvailableButton()
        {
            // With an empty selection, the button keeps its last text and enabled state.
            if (!this.mfAvailability.Selection.IsEmpty)
            {
                bool bNew = false;
                bool bExisting = false;
                // Classifies each day of the first range pair. bNew marks a day that is currently
                // available, including days in m_alModifiedDates. bExisting marks a day that is
                // currently unavailable.
                DateTime current = this.mfAvailability.Selection.Ranges[0];

                while (current.Date < this.mfAvailability.Selection.Ranges[1].Date)
                {
                    if ((!m_alExistingUnavailableDates.Contains(current) &&
                         !m_alCurrentUnavailableDates.Contains(current))
                         ||
                         m_alModifiedDates.Contains(current))
                    {
                        bNew = true;
                    }

                    if (m_alExistingUnavailableDates.Contains(current) ||
                        m_alCurrentUnavailableDates.Contains(current))
                    {
                        //exclude modified dates
                        if (!m_alModifiedDates.Contains(current))
                        {
                            bExisting = true;
                        }
                    }
                    current = current.AddDays(1);
                }

                // Mark as Unavailable wins whenever any day is available. If no day was visited,
                // neither flag is set and the text stays as it was.
                if (bNew)
                {
                    this.btnAvailability.Text = "Mark as Unavailable";
                }
                else if (bExisting)
                {
                    this.btnAvailability.Text = "Mark as Available";
                }

                // A mix is blocked: selecting a stored unavailable day together with an available
                // one sets both flags and disables the button.
                if (bExisting && bNew)
                {
                    this.btnAvailability.Enabled = false;
                }
                else
                {
                    this.btnAvailability.Enabled = true;
                }
            }
        }

        /// <summary>
        /// Handles the Selection.Changed event of the mfAvailability control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
        private void mfAvailabilitySelection_Changed(object sender, EventArgs e)
        {
            // Re-evaluated on every selection change so the button text matches the days now
            // selected.
            SetAvailableButton();
        }

        /// <summary>
        /// Handles the Click event of the btnAvailability control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void btnAvailability_Click(object sender, EventArgs e)
        {
            //if any of the selected dates are in the past then cannot set unavailable
            if (DatesInPast())
                return;

            // The action is chosen by comparing the button text with the literals set in
            // SetAvailableButton, so both places must use the same strings. Any other text only
            // refreshes the button and calendar.
            if (this.btnAvailability.Text == "Mark as Unavailable")
            {
                if (!this.mfAvailability.Selection.IsEmpty)
                {
                    // Ranges holds start and end pairs, so Count / 2 pairs are walked, each from
                    // its start up to but not including its end's date.
                    for (int x = 0; x < (this.mfAvailability.Selection.Ranges.Count / 2); x++)
                    {
                        DateTime current = this.mfAvailability.Selection.Ranges[x * 2];

                        while (current.Date < this.mfAvailability.Selection.Ranges[(x * 2) + 1].Date)
                        {
                            // A day marked available earlier in this dialog just leaves
                            // m_alModifiedDates. This restores its stored state instead of adding
                            // a duplicate to the current list.
                            if (m_alModifiedDates.Contains(current))
                            {
                                m_alModifiedDates.Remove(current);
                            }
                            else if (!m_alCurrentUnavailableDates.Contains(current))
                            {
                                m_alCurrentUnavailableDates.Add(current);
                            }

                            current = current.AddDays(1);
                        }
                    }
                }
            }
            else if (this.btnAvailability.Text == "Mark as Available")
            {
                if (!this.mfAvailability.Selection.IsEmpty)
                {
                    for (int x = 0; x < (this.mfAvailability.Selection.Ranges.Count / 2); x++)
                    {
                        DateTime current = this.mfAvailability.Selection.Ranges[x * 2];

                        while (current.Date < this.mfAvailability.Selection.Ranges[(x * 2) + 1].Date)
                        {
                            // A day marked unavailable in this dialog is simply dropped. Any other
                            // day is recorded in m_alModifiedDates, which hides it in
                            // SetDateStyles.
                            if (m_alCurrentUnavailableDates.Contains(current))
                            {
                                m_alCurrentUnavailableDates.Remove(current);
                            }
                            else
                            {
                                m_alModifiedDates.Add(current);
                            }

                            current = current.AddDays(1);
                        }
                    }
                }
            }

            // Refreshes the button from the changed lists before repainting, so the next click
            // offers the opposite action for the same selection.
            SetAvailableButton();
            SetDateStyles();
        }

        /// <summary>
        /// Sets multiple dates as available or unavailable
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void btnSetMultiple_Click(object sender, EventArgs e)
        {
            // The second form supplies a set of days and whether to mark them unavailable. Its
            // result is read only after ShowDialog returns.
            AdvancedAvailabilityForm form = new AdvancedAvailabilityForm();
            form.ShowDialog();

            if (form.DialogResult == DialogResult.OK)
            {
                if (form.SetAsUnavailable)
                {
                    foreach (DateTime dt in form.Dates)
                    {
                        // A day becomes newly unavailable only if it is in none of the three
                        // lists. A day in m_alModifiedDates is restored by removing it, and a
                        // stored or already current day is left as it is.
                        if (!m_alCurrentUnavailableDates.Contains(dt) && !m_alExistingUnavailableDates.Contains(dt)
                                && !m_alModifiedDates.Contains(dt))
                        {
                            m_alCurrentUnavailableDates.Add(dt);
                        }
                        else if (m_alModifiedDates.Contains(dt))
                        {
                            m_alModifiedDates.Remove(dt);
                        }
                    }
                }
                else
                {
                    foreach (DateTime dt in form.Dates)
                    {
                        // Marking days available drops days marked unavailable in this dialog and
                        // records stored days in m_alModifiedDates. A day in neither list is
                        // ignored here, while the single-button path records it anyway.
                        if (m_alCurrentUnavailableDates.Contains(dt))
                        {
                            m_alCurrentUnavailableDates.Remove(dt);
                        }
                        else if (m_alExistingUnavailableDates.Contains(dt))
                        {
                            m_alModifiedDates.Add(dt);
                        }
                    }
                }
            }

            // Repaints even after Cancel, when the lists are unchanged.
            SetDateStyles();
        }

        /// <summary>
        /// Handles the TooltipDisplaying event of the mfAvailability control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="MindFusion.Scheduling.WinForms.TooltipEventArgs"/> instance containing the event data.</param>
        private void mfAvailability_TooltipDisplaying(object sender, TooltipEventArgs e)
        {
            // Sets the tooltip only when the hovered day is the To date of some day style and the
            // lists still class it as unavailable. Otherwise the tooltip is left as it was.
            foreach (DateStyle ds in this.mfAvailability.DayStyles)
            {
                // Gives the same result for every style, since it depends only on the hovered
                // date.
                bool bCheck = (m_alCurrentUnavailableDates.Contains(e.Time.Date) ||
                                            m_alExistingUnavailableDates.Contains(e.Time.Date)) &&
                                            !m_alModifiedDates.Contains(e.Time.Date);
                if (e.Time.Date == ds.To.Date)
                {
                    if (bCheck)
                    {
                        e.Tooltip = @"The Resource Group is unavailable on this date.";
                    }
                }
            }
        }
    }
}
