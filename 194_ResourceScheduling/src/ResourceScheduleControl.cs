/*
 * Hosts the resource scheduling screen: a month calendar that picks the days shown, a
 * resource-group list with a checkable user grid that picks the timetable's contact columns, a
 * timetable of appointments, and search panels whose service items can be dragged onto the
 * timetable. Initialize must run first to choose the data access objects and to give both
 * calendars one shared Schedule; InitialLoad then reads permissions and loads the groups, once.
 * Changing the group reloads the users, and their checkboxes add or remove timetable contacts and
 * reload appointments for the selected date range. Creating, editing, moving, completing,
 * confirming and cancelling appointments go through the data access or a dialog given it, then
 * refresh the matching search panel. Creates, edits, moves and drops also queue update emails to
 * the appointment's contacts.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using System.Data;
using System.Drawing;
using MindFusion.Scheduling;
using MindFusion.Scheduling.WinForms;
using MindFusion.Scheduling.Reporting;
using ZALDETIA.ApplicationConfiguration;
using ResourceSchedulingClassLibrary;

namespace ResourceScheduling
{
    public partial class ResourceScheduleControl : UserControl
    {
        #region Delegates

        /// <summary>
        /// Signature for SearchBackgroundWorkerCompleted. It takes no arguments, so listeners only
        /// learn that the embedded quote search finished, not what it found.
        /// </summary>
        public delegate void OnSearchBackgroundWorkerCompleted();

        #endregion

        #region Events

        /// <summary>
        /// Raised by advancedServiceQuoteSearchControl_SearchBackgroundWorkerCompleted each time
        /// the embedded service quote search reports completion. It stays null, and raising is
        /// skipped, when nothing has subscribed.
        /// </summary>
        public event OnSearchBackgroundWorkerCompleted SearchBackgroundWorkerCompleted;

        #endregion

        #region Class Member Declarations

        /// <summary>
        /// Configuration handed to Initialize. It supplies row colours, feature switches such as
        /// EnableWFQ, ConfirmationProcess and RetentionEnabled, and the touch-time rules used when
        /// a service is dropped.
        /// </summary>
        ResourceSchedulingConfiguration m_oConfig;
        /// <summary>
        /// Scheduling data access chosen in Initialize by application type. Loads, saves,
        /// completions and email queuing all go through it, so it must be set before InitialLoad or
        /// any handler that touches data.
        /// </summary>
        ZALDETIA.IDataAccess.IResourceSchedulingDataAccess m_oDataAccess;
        /// <summary>
        /// Contacts of the currently selected resource group, replaced on each LoadUsers.
        /// MarkAvailableUsers recolours these objects, and the appointment form receives them as
        /// the full contact list.
        /// </summary>
        List<ContactObject> m_alContacts;
        /// <summary>
        /// Timetable contact under the pointer during the last DragOver. A drop made with overlay
        /// off books the new appointment for this contact only.
        /// </summary>
        ContactObject m_oDragContact;
        /// <summary>
        /// Groups loaded for the current user and license. cboResourceGroup items are added in the
        /// same order, so the combo index addresses this list directly.
        /// </summary>
        List<ResourceGroup> m_alResourceGroups;
        ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
        WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints;

        /// <summary>
        /// Timetable date under the pointer while a drag is over a cell. DateTime.MinValue means
        /// there is no drop preview, and mfTimeTable_Draw then paints no highlight.
        /// </summary>
        DateTime m_dtDragDate = DateTime.MinValue;
        /// <summary>
        /// When false, appointments whose original start is before now cannot be moved, and the
        /// constraint checks and appointment form receive false for back-dating. Like the other
        /// permission flags, it is read in InitialLoad.
        /// </summary>
        bool m_CanBackDateAppointment;
        /// <summary>
        /// True until InitialLoad runs. While it is true, LoadAppointmentsForSelectedContacts does
        /// nothing, so events raised during Initialize do not query appointments before permissions
        /// are known.
        /// </summary>
        bool m_bInitialLoad = true;
        /// <summary>
        /// First date of the month selection. It is kept so that choosing a group can tell whether
        /// today is the day being shown and scroll to the current hour.
        /// </summary>
        DateTime m_dtCurrentDate = DateTime.MinValue;
        /// <summary>
        /// Contact column clicked last in the timetable, or null when the click was not over a
        /// contact. A null value makes CreateNewAppointment book every timetable contact.
        /// </summary>
        ContactObject m_oSelectedContact = null;
        /// <summary>
        /// Group picked in cboResourceGroup. Its hours, slot size, durations, unavailable days and
        /// constraint rules drive the timetable, and the create, drop and modify paths rely on a
        /// group having been selected first.
        /// </summary>
        ResourceGroup m_oSelectedGroup = null;
        /// <summary>
        /// Gates the cancel button and menu item, and the delete path in mfTimeTable_ItemDeleting.
        /// </summary>
        bool m_CanCancelAppointment = false;
        /// <summary>
        /// Lets a user answer Yes when a dropped service already has completed time. Without it,
        /// such drops are refused whenever the configuration asks for that check.
        /// </summary>
        bool m_CanCreateNewAppointmentsAfterCompletion = false;
        /// <summary>
        /// Passed through to the group constraint checks and to the appointment form; this class
        /// does not read it otherwise.
        /// </summary>
        bool m_bAllowApptToExceedMaxTime = false;
        /// <summary>
        /// Resource scheduling license ID parsed from the user's license list, or 0 when the user
        /// has none. It is passed to group loading and to the setup forms.
        /// </summary>
        int m_iLicenseID;
        /// <summary>
        /// General data access, kept apart from m_oDataAccess and passed alongside it to the search
        /// controls and appointment forms.
        /// </summary>
        ZALDETIA.IDataAccess.IDataAccess m_oIDataAccess;
        #endregion

        #region Constructors

        /// <summary>
        /// Creates an instance of ResourceScheduleControl.
        /// </summary>
        public ResourceScheduleControl()
        {
            // Designer setup must come first, so that the grid and calendars exist before their
            // sizes are scaled below.
            InitializeComponent();
            using(Graphics oGraphics = this.CreateGraphics())
            {
                // Pixel sizes are designed for 96 DPI and scaled by the screen's vertical DPI. At
                // 120 DPI the 23-pixel header becomes 23 × 120 / 96 = 28.75, which Convert.ToInt32
                // rounds to 29.
                dgvUsers.ColumnHeadersHeight = Convert.ToInt32(23f * oGraphics.DpiY / 96);
                mfMonthRange.TimetableSettings.MinColumnSize = Convert.ToInt32(20f * oGraphics.DpiY / 96);
                mfMonthRange.TimetableSettings.MinItemSize = Convert.ToInt32(15f * oGraphics.DpiY / 96);
                mfTimeTable.TimetableSettings.TimelineSize = Convert.ToInt32(40f * oGraphics.DpiY / 96);
                // The check column's width and minimum width are set together, so the grid's Fill
                // column sizing cannot shrink it below the scaled size.
                chUserCheck.Width = chUserCheck.MinimumWidth = Convert.ToInt32(20f * oGraphics.DpiY / 96);
            }
        }

        #endregion

        #region Class Methods

        /// <summary>
        /// Sets the initial fields of the control.
        /// </summary>
        /// <param name="oConfig"></param>
        /// <param name="applicationType"></param>
        /// <param name="appObject"></param>
        /// <param name="programmingPoints"></param>
        public void Initialize(ResourceSchedulingConfiguration oConfig,
            ZALDETIA.CommonLibrary.ApplicationTypes applicationType,
            ZALDETIA.ApplicationObject.clsApplicationObject appObject,
            WeltaRia.ProgrammingPoints.AProgrammingPoints programmingPoints)
        {
            // Only stores references here; no scheduling data is loaded until InitialLoad.
            m_oConfig = oConfig;
            m_oAppObject = appObject;
            m_oProgrammingPoints = programmingPoints;
            // The license list is indexed by the module name. A missing entry leaves the license
            // ID at 0 instead of reaching Parse.
            if (m_oAppObject.User.LicenseIDs[ZALDETIA.CommonLibrary.LicensedModules.ResourceScheduling.ToString()] != null)
                m_iLicenseID = Int32.Parse(m_oAppObject.User.LicenseIDs[ZALDETIA.CommonLibrary.LicensedModules.ResourceScheduling.ToString()].Value);
            else
                m_iLicenseID = 0;

            // Reset first, so an application type matching neither case leaves the general data
            // access null.
            m_oIDataAccess = null;
            switch (applicationType)
            {
                // Remote mode builds its own scheduling data access from the configuration. It
                // also creates the application object's remote SQL access when it is missing, then
                // takes that as the general data access.
                case ZALDETIA.CommonLibrary.ApplicationTypes.Remote:
                    m_oDataAccess = new ResourceSchedulingDataAccess.ResourceSchedulingDataAccess(m_oConfig, true, 8, false, 0, false);
                    if (appObject.RemoteDataAccessSQL == null)
                        appObject.CreateRemoteDataAccessSQL(true);
                    m_oIDataAccess = appObject.RemoteDataAccessSQL;
                    break;
                // Local mode reuses data access objects already held by the application object.
                // Manufacturers get its remote SQL access as the scheduling data access, and
                // others get its remote data access cast with "as", which yields null if that
                // object does not implement the scheduling interface.
                case ZALDETIA.CommonLibrary.ApplicationTypes.Local:
                    if (appObject.User.Manufacturer == true)
                    {
                        m_oDataAccess = appObject.RemoteDataAccessSQL;
                        m_oIDataAccess = appObject.DataAccess;
                    }
                    else
                    {
                        m_oDataAccess = appObject.RemoteDataAccess as ZALDETIA.IDataAccess.IResourceSchedulingDataAccess;
                        m_oIDataAccess = appObject.DataAccess;
                    }
                    break;
            }
            // Columns are defined in the designer and filled by hand in LoadUsers, so automatic
            // column generation is switched off.
            this.dgvUsers.AutoGenerateColumns = false;
            this.dgvUsers.AlternatingRowsDefaultCellStyle.BackColor = m_oConfig.AlternateRowColor;

            // Both calendars are given the same Schedule object, so the timetable, the month view
            // and the report all work on one item collection. BeginInit and EndInit bracket the
            // settings so they are applied together.
            this.mfTimeTable.BeginInit();
            this.mfTimeTable.Schedule = this.mfMonthRange.Schedule;
            this.mfTimeTable.TimetableSettings.VisibleColumns = 4;
            this.mfTimeTable.GroupType = GroupType.GroupByContacts;
            this.mfTimeTable.AllowInplaceEdit = false;
            this.mfTimeTable.AllowDrop = true;
            mfTimeTable.ApplyTheme(new ResourceSchedulingThemes.BlueTheme());
            this.mfTimeTable.EndInit();
            // Selection changes in the month calendar decide which dates the timetable shows and
            // which appointments are loaded.
            this.mfMonthRange.Selection.Changed += new EventHandler(mfMonthRangeSelection_Changed);
            // Wheel scrolling is handled by mfTimeTable_MouseWheel, which moves the vertical
            // scroll position by the system's lines-per-notch setting.
            mfTimeTable.MouseWheel += new MouseEventHandler(mfTimeTable_MouseWheel);

            mfMonthRange.BeginInit();
            // Starts on today. This handler is attached before the selection is set, so
            // mfMonthRangeSelection_Changed can already run here; it fills the timetable dates,
            // but the appointment load is skipped because m_bInitialLoad is still true.
            this.mfMonthRange.Date = DateTime.Today;
            this.mfMonthRange.Selection.Set(DateTime.Today);
            mfMonthRange.ApplyTheme(new ResourceSchedulingThemes.BlueTheme());
            mfMonthRange.EndInit();
            mfMonthRange.Invalidate();

            // The search control gets GetSelectedUserIds as a callback, so its searches can use
            // the users checked in the grid. It also gets MarkAvailableUsers, so its results can
            // recolour the timetable contacts.
            advancedServiceQuoteSearchControl.Init(m_oDataAccess, m_oConfig, m_oIDataAccess, m_oAppObject, m_oProgrammingPoints, new AdvancedServiceQuoteSearchControl.GetUsersAction(GetSelectedUserIds));
            // Search completion is forwarded to this control's own SearchBackgroundWorkerCompleted
            // event.
            advancedServiceQuoteSearchControl.SearchBackgroundWorkerCompleted += new AdvancedServiceQuoteSearchControl.OnSearchBackgroundWorkerCompleted(advancedServiceQuoteSearchControl_SearchBackgroundWorkerCompleted);
            advancedServiceQuoteSearchControl.MarkAvailableUsers += new AdvancedServiceQuoteSearchControl.MarkAvailableUsersHandler(MarkAvailableUsers);
            // The quote task tab is only initialised when workflow quotes are enabled; otherwise
            // its page is removed from the tab control.
            if (m_oConfig.EnableWFQ)
            {
                scheduledQuoteTaskSearchControl.Initialize(m_oDataAccess, m_oIDataAccess, m_oConfig, m_oAppObject, m_oProgrammingPoints);
            }
            else
            {
                tabControl1.TabPages.Remove(tabQuoteTasks);
            }
            // Without the confirmation process both confirm commands are hidden. Other handlers
            // still toggle their Enabled state, but this has no visible effect.
            if(!m_oConfig.ConfirmationProcess)
            {
                tsbtnConfirm.Visible = false;
                tsmnuConfirm.Visible = false;
            }
        }

        /// <summary>
        /// Returns the Ids of the checked grid rows, read from the Contact stored in each row's
        /// Tag. The list is empty when the grid has no rows or none are checked, and a null cell
        /// value counts as unchecked.
        /// </summary>
        private List<string> GetSelectedUserIds()
        {
            List<string> UserIds = new List<string>();
            if(dgvUsers.Rows != null && dgvUsers.Rows.Count > 0)
            {
                foreach(DataGridViewRow dataRow in dgvUsers.Rows)
                {
                    if(dataRow.Cells["chUserCheck"].Value != null && (bool)dataRow.Cells["chUserCheck"].Value == true)
                    {
                        UserIds.Add((dataRow.Tag as Contact).Id);
                    }
                }
            }
            return UserIds;
        }

        /// <summary>
        /// Runs its body once; later calls do nothing. Permissions are read first because the loads
        /// below, and the handlers they trigger, depend on them.
        /// </summary>
        public void InitialLoad()
        {
            if(m_bInitialLoad)
            {
                this.m_CanBackDateAppointment = CheckUserSecurity("CanBackDateAppointment");
                this.m_CanCancelAppointment = CheckUserSecurity("CanCancelAppointment");
                this.m_bAllowApptToExceedMaxTime = CheckUserSecurity("AllowAppointmentToExceedMaxTime");
                this.m_CanCreateNewAppointmentsAfterCompletion = CheckUserSecurity("CanCreateNewAppointmentsAfterCompletion");
                // The flag is cleared before the groups load, so the appointment loading triggered
                // by selecting the first group is no longer skipped.
                this.m_bInitialLoad = false;
                this.LoadResourceGroups();
                // Runs after the group load has set m_oSelectedGroup through the combo's selection
                // handler. With no groups there is no selected group, and the method does nothing.
                this.CalculateAvailableRoom();
            }
        }

        /// <summary>
        /// Opens the Edit Resource Groups form.
        /// </summary>
        public void EditResourceGroups()
        {
            // The dialog is modal. Only when it reports changes are the groups reloaded, and that
            // reload resets the combo to the first group.
            ResourceGroupsSetupForm oEditForm = new ResourceGroupsSetupForm();
            oEditForm.Initialize(m_oDataAccess, m_oConfig.AlternateRowColor, m_oConfig.AllowExternalUsers, m_iLicenseID);
            oEditForm.ShowDialog();
            if(oEditForm.HasChanges)
                LoadResourceGroups();
            oEditForm.Dispose();
        }
        
        /// <summary>
        /// Opens the Edit Users Schedulability form.
        /// </summary>
        public void EditUsersSchedulability()
        {
            SchedulableUsersForm oEditForm = new SchedulableUsersForm();
            // Whether the user may edit scheduling user information comes from the security check
            // for that module, made at the moment the dialog opens.
            oEditForm.Initialize(m_oDataAccess, m_oConfig.AlternateRowColor, m_oProgrammingPoints, m_oAppObject, 
                CheckUserSecurity("SetResourceSchedulingUserInfo"), m_oAppObject.User.Email, m_oConfig.AllowExternalUsers, m_iLicenseID);
            // Users are reloaded either when the dialog closes with OK or when it reports changes
            // even though it was closed another way.
            if (oEditForm.ShowDialog() == DialogResult.OK || oEditForm.HasChanges)
            {
                this.LoadUsers();
            }
            oEditForm.Dispose();
            oEditForm = null;
        }

        /// <summary>
        /// Opens the Edit Cancellation Reasons form.
        /// </summary>
        public void EditCancellationReasons()
        {
            // Shown modally for maintenance only; nothing on this control is reloaded afterwards.
            AppointmentCancellationReasonsSetupForm oEditForm = new AppointmentCancellationReasonsSetupForm();
            oEditForm.Initialize(m_oDataAccess, m_oConfig.AlternateRowColor, m_iLicenseID);
            oEditForm.ShowDialog();
            oEditForm.Dispose();
        }

        /// <summary>
        /// Opens the print preview form.
        /// </summary>
        public void PrintPreview()
        {
            // FitToPage scales the visible timetable onto the page; PrintCalendar sets the same
            // option before printing.
            mfTimeTable.PrintOptions.FitToPage = true;
            mfTimeTable.PrintPreview();
        }
        
        /// <summary>
        /// Prints the calendar.
        /// </summary>
        public void PrintCalendar()
        {
            mfTimeTable.PrintOptions.FitToPage = true;
            mfTimeTable.Print();
        }

        /// <summary>
        /// Previews a scheduling report in the calendar's timetable.
        /// </summary>
        public void PreviewReport()
        {
            // Builds a report over the shared schedule, with one column per appointment property
            // named in Property, and previews it for the timetable's visible date span.
            Report rpt = new Report();

            ReportColumn rc = null;
            rc = rpt.CreateColumn();
            rc.Property = "HeaderText";
            rc.Header = "Item";
            rc.Width = 100;
            rpt.Columns.Add(rc);

            rc = rpt.CreateColumn();
            rc.Property = "StartTime";
            rc.Header = "Start";
            rc.Width = 80;
            rc.Sort = MindFusion.Scheduling.Reporting.Sort.Ascending;
            rpt.Columns.Add(rc);

            rc = rpt.CreateColumn();
            rc.Property = "EndTime";
            rc.Header = "End";
            rc.Width = 80;
            rc.Sort = MindFusion.Scheduling.Reporting.Sort.Ascending;
            rc.SortPriority = -1;
            rpt.Columns.Add(rc);

            rc = rpt.CreateColumn();
            rc.Property = "DescriptionText";
            rc.Header = "Description";
            rc.Width = 250;
            rc.Style.TextColor = Color.DarkGray;
            rc.AlternativeStyle.TextColor = Color.DarkGray;
            rpt.Columns.Add(rc);

            // Before the report is shown, each appointment is given freshly fetched service
            // information, and its Tag is set to that service's quote. The flag records whether
            // any item has a Tag, which decides the extra columns.
            bool bShowQuoteTab = false;
            foreach (Item item in (mfTimeTable.Schedule.Items))
            {
                // The type test is exact, so only items whose runtime type is AppointmentObject
                // get the service lookup. Any item whose Tag is set still turns the quote columns
                // on.
                if (item.GetType() == typeof(AppointmentObject))
                {
                    // One data access call is made per appointment, so the cost of building the
                    // report grows with the number of items in the schedule.
                    ServiceInformation oServiceInformation = m_oDataAccess.GetServiceInfoForAppointment((AppointmentObject)item, (int)m_oAppObject.User.UserContext);
                    if(oServiceInformation != null)
                        item.Tag = oServiceInformation.Quote;
                    ((AppointmentObject)item).Service = oServiceInformation;
                }

                if (item.Tag != null)
                    bShowQuoteTab = true;
            }

            // Contact and location columns are added only when at least one item is linked to a
            // quote; otherwise the report keeps just the four basic columns.
            if (bShowQuoteTab)
            {
                rc = rpt.CreateColumn();
                rc.Property = "ContactInfo";
                rc.Header = "Contact";
                rc.Width = 100;
                rc.Style.TextColor = Color.DarkGray;
                rc.AlternativeStyle.TextColor = Color.DarkGray;
                rpt.Columns.Add(rc);

                rc = rpt.CreateColumn();
                rc.Property = "ShippingLocation";
                rc.Header = "Location";
                rc.Width = 200;
                rc.Style.TextColor = Color.DarkGray;
                rc.AlternativeStyle.TextColor = Color.DarkGray;
                rpt.Columns.Add(rc);
            }

            // Rows are not forced to one height, and column widths are not treated as absolute
            // sizes.
            rpt.Options.FixedRowHeight = false;
            rpt.Options.AbsoluteColumnWidth = false;

            rpt.Schedule = mfTimeTable.Schedule;

            // Only the dates currently visible in the timetable are reported.
            rpt.Preview(mfTimeTable.GetFirstVisibleDate(), mfTimeTable.GetLastVisibleDate());
        }
        
        /// <summary>
        /// Checks if user has access to resource scheduling groups
        /// </summary>
        /// <returns></returns>
        public bool CheckUserAccessToResourceSchedules()
        {
            // Asks the data access whether the current user may use any resource schedule group.
            return m_oDataAccess.CheckUserAccessToResourceSchedules(m_oAppObject.User.UserID);
        }

        /// <summary>
        /// Checks for user's permissions in the security file.
        /// </summary>
        /// <param name="ModuleName">The module being scanned.</param>
        /// <returns></returns>
        public bool CheckUserSecurity(string ModuleName)
        {
            // Looks up the named module in the user's security XML. Each permission flag set in
            // InitialLoad comes through here.
            return ZALDETIA.User.UserSecurityParser.ValidateSecurity(m_oAppObject.User.SecurityXML, ModuleName);
        }

        /// <summary>
        /// Loads the resource groups in this control.
        /// Result: Fills the cboResourceGroup combo box with the resource groups.
        ///         Selecting the first group loads its users.
        /// </summary>
        private void LoadResourceGroups()
        {
            // If the select-all box was checked, unchecking it first clears every row's check
            // while the old rows still exist. That runs the grid's value handler, which removes
            // their contacts from the timetable.
            chkUsers.Checked = false;
            // Groups are fetched for the current user and license ID.
            m_alResourceGroups = m_oDataAccess.LoadResourceGroups(m_oAppObject.User.UserID, m_iLicenseID);
            cboResourceGroup.Items.Clear();
            // Each entry shows the group name and a two-digit skill level; for example, a group
            // named Install with skill 3 reads "Install (Skill Lvl: 03)".
            m_alResourceGroups.ForEach(rg => cboResourceGroup.Items.Add(rg.GroupName + String.Format(" (Skill Lvl: {0:00})", rg.SkillLevel)));
            // Selecting index 0 raises cboResourceGroup_SelectedIndexChanged, which loads the
            // users and sets the selected group. With no groups the grid is just emptied, and
            // m_oSelectedGroup keeps its previous value.
            if (cboResourceGroup.Items.Count > 0)
                cboResourceGroup.SelectedIndex = 0;
            else
                dgvUsers.Rows.Clear();
        }

        /// <summary>
        /// Loads the users (calendars) in this control.
        /// Result: Loads the grid with the users of the selected resource group.
        /// </summary>
        private void LoadUsers()
        {
            // Timetable contacts are cleared together with the grid rows so the two stay in step.
            // Contacts are added back one at a time as each new row's check is set.
            chkUsers.Checked = false;
            dgvUsers.Rows.Clear();
            mfTimeTable.Contacts.Clear();
            // A negative index means no group is selected, which leaves both the grid and the
            // timetable empty.
            if (cboResourceGroup.SelectedIndex >= 0)
            {
                m_alContacts = m_oDataAccess.GetContactsForResourceGroup(m_alResourceGroups[cboResourceGroup.SelectedIndex].ResourceGroupID);
                // The fetched contacts are also stored on the group object itself, replacing
                // whatever list it held.
                m_alResourceGroups[cboResourceGroup.SelectedIndex].Contacts = m_alContacts;
                foreach (Contact contact in m_alContacts)
                {
                    // Each row keeps its Contact object in Tag. Other handlers read the contact
                    // back from Tag rather than from the cells.
                    int rowNumber = dgvUsers.Rows.Add();
                    dgvUsers.Rows[rowNumber].Tag = contact;
                    dgvUsers.Rows[rowNumber].Cells["chUserName"].Value = contact.Name;
                    dgvUsers.Rows[rowNumber].Cells["chUserID"].Value = contact.Id;
                    // Rows start checked. Setting this value raises dgvUsers_CellValueChanged,
                    // which adds the contact to the timetable and reloads appointments, once per
                    // row.
                    dgvUsers.Rows[rowNumber].Cells["chUserCheck"].Value = true;
                }
            }
        }

        /// <summary>
        /// Recolours the current group's contacts from search results. Contacts whose Id is not in
        /// the list get CornflowerBlue brushes, and listed ones have their custom brushes cleared
        /// back to defaults; a null list changes nothing, while an empty list marks every contact.
        /// </summary>
        private void MarkAvailableUsers(List<string> UserIDs)
        {
            if (UserIDs != null)
            {
                // Reads m_alContacts, so LoadUsers must have run at least once.
                foreach (ContactObject item in m_alContacts)
                {
                    if (!UserIDs.Contains(item.Id))
                    {
                        item.CustomBrushes.SecondaryBrush = new MindFusion.Drawing.SolidBrush(Color.CornflowerBlue);
                        item.CustomBrushes.PrimaryBrush = new MindFusion.Drawing.SolidBrush(Color.CornflowerBlue);
                    }
                    else
                    {
                        item.CustomBrushes.SecondaryBrush = null;
                        item.CustomBrushes.PrimaryBrush = null;
                    }
                }
                // Refresh repaints at once, so the new colours show without waiting for another
                // redraw.
                mfTimeTable.Refresh();
            }
        }
        
        /// <summary>
        /// Loads the appointments in the timetable for the selected resource group & user.
        /// </summary>
        private void LoadAppointmentsForSelectedContacts()
        {
            // Skipped until InitialLoad has read permissions.
            if(!m_bInitialLoad)
            {
            // The whole schedule is cleared and refilled, so items are replaced by freshly loaded
            // objects. References held to old items no longer point at displayed items.
            mfTimeTable.Schedule.Items.Clear();
            List<Contact> alContacts = new List<Contact>();
            // Only checked rows contribute contacts, and null check values count as unchecked.
            foreach(DataGridViewRow dataRow in dgvUsers.Rows)
            {
                if (dataRow.Cells["chUserCheck"].Value != null && (bool)dataRow.Cells["chUserCheck"].Value == true)
                {
                    alContacts.Add((Contact)dataRow.Tag);
                }
            }
            // With an empty month selection the schedule stays empty.
            if (!mfMonthRange.Selection.IsEmpty)
            {
                // The first and last entries of the selection ranges give the date span queried;
                // for example, selecting the 3rd to the 9th of a month loads appointments between
                // those two values.
                DateTime dtStartDate = mfMonthRange.Selection.Ranges[0];
                DateTime dtEndDate = mfMonthRange.Selection.Ranges[mfMonthRange.Selection.Ranges.Count - 1];
                foreach (AppointmentObject appt in m_oDataAccess.LoadAppointmentsForContacts(alContacts, dtStartDate, dtEndDate, (int)m_oAppObject.User.UserContext))
                {
                    // For any data access other than the concrete ResourceSchedulingDataAccess
                    // type, the appointment's contacts are swapped for the grid's own Contact
                    // objects with the same Id. The appointment then refers to the same instances
                    // the timetable shows as columns.
                    if (m_oDataAccess.GetType() != typeof(ResourceSchedulingDataAccess.ResourceSchedulingDataAccess))
                    {
                        List<Contact> alApptContacts = CopyContactsForAppointment(appt, alContacts);
                        appt.Contacts.Clear();
                        foreach (Contact c in alApptContacts)
                        {
                            appt.Contacts.Add(c);
                        }
                    }
                    mfTimeTable.Schedule.Items.Add(appt);
                }
            }
                // After every reload, cancelled items are hidden or shown according to the Show
                // Cancelled button.
                SetCancelledAppointmentsVisibility();
        }
        }

        /// <summary>
        /// Returns the entries of Contacts whose Id matches any contact on the appointment, in the
        /// appointment's order. For example, appointment contacts A and B against a list holding B
        /// and C yield just the list's B object; contacts missing from the list are dropped, and an
        /// Id listed twice yields two entries.
        /// </summary>
        private List<Contact> CopyContactsForAppointment(AppointmentObject Appointment, List<Contact> Contacts)
        {
            List<Contact> alAppointmentContacts = new List<Contact>();
            foreach (Contact each1 in Appointment.Contacts)
            {
                foreach (Contact each2 in Contacts)
                {
                    if (each1.Id == each2.Id)
                    {
                        alAppointmentContacts.Add(each2);
                    }
                }
            }
            return alAppointmentContacts;
        }
        
        /// <summary>
        /// Creates a new appointment for the selected resource group and user.
        /// </summary>
        /// <param name="dtStartDate"></param>
        /// <param name="dtEndDate"></param>
        private void CreateNewAppointment(DateTime dtStartDate, DateTime dtEndDate)
        {
            // Group rules are checked first, with skill and crew limits of 0. A Warning becomes
            // Valid or Failed depending on the user's Yes/No answer.
            string strConstraintMessage = ""; 
            ConstraintCheck oConstraintResult = m_oSelectedGroup.CheckConstraints(dtStartDate, dtEndDate, 0, 0, m_CanBackDateAppointment, m_bAllowApptToExceedMaxTime, ref strConstraintMessage);
            if (oConstraintResult == ConstraintCheck.Warning)
            {
                oConstraintResult = MessageBox.Show(strConstraintMessage + ResourceSchedulingResource.Strings.ContinueAnyway, ResourceSchedulingResource.Strings.AppointmentWarning, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.Yes ? ConstraintCheck.Valid : ConstraintCheck.Failed;
            }
            if (oConstraintResult == ConstraintCheck.Valid)
            {
                AppointmentForm oEditForm = new AppointmentForm();
                List<ContactObject> alSelectedContacts = new List<ContactObject>();
                // With no clicked contact, every timetable contact is booked; otherwise only the
                // clicked one.
                if (m_oSelectedContact == null)
                {
                    foreach (ContactObject resource in mfTimeTable.Contacts)
                    {
                        alSelectedContacts.Add(resource);
                    }
                }
                else
                {
                    alSelectedContacts.Add(m_oSelectedContact);
                }
                // User-level constraints are checked at the start time only. In overlay mode the
                // appointment proceeds even if that check fails.
                if (AppointmentHelper.CheckConstraints(alSelectedContacts, dtStartDate, false, false, ref strConstraintMessage) == ConstraintCheck.Valid || tsbtnOverlay.Checked)
                {
                    oEditForm.Initialize(m_oDataAccess, m_oConfig, null, m_alContacts, alSelectedContacts,
                        dtStartDate, dtEndDate, m_oSelectedGroup, m_oAppObject.User, m_CanBackDateAppointment, m_CanCancelAppointment, m_bAllowApptToExceedMaxTime, m_oIDataAccess, m_oAppObject, m_oProgrammingPoints);
                    if (oEditForm.ShowDialog() == DialogResult.OK)
                    {
                        // Appointments created from a selection are always typed AdHoc, unlike
                        // drops from the search panel, which take the service's type.
                        AppointmentObject oNewAppt = oEditForm.Appointment;
                        oNewAppt.Type = AppointmentType.AdHoc;
                        mfTimeTable.BeginInit();
                        // The item is added to the shared schedule before the save call, inside an
                        // init block so the timetable updates once.
                        mfTimeTable.Schedule.Items.Add(oNewAppt);
                        mfTimeTable.EndInit();
                        // An appointment already marked completed in the form goes through
                        // CompleteAppointment. Otherwise SaveAppointment stores it, and its return
                        // value becomes the Id.
                        if (oNewAppt.Status == AppointmentStatus.Completed)
                        {
                            m_oDataAccess.CompleteAppointment(oNewAppt, (int)m_oAppObject.User.UserContext);
                        }
                        else
                            oNewAppt.Id = m_oDataAccess.SaveAppointment(oNewAppt, (int)m_oAppObject.User.UserContext);
                        // Update emails go out after either save path.
                        SendUpdateToContacts(oNewAppt);
                    }
                }
                else if (!string.IsNullOrEmpty(strConstraintMessage))
                {
                    MessageBox.Show(strConstraintMessage, ResourceSchedulingResource.Strings.Appointment, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
            else if (!string.IsNullOrEmpty(strConstraintMessage))
            {
                // A failed check that produced a message reports it; a failure without a message
                // is silent.
                MessageBox.Show(strConstraintMessage, ResourceSchedulingResource.Strings.Appointment, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Opens the Appointment form.
        /// </summary>
        /// <param name="oAppt"></param>
        private void EditAppointment(AppointmentObject oAppt)
        {
            // The form gets a separate list holding the appointment's contacts, built here.
            List<ContactObject> alSelectedContacts = new List<ContactObject>();
            foreach (ContactObject item in oAppt.Contacts)
            {
                alSelectedContacts.Add(item);
            }
            AppointmentForm oEditForm = new AppointmentForm();
            // Service information is fetched only when it is not already cached on the
            // appointment. The cache is cleared again after a successful edit.
            if(oAppt.Service == null)
                oAppt.Service = m_oDataAccess.GetServiceInfoForAppointment(oAppt, (int)m_oAppObject.User.UserContext);
            // The status before editing decides the save path. Only a change into Completed calls
            // CompleteAppointment; a completed appointment edited again is saved normally.
            AppointmentStatus beforeEditApptStatus = oAppt.Status;
            oEditForm.Initialize(m_oDataAccess, m_oConfig, oAppt, m_alContacts, alSelectedContacts,
                DateTime.MinValue, DateTime.MinValue, m_oSelectedGroup, m_oAppObject.User, m_CanBackDateAppointment, m_CanCancelAppointment, m_bAllowApptToExceedMaxTime, m_oIDataAccess, m_oAppObject, m_oProgrammingPoints);
            if (oEditForm.ShowDialog() == DialogResult.OK)
            {
                // Refresh first, so changes the form made to the item show immediately.
                mfTimeTable.Refresh();
                if (beforeEditApptStatus != AppointmentStatus.Completed && oAppt.Status == AppointmentStatus.Completed)
                {
                    m_oDataAccess.CompleteAppointment(oAppt, (int)m_oAppObject.User.UserContext);
                }
                else
                    oAppt.Id = m_oDataAccess.SaveAppointment(oAppt, (int)m_oAppObject.User.UserContext);
                SendUpdateToContacts(oAppt);
                // Toolbar and menu states are re-derived from the edited appointment. Complete
                // stays off for completed ones, and a cancellation reloads the schedule so the
                // visibility of cancelled items is reapplied.
                if (oAppt.Status == AppointmentStatus.Completed)
                {
                    tsbtnCompleteAppointment.Enabled = false;
                    tsmnuCompleteAppointment.Enabled = false;
                }
                else
                {
                    if(oAppt.Status == AppointmentStatus.Cancelled)
                        this.LoadAppointmentsForSelectedContacts();
                    tsbtnCompleteAppointment.Enabled = true;
                    tsmnuCompleteAppointment.Enabled = true;
                }

                // Confirm is available only while no user has confirmed; Guid.Empty marks an
                // unconfirmed appointment.
                if (oAppt.ConfirmedByUserID == Guid.Empty)
                {
                    tsbtnConfirm.Enabled = true;
                    tsmnuConfirm.Enabled = true;
                }
                else
                {
                    tsbtnConfirm.Enabled = false;
                    tsmnuConfirm.Enabled = false;
                }

                // For service-linked appointments the matching search is refreshed. A
                // QuoteWFTaskID of -1 marks a non-workflow item, which refreshes the quote search
                // when its inputs validate; any other value flags the task search results as
                // dirty.
                if (oAppt.Service != null)
                {
                    if(oAppt.QuoteWFTaskID == -1)
                    {
                        if(advancedServiceQuoteSearchControl.ValidateUserSearchParams())
                            advancedServiceQuoteSearchControl.RefreshSearch();
                    }
                    else
                    {
                        this.scheduledQuoteTaskSearchControl.FlagResultsAsDirty();
                    }
                    // Clearing Service drops the cached copy, so the next use fetches fresh
                    // information.
                    oAppt.Service = null;
                }
            }
        }

        /// <summary>
        /// Marks every selected item completed by the current user at the current time, and saves
        /// each one through CompleteAppointment. Both searches are refreshed afterwards, even when
        /// nothing was selected.
        /// </summary>
        private void CompleteAppointment()
        {
            if (mfTimeTable.ItemSelection != null && mfTimeTable.ItemSelection.Count > 0)
            {
                for (int i = 0; i < mfTimeTable.ItemSelection.Count; i++)
                {
                    // Each selected item is cast to AppointmentObject.
                    AppointmentObject oAppt = (AppointmentObject)mfTimeTable.ItemSelection.Items[i];
                    oAppt.Status = AppointmentStatus.Completed;
                    oAppt.CompletedByUserID = m_oAppObject.User.UserID;
                    oAppt.CompletionDate = DateTime.Now;
                    m_oDataAccess.CompleteAppointment(oAppt, (int)m_oAppObject.User.UserContext);
                    tsbtnCompleteAppointment.Enabled = false;
                    tsmnuCompleteAppointment.Enabled = false;
                }
            }
            this.advancedServiceQuoteSearchControl.RefreshSearch();
            this.scheduledQuoteTaskSearchControl.FlagResultsAsDirty();
        }

        /// <summary>
        /// Confirms the selected appointments that have service information and no confirmer yet.
        /// They are updated locally and in a single data access call, then both searches refresh
        /// and the timetable reloads.
        /// </summary>
        private void ConfirmAppointments()
        {
            if (mfTimeTable.ItemSelection != null && mfTimeTable.ItemSelection.Count > 0)
            {
                StringBuilder oSB = new StringBuilder();
                for (int i = 0; i < mfTimeTable.ItemSelection.Count; i++)
                {
                    AppointmentObject oAppt = (AppointmentObject)mfTimeTable.ItemSelection.Items[i];
                    if (oAppt.Service != null && oAppt.ConfirmedByUserID == Guid.Empty)
                    {
                        // Ids are joined with commas, so selected Ids 12 and 15 become "12,15". An
                        // empty result skips the data access call and leaves the buttons as they
                        // were.
                        if(oSB.Length > 0)
                            oSB.Append(",");
                        oSB.Append(oAppt.Id);
                        oAppt.ConfirmedByUserID = m_oAppObject.User.UserID;
                        oAppt.ConfirmationDate = DateTime.Now;
                    }
                }
                if (oSB.Length > 0)
                {
                    m_oDataAccess.UpdateConfirmedByForAppointments(oSB.ToString(), m_oAppObject.User.UserID);
                    tsbtnConfirm.Enabled = false;
                    tsmnuConfirm.Enabled = false;
                }
            }
            this.advancedServiceQuoteSearchControl.RefreshSearch();
            this.scheduledQuoteTaskSearchControl.FlagResultsAsDirty();
            LoadAppointmentsForSelectedContacts();
        }

        /// <summary>
        /// Fetches per-day availability styles for the selected group and applies them to the month
        /// calendar. The range is widened to whole Sunday-to-Saturday weeks so every day in the
        /// shown week rows gets a style. It needs data access, a group and a non-empty month
        /// selection.
        /// </summary>
        private void CalculateAvailableRoom()
        {
            if (m_oDataAccess != null && m_oSelectedGroup != null) 
            {
                DateTime dtSelectionStartDate = mfMonthRange.Selection.Ranges[0];
                DateTime dtSelectedEndDate = mfMonthRange.Selection.Ranges[mfMonthRange.Selection.Ranges.Count - 1];
                // Moves the start back to the preceding Sunday; a Wednesday start moves back 3
                // days, and a Sunday start is left alone.
                switch (dtSelectionStartDate.DayOfWeek)
                {
                    case DayOfWeek.Monday:
                        dtSelectionStartDate = dtSelectionStartDate.AddDays(-1);
                        break;
                    case DayOfWeek.Tuesday:
                        dtSelectionStartDate = dtSelectionStartDate.AddDays(-2);
                        break;
                    case DayOfWeek.Wednesday:
                        dtSelectionStartDate = dtSelectionStartDate.AddDays(-3);
                        break;
                    case DayOfWeek.Thursday:
                        dtSelectionStartDate = dtSelectionStartDate.AddDays(-4);
                        break;
                    case DayOfWeek.Friday:
                        dtSelectionStartDate = dtSelectionStartDate.AddDays(-5);
                        break;
                    case DayOfWeek.Saturday:
                        dtSelectionStartDate = dtSelectionStartDate.AddDays(-6);
                        break;
                }
                // Moves the end forward to the following Saturday; a Monday end moves 5 days
                // ahead, and a Saturday end is left alone.
                switch (dtSelectedEndDate.DayOfWeek) 
                { 
                    case DayOfWeek.Sunday: 
                        dtSelectedEndDate = dtSelectedEndDate.AddDays(6); 
                        break; 
                    case DayOfWeek.Monday: 
                        dtSelectedEndDate = dtSelectedEndDate.AddDays(5); 
                        break; 
                    case DayOfWeek.Tuesday: 
                        dtSelectedEndDate = dtSelectedEndDate.AddDays(4); 
                        break; 
                    case DayOfWeek.Wednesday: 
                        dtSelectedEndDate = dtSelectedEndDate.AddDays(3); 
                        break; 
                    case DayOfWeek.Thursday: 
                        dtSelectedEndDate = dtSelectedEndDate.AddDays(2); 
                        break; 
                    case DayOfWeek.Friday: 
                        dtSelectedEndDate = dtSelectedEndDate.AddDays(1); 
                        break; 
                }          
                List<MindFusion.Scheduling.WinForms.DateStyle> alDateStyles = m_oDataAccess.GetAvailableSchedulePercentages(dtSelectionStartDate, dtSelectedEndDate, m_oSelectedGroup.ResourceGroupID);
                bool bDayStyleSet = false;
                // Existing day styles are discarded, so styles from a previous group or range do
                // not linger.
                this.mfMonthRange.DayStyles.Clear();
                foreach (MindFusion.Scheduling.WinForms.DateStyle dsItem in alDateStyles)
                {
                    // The style falling on today also gets a bold header. CompareTo returning 0
                    // requires From to equal today's midnight exactly.
                    if(dsItem.From.CompareTo(DateTime.Today) == 0)
                    {
                        dsItem.Style.HeaderFont = new Font(this.mfMonthRange.ItemSettings.Style.HeaderFont, FontStyle.Bold);
                        bDayStyleSet = true;
                    }
                    mfMonthRange.DayStyles.Add(dsItem);
                }
                // When no returned style matched today, a style for today alone is added, so
                // today's header is bold either way.
                if (!bDayStyleSet)
                {
                    MindFusion.Scheduling.WinForms.DateStyle oDS = new MindFusion.Scheduling.WinForms.DateStyle();
                    oDS.From = DateTime.Today;
                    oDS.To = DateTime.Today;
                    oDS.Style.HeaderFont = new Font(this.mfMonthRange.ItemSettings.Style.HeaderFont, FontStyle.Bold);
                    mfMonthRange.DayStyles.Add(oDS);
                }
            }
        }

        /// <summary>
        /// Only cancelled items are touched, and their visibility follows the Show Cancelled
        /// button. Every schedule item is cast to AppointmentObject.
        /// </summary>
        private void SetCancelledAppointmentsVisibility()
        {
            foreach(MindFusion.Scheduling.Item appt in mfTimeTable.Schedule.Items)
            {
                if(((AppointmentObject)appt).Status == AppointmentStatus.Cancelled)
                    appt.Visible = tsbtnShowCancelled.Checked;
            }
            // Invalidate requests a repaint, so the visibility change shows.
            this.mfTimeTable.Invalidate();
        }

        private void CancelAppointment()
        {
            // The wait cursor is restored in finally, even if a dialog or reload throws.
            Cursor.Current = Cursors.WaitCursor;
            try
            {
                if (mfTimeTable.ItemSelection != null && mfTimeTable.ItemSelection.Count > 0)
                {
                    // One cancellation dialog is shown per selected appointment, in turn. The
                    // searches and the timetable are refreshed once, after all of them.
                    foreach (AppointmentObject appt in mfTimeTable.ItemSelection.Items)
                    {
                        AppointmentCancellationForm oForm = new AppointmentCancellationForm();
                        oForm.Initialize(appt, m_oAppObject.User, m_oDataAccess);
                        oForm.ShowDialog();
                    }
                    this.advancedServiceQuoteSearchControl.RefreshSearch();
                    this.scheduledQuoteTaskSearchControl.FlagResultsAsDirty();
                    this.LoadAppointmentsForSelectedContacts();
                }
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }
        }

        /// <summary>
        /// Opens service details for the first selected appointment only, using cached service
        /// information when present.
        /// </summary>
        private void ShowServiceDetails()
        {
            if (mfTimeTable.ItemSelection != null && mfTimeTable.ItemSelection.Count > 0)
            {
                ServiceDetail oServiceDetailForm = null;
                AppointmentObject oAppt = (AppointmentObject)mfTimeTable.ItemSelection.Items[0];
                try
                {
                    // Only the form construction, which may fetch service information, runs under
                    // the wait cursor.
                    this.Cursor = Cursors.WaitCursor;
                    oServiceDetailForm = new ServiceDetail(oAppt.Service ?? m_oDataAccess.GetServiceInfoForAppointment(oAppt, (int)m_oAppObject.User.UserContext), m_oDataAccess, m_oConfig, m_iLicenseID, this.ParentForm.Icon, m_oAppObject, m_oProgrammingPoints);
                }
                finally
                {
                    this.Cursor = Cursors.Default;
                }
                // On OK the matching search is refreshed as in EditAppointment. The cached service
                // information is then fetched again, so the appointment holds current data.
                if(oServiceDetailForm.ShowDialog() == DialogResult.OK)
                {
                    if(oAppt.QuoteWFTaskID == -1)
                    {
                        if(advancedServiceQuoteSearchControl.ValidateUserSearchParams())
                            advancedServiceQuoteSearchControl.RefreshSearch();
                    }
                    else
                    {
                        this.scheduledQuoteTaskSearchControl.FlagResultsAsDirty();
                    }
                    oAppt.Service = null;
                    oAppt.Service = m_oDataAccess.GetServiceInfoForAppointment(oAppt, (int)m_oAppObject.User.UserContext);
                }
            }
        }

        /// <summary>
        /// Queues update emails for an appointment: users receive the generated body, and customers
        /// receive the iCalendar text with an empty body. Each recipient list is built from
        /// addresses each followed by a semicolon; other contact types are skipped, and an empty
        /// list sends nothing.
        /// </summary>
        private void SendUpdateToContacts(AppointmentObject appointment)
        {
            string strICalendar = AppointmentHelper.GenerateICalendarAppointment(appointment);
            string strBody = AppointmentHelper.GenerateAppointmentEmailBody(appointment);
            string strToContacts = string.Empty;
            string strToUsers = string.Empty;
            foreach (ContactObject item in appointment.Contacts)
            {
                if (item.ContactType == ContactType.Customer)
                    strToContacts += item.Email + ";";
                else if (item.ContactType == ContactType.User)
                    strToUsers += item.Email + ";";
            }
            
            //Grab the first quote and line on that quote, for the EmailQueueID
            QuoteInformation oQuote = null;
            // Starts as an empty LineItemInformation, so its LineItemID can be read even when the
            // appointment has no quote line.
            LineItemInformation oLine = new LineItemInformation();
            if (appointment.Tag != null)
            {
                // Tag may hold the quote itself, or a ServiceInformation whose Quote is used. Only
                // the first line item is taken.
                oQuote = (appointment.Tag as QuoteInformation) ?? ((appointment.Tag as ServiceInformation)?.Quote as QuoteInformation);
                if (oQuote != null && oQuote.LineItems != null && oQuote.LineItems.Count > 0)
                    oLine = oQuote.LineItems[0];
            }

            if (strToUsers != string.Empty)
                m_oDataAccess.AddToEmailQueue(oLine.LineItemID, m_oAppObject.User.Email, strToUsers, strBody, "Updated Appointment Information: " + appointment.Subject, string.Empty);
            if (strToContacts != string.Empty)
                m_oDataAccess.AddToEmailQueue(oLine.LineItemID, m_oAppObject.User.Email, strToContacts, string.Empty, "Updated Appointment Information: " + appointment.Subject, strICalendar);
        }

        /// <summary>
        /// Passes the cancel request to the embedded search, returning false when there is no
        /// search control.
        /// </summary>
        public bool CancelSearchBackgroundWorker()
        {
            if (advancedServiceQuoteSearchControl != null)
                return advancedServiceQuoteSearchControl.CancelSearchBackgroundWorker();
            else
                return false;
        }
        #endregion

        #region Event Handlers

        // just listen for WorkComplete, and pass through.
        private void advancedServiceQuoteSearchControl_SearchBackgroundWorkerCompleted()
        {
            // Checked for null because invoking an event with no subscribers would throw.
            if (SearchBackgroundWorkerCompleted != null)
            {
                SearchBackgroundWorkerCompleted();
            }
        }

        /// <summary>
        /// If the month range selection is empty, then clear the timetable dates.  Otherwise show each selected day in the timetable.  
        /// Also calls the method to load new appointments.
        /// Also recalculates the available room for the selected group.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void mfMonthRangeSelection_Changed(object sender, EventArgs e)
        {
            // Rebuilds the timetable's dates from the month selection, reloads appointments for
            // them and recalculates the availability styles. An empty selection clears the dates
            // and stops there, leaving the items already in the schedule.
            Cursor.Current = Cursors.WaitCursor;
            try
            {
                if (mfMonthRange.Selection.IsEmpty)
                {
                    mfTimeTable.TimetableSettings.Dates.Clear();
                    return;
                }
                this.mfTimeTable.BeginInit();
                //Clear all the dates out of the list of dates to be displayed.
                DateTime currentDate = mfMonthRange.Selection.Ranges[0];
                // Kept for cboResourceGroup_SelectedIndexChanged, which scrolls to the current
                // hour only when this date is today.
                m_dtCurrentDate = currentDate;
                mfTimeTable.TimetableSettings.Dates.Clear();
                // Adds one date per day, starting at the first range value and stopping before the
                // last is reached. Boundaries at midnight on the 3rd and midnight on the 6th add
                // the 3rd, 4th and 5th.
                while (currentDate < mfMonthRange.Selection.Ranges[mfMonthRange.Selection.Ranges.Count - 1])
                {
                    mfTimeTable.TimetableSettings.Dates.Add(currentDate);
                    currentDate += new TimeSpan(1, 0, 0, 0);
                }
                // Appointments are loaded inside the BeginInit/EndInit block, so the new dates and
                // items are applied together.
                LoadAppointmentsForSelectedContacts();
                this.mfTimeTable.EndInit();
                // Availability is recalculated after EndInit; it does nothing until a group is
                // selected.
                this.CalculateAvailableRoom();
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }
        }

        /// <summary>
        /// Reacts to the check column only. Checking a row adds its contact as a timetable column
        /// and reloads appointments; unchecking removes it, and clears the schedule once no contact
        /// is left. Afterwards the select-all box is synced, and the search control learns the new
        /// set of checked users.
        /// </summary>
        private void dgvUsers_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            if (e.ColumnIndex == chUserCheck.Index)
            {
                Cursor.Current = Cursors.WaitCursor;
                try
                {
                    if (dgvUsers.Rows.Count > 0)
                    {
                        mfTimeTable.BeginInit();
                        Contact contact = (Contact)dgvUsers.Rows[e.RowIndex].Tag;
                        if (contact != null)
                        {
                            // A null value counts as unchecked.
                            if (dgvUsers.Rows[e.RowIndex].Cells[e.ColumnIndex].Value != null && (bool)dgvUsers.Rows[e.RowIndex].Cells[e.ColumnIndex].Value == true)
                            {
                                mfTimeTable.Contacts.Add(contact);
                                LoadAppointmentsForSelectedContacts();
                            }
                            else
                            {
                                mfTimeTable.Contacts.Remove(contact);
                                if (mfTimeTable.Contacts.Count == 0)
                                {
                                    // Unchecking does not reload, so appointments of the removed
                                    // contact stay in the schedule until the next reload, unless
                                    // this was the last contact.
                                    mfTimeTable.Schedule.Items.Clear();
                                }
                            }
                        }
                        mfTimeTable.EndInit();
                        // check chkUsers only when all of the rows are checked
                        bool userChecked = true;
                        // The select-all box is checked only if every row is checked; a single
                        // null or false value leaves it clear.
                        for (int i = 0; i < dgvUsers.Rows.Count; i++)
                        {
                            if (dgvUsers.Rows[i].Cells["chUserCheck"].Value == null || (bool)dgvUsers.Rows[i].Cells["chUserCheck"].Value == false)
                            {
                                userChecked = false;
                            }
                        }
                        // The handler is detached while the box is set, so changing it does not
                        // write the same value back into every row and re-enter this handler.
                        chkUsers.CheckedChanged -= chkUsers_CheckedChanged;
                        chkUsers.Checked = userChecked;
                        chkUsers.CheckedChanged += chkUsers_CheckedChanged;
                    }
                    // Runs even when the grid is empty, sending an empty list.
                    this.advancedServiceQuoteSearchControl.UpdateShippingBranchBySelectedUsers(GetSelectedUserIds());
                }
                finally
                {
                    Cursor.Current = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// A checkbox edit stays pending until the cell is left. Committing here makes
        /// CellValueChanged fire as soon as the box is clicked.
        /// </summary>
        private void dgvUsers_CurrentCellDirtyStateChanged(object sender, EventArgs e)
        {
            if (dgvUsers.CurrentCell.ColumnIndex == chUserCheck.Index)
            {
                dgvUsers.CommitEdit(DataGridViewDataErrorContexts.Commit);
            }
        }

        private void mfTimeTable_MouseWheel(object sender, MouseEventArgs e)
        {
            // Delta is 120 per wheel notch. With 3 lines per notch, one notch down (Delta -120)
            // adds 120 × 3 / 120 = 3 to Y, and one notch up subtracts 3.
            this.mfTimeTable.ScrollPosition = new Point(mfTimeTable.ScrollPosition.X, mfTimeTable.ScrollPosition.Y + -e.Delta * SystemInformation.MouseWheelScrollLines / 120);
        }

        /// <summary>
        /// Creates a new Appointment on double-click, and shows context menu on single-click.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void mfTimeTable_DateClick(object sender, ResourceDateEventArgs e)
        {
            // A left double-click on a free cell creates an appointment lasting one group time
            // slot from the clicked time. It needs at least one timetable contact and a selected
            // group.
            if (e.Button == MouseButtons.Left && e.Clicks == 2)
            {
                if (mfTimeTable.Contacts.Count > 0)
                {
                    CreateNewAppointment(e.Date, e.Date.AddMinutes(m_oSelectedGroup.TimeSlotSize));
                }
                else
                {
                    MessageBox.Show(ResourceSchedulingResource.Strings.PleaseSelectAUserInTheListToCreateAnAppointmentFor, ResourceSchedulingResource.Strings.NewAppointment, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                // Clears the calendar's pending drag once the dialog or message has closed.
                mfTimeTable.ResetDrag();
            }
            else if (e.Button == MouseButtons.Right && e.Clicks == 1)
            {
                // allow to select new times and overwrite previous roving selection
                DateTime start = e.Date;
                DateTime end = DateTime.MinValue;
                // A right-click builds a selection of the group's minimum duration, or 30 minutes
                // without a group, so the context menu's Add command has a range to use.
                if (m_oSelectedGroup != null)
                {
                    end = e.Date.AddMinutes((double)m_oSelectedGroup.MinApptDuration);
                }
                else
                {
                    end = e.Date.AddMinutes(30);
                }
                // An existing selection is kept when the new span fits inside it. With 09:00–11:00
                // selected, a right-click at 09:30 with a 30-minute minimum gives 09:30–10:00, so
                // the larger selection stays; only the first two range values are read.
                if (mfTimeTable.Selection.Ranges != null && mfTimeTable.Selection.Ranges.Count > 0)
                {
                    DateTime lowestSelectedRangeDate = mfTimeTable.Selection.Ranges[0];
                    DateTime highestSelectedRangeDate = mfTimeTable.Selection.Ranges[1];
                    if (start.CompareTo(lowestSelectedRangeDate) < 0 || end.CompareTo(highestSelectedRangeDate) > 0)
                    {
                        mfTimeTable.Selection.Reset();
                        mfTimeTable.Selection.Set(start, end, mfTimeTable.GetContactAt(e.Bounds.X, e.Bounds.Y), null, null, null);
                        mfTimeTable.ResetDrag();
                    }
                }
                else
                {
                    mfTimeTable.Selection.Reset();
                    mfTimeTable.Selection.Set(start, end, mfTimeTable.GetContactAt(e.Bounds.X, e.Bounds.Y), null, null, null);
                    mfTimeTable.ResetDrag();
                }
                // Complete and confirm apply to items, so they are disabled when a free cell is
                // clicked.
                tsbtnCompleteAppointment.Enabled = false;
                tsmnuCompleteAppointment.Enabled = false;
                tsbtnConfirm.Enabled = false;
                tsmnuConfirm.Enabled = false;
            }
            else if (e.Button == MouseButtons.Left && e.Clicks == 1)
            {
                tsbtnCompleteAppointment.Enabled = false;
                tsmnuCompleteAppointment.Enabled = false;
                tsbtnConfirm.Enabled = false;
                tsmnuConfirm.Enabled = false;
            }
            // The contact under the click becomes the target for CreateNewAppointment; a click
            // outside any contact column leaves it null.
            m_oSelectedContact = (ContactObject)mfTimeTable.GetContactAt(e.Bounds.X, e.Bounds.Y);
            // After any cell click only Add is offered, since Edit and Cancel need an item.
            tsbtnAddAppointment.Enabled = true;
            tsmnuAddAppointment.Enabled = true;
            tsbtnEditAppointment.Enabled = false;
            tsmnuEditAppointment.Enabled = false;
            tsbtnCancelAppointment.Enabled = false;
            tsmnuCancelAppointment.Enabled = false;
        }

        /// <summary>
        /// Opens the Edit Appointment dialog on double-click and shows the context menu on single-click.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void mfTimeTable_ItemClick(object sender, ItemMouseEventArgs e)
        {
            // Every item on the timetable is treated as an AppointmentObject.
            AppointmentObject oAppt = (AppointmentObject)e.Item;
            if (e.Button == MouseButtons.Left && e.Clicks == 2)
            {
                this.EditAppointment(oAppt);
                // After the edit dialog the times are captured and written back after ResetDrag,
                // so the double-click does not leave the appointment shifted by a pending drag.
                DateTime oldStart = oAppt.StartTime;
                DateTime oldEnd = oAppt.EndTime;
                mfTimeTable.ResetDrag();
                oAppt.EndTime = oldEnd;
                oAppt.StartTime = oldStart;
            }
            else if ((e.Button == MouseButtons.Left && e.Clicks == 1) || (e.Button == MouseButtons.Right && e.Clicks == 1))
            {
                // Complete is enabled for scheduled items. A non-scheduled item disables it only
                // when it is the sole selection, so a multi-selection keeps the state an earlier
                // click set.
                if (oAppt.Status == AppointmentStatus.Scheduled)
                {
                    tsbtnCompleteAppointment.Enabled = true;
                    tsmnuCompleteAppointment.Enabled = true;
                }
                else if(mfTimeTable.ItemSelection.Count == 1)
                {
                    tsbtnCompleteAppointment.Enabled = false;
                    tsmnuCompleteAppointment.Enabled = false;
                }
                // Confirm needs a linked quote with a non-empty QuoteID and no confirmer yet.
                if (oAppt.Service != null && oAppt.Service.Quote != null && oAppt.Service.Quote.QuoteID != System.Guid.Empty && oAppt.ConfirmedByUserID == System.Guid.Empty)
                {
                    tsbtnConfirm.Enabled = true;
                    tsmnuConfirm.Enabled = true;
                }
                else
                {
                    tsbtnConfirm.Enabled = false;
                    tsmnuConfirm.Enabled = false;
                }
                // Clears any time-range selection, so Add cannot act on a stale range.
                mfTimeTable.Selection.Reset();
                // A right-click makes the clicked item the only selected item, so the context menu
                // acts on it.
                if (e.Button == MouseButtons.Right)
                {
                    mfTimeTable.ItemSelection.Clear();
                    mfTimeTable.ItemSelection.Add(e.Item);
                    mfTimeTable.ResetDrag();
                }
            }
            tsbtnAddAppointment.Enabled = false;
            tsmnuAddAppointment.Enabled = false;
            tsbtnEditAppointment.Enabled = true;
            tsmnuEditAppointment.Enabled = true;
            // Cancel follows the permission flag. For an already cancelled item, complete and
            // confirm are turned off instead, and the cancel state is left as earlier clicks set
            // it.
            if (((AppointmentObject)e.Item).Status != AppointmentStatus.Cancelled)
            {
                tsbtnCancelAppointment.Enabled = m_CanCancelAppointment;
                tsmnuCancelAppointment.Enabled = m_CanCancelAppointment;
            }
            else
            {
                tsbtnCompleteAppointment.Enabled = false;
                tsmnuCompleteAppointment.Enabled = false;
                tsbtnConfirm.Enabled = false;
                tsmnuConfirm.Enabled = false;
            }
            // Highlights the appointment's quote in the search panel.
            if (oAppt.Service != null && oAppt.Service.Quote != null)
            {
                advancedServiceQuoteSearchControl.SelectServiceLine(oAppt.Service.Quote.QuoteID);
            }
        }

        /// <summary>
        /// Verifies if an appointment was "back-dated" and re-sets its start/end dates.
        /// Also sends validation that this appointment is a valid block in time and doesn't occur during unavailble times, etc.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void mfTimeTable_ItemModified(object sender, ItemModifiedEventArgs e)
        {
            // Validates a drag or resize. Without back-date permission, items that originally
            // started before now snap back; then group and user constraints are checked, with
            // failures reverting and warnings asking the user. Accepted changes are saved, the
            // matching search is refreshed, and contacts are emailed.
            AppointmentObject oAppt = (AppointmentObject)e.Item;
            string strConstraintMessage = "";
            if (!m_CanBackDateAppointment)
            {
                if (e.OldStartTime.CompareTo(DateTime.Now) < 0)
                {
                    MessageBox.Show(ResourceSchedulingResource.Strings.ThisAppointmentOccursInThePastAndCanNotBeChanged, ResourceSchedulingResource.Strings.Appointment, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    oAppt.StartTime = e.OldStartTime;
                    oAppt.EndTime = e.OldEndTime;
                    return;
                }
            }
            // Service limits are passed to the group check, with 0 in place of each when there is
            // no service.
            int MinSkill = oAppt.Service?.MaxSkill ?? 0;
            int MaxSkill = oAppt.Service?.MaxCrew ?? 0;
            ConstraintCheck oGroupConstraintResult = m_oSelectedGroup.CheckConstraints(oAppt.StartTime, oAppt.EndTime, MinSkill, MaxSkill, m_CanBackDateAppointment, m_bAllowApptToExceedMaxTime, ref strConstraintMessage);
            // Both checks share the message variable, which is shown only after both have run.
            ConstraintCheck oUsersConstraintResult = AppointmentHelper.CheckConstraints(oAppt, ref strConstraintMessage);
            if (oGroupConstraintResult == ConstraintCheck.Failed || oUsersConstraintResult == ConstraintCheck.Failed)
            {
                if(!string.IsNullOrEmpty(strConstraintMessage))
                    MessageBox.Show(strConstraintMessage, ResourceSchedulingResource.Strings.Appointment, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                oAppt.StartTime = e.OldStartTime;
                oAppt.EndTime = e.OldEndTime;
            }
            else 
            {
                if (oGroupConstraintResult == ConstraintCheck.Warning || oUsersConstraintResult == ConstraintCheck.Warning)
                {
                    if (MessageBox.Show(strConstraintMessage + Environment.NewLine + ResourceSchedulingResource.Strings.ContinueAnyway, ResourceSchedulingResource.Strings.Appointment, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) == DialogResult.No)
                    {
                        // Declining the warning reverts to the old times and skips saving.
                        oAppt.StartTime = e.OldStartTime;
                        oAppt.EndTime = e.OldEndTime;
                        return;
                    }
                }
                oAppt.Id = m_oDataAccess.SaveAppointment(oAppt, (int)m_oAppObject.User.UserContext);
                if(oAppt.QuoteWFTaskID == -1)  // Only need to update the qte search control with non workflow item type
                    advancedServiceQuoteSearchControl.RefreshSearch();
                else
                    this.scheduledQuoteTaskSearchControl.FlagResultsAsDirty();
                SendUpdateToContacts(oAppt);
            }
            // Service-linked items are highlighted in the search panel whether the change was
            // accepted or reverted. This requires Service.Quote to be set.
            if (oAppt.Service != null)
            {
                advancedServiceQuoteSearchControl.SelectServiceLine(oAppt.Service.Quote.QuoteID);
            }
        }

        /// <summary>
        /// Engages custom drawing of the dragged appointment.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void mfTimeTable_DragOver(object sender, DragEventArgs e)
        {
            // Only grid rows and service items are accepted. The date and contact under the
            // pointer are stored so mfTimeTable_Draw can preview the drop slot.
            if (e.Data.GetDataPresent(typeof(DataGridViewRow)) || e.Data.GetDataPresent(typeof(ServiceInformation)))
            {
                Point clientPoint = mfTimeTable.PointToClient(new Point(e.X, e.Y));
                m_dtDragDate = mfTimeTable.GetDateAt(clientPoint);
                m_oDragContact = (ContactObject)mfTimeTable.GetContactAt(clientPoint);
                // A MinValue date is treated as not being over a cell, which refuses the drop.
                if (m_dtDragDate != DateTime.MinValue)
                {
                    e.Effect = DragDropEffects.Move;
                    // Invalidate repaints, so the highlighted cell follows the pointer.
                    mfTimeTable.Invalidate();
                    return;
                }
                e.Effect = DragDropEffects.None;
            }
            else
            {
                e.Effect = DragDropEffects.None;
            }
        }

        /// <summary>
        /// Adding a single AppointmentObject to the schedule.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void mfTimeTable_DragDrop(object sender, DragEventArgs e)
        {
            // Only ServiceInformation drops create appointments; any other data goes straight to
            // the reset at the end.
            Cursor.Current = Cursors.WaitCursor;
            if (e.Data.GetDataPresent(typeof(ServiceInformation)))
            {
                ServiceInformation oService = (ServiceInformation)e.Data.GetData(typeof(ServiceInformation));
                // When this check is on, a service with completed time needs both the
                // create-after-completion permission and a Yes answer; otherwise the drop is
                // abandoned.
                if(this.m_oConfig.CheckForCompletedAppointmentsDuringCreation)
                {
                    if (oService.CompletedTime > 0)
                    {
                        // Defaults to No, so users without the permission reach the abandon path
                        // after the error message.
                        DialogResult dr = DialogResult.No;
                        if (m_CanCreateNewAppointmentsAfterCompletion)
                        {
                            dr = MessageBox.Show(ResourceSchedulingResource.Strings.ThereIsAtLeastOneCompletedAppointmentForQuote + oService.Quote.QuoteNumber + ResourceSchedulingResource.Strings.AreYouSureYouWantToCreateANewAppointment, ResourceSchedulingResource.Strings.Appointment, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                        }
                        else
                        {
                            MessageBox.Show(ResourceSchedulingResource.Strings.YouDoNotHavePermissionToCreateAnAppointmentForQuote + oService.Quote.QuoteNumber + ResourceSchedulingResource.Strings.AsItAlreadyHasAtLeastOneCompletedAppointment, "Appointment", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                        if (dr == DialogResult.No)
                        {
                            m_dtDragDate = DateTime.MinValue;
                            mfTimeTable.Invalidate();
                            return;
                        }
                    }
                }
                AppointmentObject oAppt = new AppointmentObject();
                oAppt.HeaderText = oService.GetShortDescription();
                oAppt.DescriptionText = oService.GetLongDescription(m_oConfig.QuoteNoteConfigs, m_oConfig.QuoteNoteFieldsForAppointments, m_oConfig.LineNoteFieldsForAppointments);
                oAppt.Type = oService.ServiceType.Value;
                // Id starts as "0" and is replaced by the value SaveAppointment returns.
                oAppt.Id = "0";
                oAppt.Service = oService;
                oAppt.QuoteWFTaskID = oService.QuoteWFTaskID;
                oAppt.CreationDate = DateTime.Now;
                oAppt.CreatedByUserID = m_oAppObject.User.UserID;
                if (!tsbtnOverlay.Checked)
                {
                    // mark a single user
                    oAppt.Contacts.Add(m_oDragContact);
                }
                else
                {
                    // mark every user checked in the grid
                    for(int i = 0; i < dgvUsers.Rows.Count; i++)
                    {
                        if(dgvUsers.Rows[i].Cells["chUserCheck"].Value != null && (bool)dgvUsers.Rows[i].Cells["chUserCheck"].Value == true)
                        {
                            oAppt.Contacts.Add((Contact)dgvUsers.Rows[i].Tag);
                        }
                    }
                }
                // Start is the cell time under the pointer at the last DragOver.
                oAppt.StartTime = m_dtDragDate; 
                // Duration in minutes. With touch times shown and completed touch times ignored,
                // TouchTime 240 and CompletedTouchTime 60 give 180; with them counted, 240 minus
                // ScheduledTime 90 minus CompletedTime 30 gives 120. Without touch times it stays
                // 0.
                int iApptDurationInMinutes = 0;
                if (m_oConfig.ShowTouchTimes)
                {
                    // if appointment length ignores completed touch times, then the total appointment duration is the total touch time minus the completed touch time
                    // otherwise, it's the total touch time minus the total scheduled time minus the total completed time
                    if (m_oConfig.AppointmentLengthIgnoresCompletedTouchTimes)
                    {
                        iApptDurationInMinutes = oService.TouchTime - oService.CompletedTouchTime;
                    }
                    else
                    {
                        iApptDurationInMinutes = oService.TouchTime - oService.ScheduledTime - oService.CompletedTime;
                    }
                }
                // Clamped into the group's range: 180 with a maximum of 120 becomes 120, and 0
                // with a minimum of 30 becomes 30.
                if (iApptDurationInMinutes > m_oSelectedGroup.MaxApptDuration)
                {
                    iApptDurationInMinutes = m_oSelectedGroup.MaxApptDuration;
                }
                else if (iApptDurationInMinutes < m_oSelectedGroup.MinApptDuration)
                {
                    iApptDurationInMinutes = m_oSelectedGroup.MinApptDuration;
                }
                // Minutes are turned into ticks, so 120 minutes puts the end two hours after the
                // start.
                oAppt.EndTime = m_dtDragDate + new TimeSpan(iApptDurationInMinutes * TimeSpan.TicksPerMinute);
                string strConstraintMessage = string.Empty;
                // Unlike selection-created appointments, the group check here uses the service's
                // skill and crew limits.
                ConstraintCheck oGroupConstraintResult = m_oSelectedGroup.CheckConstraints(oAppt.StartTime, oAppt.EndTime, oService.MaxSkill, oService.MaxCrew, m_CanBackDateAppointment, m_bAllowApptToExceedMaxTime, ref strConstraintMessage);
                ConstraintCheck oUsersConstraintResult = AppointmentHelper.CheckConstraints(oAppt, ref strConstraintMessage);
                if (oGroupConstraintResult == ConstraintCheck.Failed || oUsersConstraintResult == ConstraintCheck.Failed)
                {
                    if(!string.IsNullOrEmpty(strConstraintMessage))
                        MessageBox.Show(strConstraintMessage, ResourceSchedulingResource.Strings.Appointment, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    m_dtDragDate = DateTime.MinValue;
                    mfTimeTable.Invalidate();
                    return;
                }
                else if (oGroupConstraintResult == ConstraintCheck.Warning || oUsersConstraintResult == ConstraintCheck.Warning)
                {
                    if (MessageBox.Show(strConstraintMessage + ResourceSchedulingResource.Strings.ContinueAnyway, ResourceSchedulingResource.Strings.AppointmentWarning, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.No)
                    {
                        m_dtDragDate = DateTime.MinValue;
                        mfTimeTable.Invalidate();
                        return;
                    }
                }
                // Saved before the retention rows are updated, because those rows need the new
                // appointment's Id.
                oAppt.Id = m_oDataAccess.SaveAppointment(oAppt, (int)m_oAppObject.User.UserContext);
                if (m_oConfig.RetentionEnabled)
                {
                    // Held items for the quote that have no appointment yet (DBNull or 0) get the
                    // new Id; rows already tied to an appointment are left alone. The whole table
                    // is written back afterwards.
                    DataTable dtSched = m_oDataAccess.GetSchedulableHeldItemsForQuote(oService.Quote.QuoteID);
                    foreach (DataRow dr in dtSched.Rows)
                    {
                        if (dr["AppointmentID"] == DBNull.Value || Convert.ToInt32(dr["AppointmentID"]) == 0)
                        {
                            dr["AppointmentID"] = oAppt.Id;
                            dr["Status"] = 1; //OPEN
                        }
                    }
                    m_oDataAccess.UpdateSchedulableHeldItemsForQuote(dtSched);
                }
                SendUpdateToContacts(oAppt);
                // Reloading replaces the schedule with stored data, which brings in the new
                // appointment.
                this.LoadAppointmentsForSelectedContacts();
                if (oAppt.QuoteWFTaskID == -1) // Only call if a none workflow appointment is made.
                    this.advancedServiceQuoteSearchControl.RefreshSearch();
                else
                    this.scheduledQuoteTaskSearchControl.FlagResultsAsDirty();
            }
            // Clears the drop preview for every drop that reaches the end.
            m_dtDragDate = DateTime.MinValue;
            mfTimeTable.Invalidate();
            Cursor.Current = Cursors.Default;
        }

        /// <summary>
        /// Resets custom drawing when leaving.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void mfTimeTable_DragLeave(object sender, EventArgs e)
        {
            // Clearing the drag date removes the highlighted cell once the pointer leaves.
            m_dtDragDate = DateTime.MinValue;
            mfTimeTable.Invalidate();
        }

        /// <summary>
        /// Custom-drawing the dragged appointment item.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void mfTimeTable_Draw(object sender, CustomDrawArgs e)
        {
            // Custom-draws timetable cells: first a highlighted slot for the pending drop, then
            // shading for unavailable days when the cell lies within operating hours.
            if (e.Element == CustomDrawElements.TimetableCell)
            {
                if (m_dtDragDate != DateTime.MinValue)
                {
                    // Cell times come from the day plus the cell's start and end offsets. Width
                    // and height are reduced by one so the outline stays inside the cell.
                    DateTime start = e.Date + e.StartTime;
                    DateTime end = e.Date + e.EndTime;
                    Rectangle bounds = e.Bounds;
                    bounds.Width -= 1;
                    bounds.Height -= 1;
                    // The cell whose [start, end) span contains the drag time is highlighted. With
                    // overlay off only the dragged-over contact's column is drawn; with overlay
                    // on, every cell at that time is drawn.
                    if (start <= m_dtDragDate && m_dtDragDate < end) // on proper index
                    {
                        if ((!tsbtnOverlay.Checked && e.Resource != null && m_oDragContact != null && e.Resource.Id == m_oDragContact.Id) || tsbtnOverlay.Checked)
                        {
                            e.Graphics.FillRectangle(Brushes.LightSteelBlue, bounds);
                            bounds.Y += 1;
                            bounds.Height -= 1;
                            e.Graphics.DrawLines(
                                Pens.SteelBlue,
                                new Point[] { new Point(bounds.Left, bounds.Bottom), new Point(bounds.Left, bounds.Top), new Point(bounds.Right, bounds.Top), new Point(bounds.Right, bounds.Bottom), new Point(bounds.Left, bounds.Bottom) });
                            // The label shows the slot start in 12-hour form, such as 02:30 PM.
                            string custom = start.ToString("hh:mm tt");
                            e.Graphics.DrawString(custom, this.Font, Brushes.Black, bounds.Left + 2, bounds.Top + 2);
                        }
                    }
                }
                if (mfTimeTable.GroupType == GroupType.GroupByContacts && e.Resource != null)
                {
                    Rectangle bounds = e.Bounds;
                    bounds.Width -= 1;
                    bounds.Height -= 1;
                    ContactObject contact = (ContactObject)e.Resource;
                    if (m_oSelectedGroup != null && contact != null)
                    {
                        // A day is unavailable when either the contact or the group lists it.
                        if (contact.UnavailableDates.Contains(e.Date) || m_oSelectedGroup.UnavailableDates.Contains(e.Date))
                        {
                            //Only draw unavailable when it displays within the operation hours.
                            if (e.StartTime >= m_oSelectedGroup.OperationHoursStart.TimeOfDay && e.EndTime <= m_oSelectedGroup.OperationHoursEnd.TimeOfDay)
                            {
                                e.Graphics.FillRectangle(Brushes.CornflowerBlue, bounds);
                                bounds.Y += 1;
                                bounds.Height -= 1;
                                e.Graphics.DrawLines(
                                    Pens.DarkSlateBlue,
                                    new Point[] { new Point(bounds.Left, bounds.Bottom), new Point(bounds.Left, bounds.Top), new Point(bounds.Right, bounds.Top), new Point(bounds.Right, bounds.Bottom), new Point(bounds.Left, bounds.Bottom) });
                            }
                        }
                    }
                }
                // In overlay mode only the group's unavailable days are shaded, since no
                // per-contact check is made there.
                if (mfTimeTable.GroupType == GroupType.FilterByContacts)
                {
                    Rectangle bounds = e.Bounds;
                    bounds.Width -= 1;
                    bounds.Height -= 1;
                    if (m_oSelectedGroup != null && m_oSelectedGroup.UnavailableDates.Contains(e.Date))
                    {
                        //Only draw unavailable when it displays within the operation hours.
                        if (e.StartTime >= m_oSelectedGroup.OperationHoursStart.TimeOfDay && e.EndTime <= m_oSelectedGroup.OperationHoursEnd.TimeOfDay)
                        {
                            e.Graphics.FillRectangle(Brushes.CornflowerBlue, bounds);
                            bounds.Y += 1;
                            bounds.Height -= 1;
                            e.Graphics.DrawLines(
                                Pens.DarkSlateBlue,
                                new Point[] { new Point(bounds.Left, bounds.Bottom), new Point(bounds.Left, bounds.Top), new Point(bounds.Right, bounds.Top), new Point(bounds.Right, bounds.Bottom), new Point(bounds.Left, bounds.Bottom) });
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Sets the dragging style to Move when the item is dragged into the control defined in mfTimeTable_DragOver.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void mfTimeTable_DragEnter(object sender, DragEventArgs e)
        {
            // Move is allowed on entry; DragOver then narrows the effect by data type and cell.
            e.Effect = DragDropEffects.Move;
            mfTimeTable.Focus(); // Apparently the focus is not automatically set on drag over, so we establish it manually. 
        }

        /// <summary>
        /// Loads the users (calendars) of the selected resource group and
        /// applies the group's working hours and time slot size to the timetable.
        /// </summary>
        private void cboResourceGroup_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Load the users.
            LoadUsers();
            // Set the selected group.
            m_oSelectedGroup = m_alResourceGroups[cboResourceGroup.SelectedIndex];

            // By this point LoadUsers has filled the grid for the new group, and m_oSelectedGroup
            // points at it. The work hours, slot size and scroll position below all come from that
            // group.
            mfTimeTable.BeginInit();
            // Set the new work time start/end.
            this.mfTimeTable.TimetableSettings.WorkTimeStartHour = m_oSelectedGroup.OperationHoursStart.Hour;
            // Only whole hours are used, so operations from 07:30 to 17:45 show working time from
            // hour 7 to hour 17.
            this.mfTimeTable.TimetableSettings.WorkTimeEndHour = m_oSelectedGroup.OperationHoursEnd.Hour;
            // Set the time slot size.
            this.mfTimeTable.TimetableSettings.CellTime = new TimeSpan(0, m_oSelectedGroup.TimeSlotSize, 0);
            // Set the scroll position.
            long vscrollLongDateTimeTicks = 0;
            // If today is shown and the current time is within operating hours, the view scrolls
            // to the current hour; otherwise it scrolls to the start of working hours. The
            // timetable's StartTime is in minutes and is subtracted so the offset counts from the
            // first displayed row.
            if (m_oSelectedGroup.OperationHoursStart.TimeOfDay.CompareTo(System.DateTime.Now.TimeOfDay) <= 0 &&
                m_oSelectedGroup.OperationHoursEnd.TimeOfDay.CompareTo(System.DateTime.Now.TimeOfDay) >= 0 &&
                m_dtCurrentDate.CompareTo(DateTime.Today) == 0)
            {
                vscrollLongDateTimeTicks = TimeSpan.FromHours(System.DateTime.Now.Hour).Ticks 
                                             - TimeSpan.FromMinutes(this.mfTimeTable.TimetableSettings.StartTime).Ticks;
            }
            else
            {
                vscrollLongDateTimeTicks = TimeSpan.FromHours(this.mfTimeTable.TimetableSettings.WorkTimeStartHour).Ticks
                                             - TimeSpan.FromMinutes(this.mfTimeTable.TimetableSettings.StartTime).Ticks;
            }
            // The offset in ticks divided by the slot ticks gives the row index. At 14:20 with
            // StartTime 0 and 30-minute slots, 14 hours / 30 minutes = row 28.
            var cellTimeTicks = this.mfTimeTable.TimetableSettings.CellTime.Ticks;
            int vScrollPosition = (int)(vscrollLongDateTimeTicks / cellTimeTicks);
            mfTimeTable.EndInit();
            // Set after EndInit, so the new cell size is already in effect.
            mfTimeTable.VScrollPos = vScrollPosition;
            if (!mfMonthRange.Selection.IsEmpty)
                this.CalculateAvailableRoom();
            // A quote selected for the previous group is cleared from the search panel.
            advancedServiceQuoteSearchControl.ClearSelectedServiceQuote();
        }

        /// <summary>
        /// Creates an appointment spanning the timetable's selected range, from its first value to
        /// its last. Without a selection nothing happens.
        /// </summary>
        private void tsmnuAddAppointment_Click(object sender, EventArgs e)
        {
            if (mfTimeTable.Selection != null && mfTimeTable.Selection.Ranges != null && mfTimeTable.Selection.Ranges.Count > 0)
            {
                if (mfTimeTable.Contacts.Count > 0)
                {
                    DateTime start = mfTimeTable.Selection.Ranges[0];
                    DateTime end = mfTimeTable.Selection.Ranges[mfTimeTable.Selection.Ranges.Count - 1];
                    CreateNewAppointment(start, end);
                }
                else
                    MessageBox.Show(ResourceSchedulingResource.Strings.PleaseSelectAUserInTheListToCreateAnAppointmentFor, ResourceSchedulingResource.Strings.NewAppointment, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Edits only the first selected item.
        /// </summary>
        private void tsmnuEditAppointment_Click(object sender, EventArgs e)
        {
            if (mfTimeTable.ItemSelection != null && mfTimeTable.ItemSelection.Count > 0)
            {
                AppointmentObject oAppt = (AppointmentObject)mfTimeTable.ItemSelection.Items[0];
                this.EditAppointment(oAppt);
            }
        }

        /// <summary>
        /// Uses the same path as the toolbar's Cancel button.
        /// </summary>
        private void tsmnuCancelAppointment_Click(object sender, EventArgs e)
        {
            CancelAppointment();
        }

        /// <summary>
        /// Keeps the menu and toolbar toggles in step. Overlay switches grouping to
        /// FilterByContacts, which the drop handler treats as booking every checked user and the
        /// draw handler as highlighting every column.
        /// </summary>
        private void tsmnuOverlay_Click(object sender, EventArgs e)
        {
            tsbtnOverlay.Checked = tsmnuOverlay.Checked;
            if (tsmnuOverlay.Checked)
                mfTimeTable.GroupType = GroupType.FilterByContacts;
            else
                mfTimeTable.GroupType = GroupType.GroupByContacts;
        }

        /// <summary>
        /// Same behaviour as the menu's Add command.
        /// </summary>
        private void tsbtnAddAppointment_Click(object sender, EventArgs e)
        {
            if (mfTimeTable.Selection != null && mfTimeTable.Selection.Ranges != null && mfTimeTable.Selection.Ranges.Count > 0)
            {
                if (mfTimeTable.Contacts.Count > 0)
                {
                    DateTime start = mfTimeTable.Selection.Ranges[0];
                    DateTime end = mfTimeTable.Selection.Ranges[mfTimeTable.Selection.Ranges.Count - 1];
                    CreateNewAppointment(start, end);
                }
                else
                    MessageBox.Show(ResourceSchedulingResource.Strings.PleaseSelectAUserInTheListToCreateAnAppointmentFor, ResourceSchedulingResource.Strings.NewAppointment, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        private void tsbtnEditAppointment_Click(object sender, EventArgs e)
        {
            if (mfTimeTable.ItemSelection != null && mfTimeTable.ItemSelection.Count > 0)
            {
                AppointmentObject oAppt = (AppointmentObject)mfTimeTable.ItemSelection.Items[0];
                this.EditAppointment(oAppt);
            }
        }

        private void tsbtnCancelAppointment_Click(object sender, EventArgs e)
        {
            CancelAppointment();
        }

        private void tsbtnPrint_Click(object sender, EventArgs e)
        {
            this.PrintCalendar();
        }

        private void tsbtnPreview_Click(object sender, EventArgs e)
        {
            this.PrintPreview();
        }

        private void tsbtnReport_Click(object sender, EventArgs e)
        {
            this.PreviewReport();
        }

        private void tsmnuPrint_Click(object sender, EventArgs e)
        {
            this.PrintCalendar();
        }

        private void tsmnuPreview_Click(object sender, EventArgs e)
        {
            this.PrintPreview();
        }

        private void tsmnuReport_Click(object sender, EventArgs e)
        {
            this.PreviewReport();
        }

        /// <summary>
        /// Mirror of tsmnuOverlay_Click for the toolbar button.
        /// </summary>
        private void tsbtnOverlay_Click(object sender, EventArgs e)
        {
            tsmnuOverlay.Checked = tsbtnOverlay.Checked;
            if (tsbtnOverlay.Checked)
                mfTimeTable.GroupType = GroupType.FilterByContacts;
            else
                mfTimeTable.GroupType = GroupType.GroupByContacts;
        }

        /// <summary>
        /// Below a scaled 250-pixel split (250 at 96 DPI, 312 at 120 DPI after Convert.ToInt32
        /// rounds 312.5 to even) the month calendar shows one month instead of two.
        /// </summary>
        private void splitCalendar_SplitterMoved(object sender, SplitterEventArgs e)
        {
            using (Graphics gfx = this.CreateGraphics())
            {
                if (e.SplitY < Convert.ToInt32(250f * gfx.DpiY / 96))
                {
                    mfMonthRange.MonthRangeSettings.NumberOfMonths = 1;
                    mfMonthRange.MonthRangeSettings.VisibleRows = 1;
                }
                else
                {
                    mfMonthRange.MonthRangeSettings.NumberOfMonths = 2;
                    mfMonthRange.MonthRangeSettings.VisibleRows = 2;
                }
            }
        }

        /// <summary>
        /// Toolbar and menu Complete share CompleteAppointment.
        /// </summary>
        private void tsbtnCompleteAppointment_Click(object sender, EventArgs e)
        {
            CompleteAppointment();
        }

        private void tsmnuCompleteAppointment_Click(object sender, EventArgs e)
        {
            CompleteAppointment();
        }

        /// <summary>
        /// Shows a tooltip with schedule information about the hovered date.
        /// </summary>
        private void mfMonthRange_TooltipDisplaying(object sender, TooltipEventArgs e)
        {
            // Without a group only the date is shown. Otherwise the first result row supplies the
            // fill percentage, the hour totals and the user count.
            if (m_oSelectedGroup != null)
            {
                DataTable dtResults = m_oDataAccess.GetScheduleInfoForGroupByDate(e.Time, m_oSelectedGroup.ResourceGroupID);
                if (dtResults != null && dtResults.Rows != null && dtResults.Rows.Count > 0)
                    e.Tooltip = e.Time.ToShortDateString() + "\r\nPercent filled: " + dtResults.Rows[0]["Percentage"].ToString() + "\r\nTotal hours available: " + dtResults.Rows[0]["TotalAvailableHours"].ToString() +
                        "\r\nTotal scheduled hours: " + dtResults.Rows[0]["TotalScheduledHours"].ToString() + "\r\nTotal free hours: " + dtResults.Rows[0]["TotalFreeHours"].ToString() + "\r\nNumber of users in group: " + dtResults.Rows[0]["NumberOfUsers"].ToString();
                else
                    e.Tooltip = e.Time.ToShortDateString();
            }
            else
                e.Tooltip = e.Time.ToShortDateString();
        }

        /// <summary>
        /// In overlay mode the booked users' names are appended to the tooltip. For cancelled
        /// items, who cancelled, when, the reason and the notes are appended.
        /// </summary>
        private void mfTimeTable_ItemTooltipDisplaying(object sender, ItemTooltipEventArgs e)
        {
            if(e.Item is AppointmentObject)
            {
                AppointmentObject appt = (AppointmentObject)e.Item;
                if (tsbtnOverlay.Checked)
                {
                    e.Tooltip += "\r\nUsers: ";
                    foreach (ContactObject contact in appt.Contacts)
                    {
                        e.Tooltip += "\r\n" + contact.Name;
                    }
                }
                if (appt.Status == AppointmentStatus.Cancelled && appt.CancellationInformation != null)
                {
                    e.Tooltip += Environment.NewLine + "--------------------------";
                    e.Tooltip += Environment.NewLine + "Cancelled by " + appt.CancellationInformation.UserName + " on " + appt.CancellationInformation.Date.ToShortDateString();
                    e.Tooltip += Environment.NewLine + appt.CancellationInformation.Reason + "\r\n" + appt.CancellationInformation.Notes;
                }
            }
        }

        /// <summary>
        /// Confirm is always set to false, so the calendar never deletes the item itself. With
        /// permission, an active appointment is cancelled through the dialog and the timetable is
        /// reloaded instead.
        /// </summary>
        private void mfTimeTable_ItemDeleting(object sender, ItemConfirmEventArgs e)
        {
            e.Confirm = false;
            if (m_CanCancelAppointment)
            {
                AppointmentObject oAppt = (AppointmentObject)e.Item;
                if (oAppt.Status != AppointmentStatus.Cancelled && oAppt.Status != AppointmentStatus.Completed)
                {
                    AppointmentCancellationForm oForm = new AppointmentCancellationForm();
                    oForm.Initialize(oAppt, m_oAppObject.User, m_oDataAccess);
                    oForm.ShowDialog();
                    if (oAppt.Service != null)
                    {
                        this.advancedServiceQuoteSearchControl.RefreshSearch();
                    }
                    LoadAppointmentsForSelectedContacts();
                }
                // The search refresh runs for any item the user may cancel, including items that
                // were already cancelled or completed.
                if (oAppt.QuoteWFTaskID == -1)
                    this.advancedServiceQuoteSearchControl.RefreshSearch();
                else
                    this.scheduledQuoteTaskSearchControl.FlagResultsAsDirty();
            }
            else
            {
                MessageBox.Show(ResourceSchedulingResource.Strings.YouDoNotHaveSecurityToCancelAppointments, ResourceSchedulingResource.Strings.CannotCancelAppointment, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Keeps the toolbar and menu toggles in step before reapplying visibility.
        /// </summary>
        private void tsbtnShowCancelled_Click(object sender, EventArgs e)
        {
            tsmnuShowCancelled.Checked = tsbtnShowCancelled.Checked;
            this.SetCancelledAppointmentsVisibility();
        }

        private void tsmnuShowCancelled_Click(object sender, EventArgs e)
        {
            tsbtnShowCancelled.Checked = tsmnuShowCancelled.Checked;
            this.SetCancelledAppointmentsVisibility();
        }

        private void tsbtnConfirm_Click(object sender, EventArgs e)
        {
            this.ConfirmAppointments();
        }

        private void tsmnuConfirm_Click(object sender, EventArgs e)
        {
            this.ConfirmAppointments();
        }

        private void tsmnuServiceDetails_Click(object sender, EventArgs e)
        {
            ShowServiceDetails();
        }

        /// <summary>
        /// Drops the search panel's selected quote when the tab changes.
        /// </summary>
        private void tabControl1_SelectedIndexChanged(object sender, EventArgs e)
        {
            advancedServiceQuoteSearchControl.ClearSelectedServiceQuote();
        }

        /// <summary>
        /// Writes the box's state into every row's check cell. Each write raises
        /// dgvUsers_CellValueChanged, so each contact is added or removed, and appointments reload
        /// once per newly checked row.
        /// </summary>
        private void chkUsers_CheckedChanged(object sender, EventArgs e)
        {
            if (dgvUsers.Rows != null && dgvUsers.Rows.Count > 0)
            {
                bool iCheckValue = chkUsers.Checked;
                foreach (DataGridViewRow dgvRow in dgvUsers.Rows)
                {
                    dgvRow.Cells[chUserCheck.Name].Value = iCheckValue;
                }
            }
        }
        #endregion
    }
}
