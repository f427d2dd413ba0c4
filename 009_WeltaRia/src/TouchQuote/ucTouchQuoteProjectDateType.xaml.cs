/*
 * Shows one date group of the project list as a header above a panel of appointment buttons kept
 * in comparer order. Initialize must run first: it stores the styles, template, comparer and
 * handlers that AddAppointment gives to each new button, and it sets the header text from
 * DateType. Adding a button shows the group; removing one re-checks whether any visible button
 * remains. Each button's open and delete events are passed on to the stored handlers with that
 * button's project.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Windows;
using System.Windows.Controls;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.CenterpointResources;

namespace WeltaRia.TouchQuote
{
    /// <summary>
    /// Interaction logic for ucTouchQuoteProjectDateType.xaml
    /// </summary>
    public partial class ucTouchQuoteProjectDateType : UserControl
    {
        /// <summary>
        /// Kept in Tag (the markup sets it by name); Initialize reads it to pick the header.
        /// </summary>
        internal ProjectListDateType DateType { get { return (ProjectListDateType)Tag; } set { Tag = value; } }

        #region References

        /// <summary>
        /// Filled by Initialize and then used by AddAppointment and the event handlers, which is
        /// why Initialize has to come first.
        /// </summary>
        internal ResourceDictionary Styles;
        internal Stopwatch m_oApplicationStopwatch;
        internal ControlTemplate AppointmentButtonTemplate;
        internal AppointmentComparer DateControlComparer;
        internal OpenProjectHandler OpenProjectHandler;
        internal DeleteProjectHandler DeleteProjectHandler;
        internal AppointmentButtonManipulationInformation m_oManipulationInfo;

        #endregion

        #region Initialization

        #region Constructor

        public ucTouchQuoteProjectDateType()
        {
            InitializeComponent();
        }

        #endregion

        #region Initialize

        /// <summary>
        /// The parameters share the fields' names, hence the this. prefixes; the unqualified Styles
        /// below is the parameter, which holds the same object.
        /// </summary>
        internal void Initialize(ResourceDictionary Styles, ControlTemplate AppointmentButtonTemplate, OpenProjectHandler OpenProjectHandler, DeleteProjectHandler DeleteProjectHandler, AppointmentComparer DateControlComparer, Stopwatch ApplicationStopwatch, AppointmentButtonManipulationInformation ManipulationInfo)
        {
            this.DateControlComparer = DateControlComparer;
            this.Styles = Styles;
            this.AppointmentButtonTemplate = AppointmentButtonTemplate;
            this.OpenProjectHandler = OpenProjectHandler;
            this.DeleteProjectHandler = DeleteProjectHandler;
            this.m_oApplicationStopwatch = ApplicationStopwatch;
            this.m_oManipulationInfo = ManipulationInfo;

            Style = UIHelper.GetStyle(StyleTarget.Container, "ProjectListDate", Styles);

            brdDateHeader.Style = UIHelper.GetStyle(StyleTarget.Border, "ProjectListDateHeader", Styles);
            tbDateHeader.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "ProjectListDateHeader", Styles);

            string strText = string.Empty;
            DateTime dtApplied = DateTime.MinValue;
            // Only Today and Tomorrow get a date (the reference date, or that date plus one day);
            // every other value leaves MinValue, meaning no date.
            switch (this.DateType)
            {
                case ProjectListDateType.Today:
                    strText = Strings.ProjectListDateToday;
                    dtApplied = DateControlComparer.ReferenceDate;
                    break;
                case ProjectListDateType.Tomorrow:
                    strText = Strings.ProjectListDateTomorrow;
                    dtApplied = DateControlComparer.ReferenceDate.AddDays(1);
                    break;
                case ProjectListDateType.Upcoming:
                    strText = Strings.ProjectListDateUpcoming;
                    break;
                case ProjectListDateType.Previous:
                    strText = Strings.ProjectListDatePast;
                    break;
                default:
                    break;
            }
            // With a date, the header string is a format whose first argument is the short date in
            // the current culture; otherwise it is shown as it is, and an unknown DateType leaves
            // the header empty.
            if (dtApplied != DateTime.MinValue)
            {
                strText = string.Format(strText, dtApplied.ToShortDateString());
            }

            tbDateHeader.Text = strText;
        }

        #endregion

        #endregion

        #region Setting

        internal void AddAppointment(WBCProjectForTQForWindows Project, bool ForAppointment, bool IsFirstProjectHelper)
        {
            bool AddNew = true;
            AppointmentButton oNew = new AppointmentButton(Project, ForAppointment, Styles, AppointmentButtonTemplate, this.m_oApplicationStopwatch, this.m_oManipulationInfo, IsFirstProjectHelper);
            oNew.ProjectOpen += oAppointmentButton_ProjectOpen;
            oNew.ProjectDelete += oAppointmentButton_ProjectDelete;

            // Inserts before the first existing button ranked after the new one. Example: buttons
            // A, C and a new B with A < B < C; comparing B to A is not negative but B to C is, so
            // B goes at index 1. A tie is not negative, so equal buttons keep their arrival order.
            for (int i = 0; i < spAppointments.Children.Count; i++)
            {
                AppointmentButton oCurrent = (AppointmentButton)spAppointments.Children[i];
                if (this.DateControlComparer.Compare(oNew, oCurrent) < 0)
                {
                    spAppointments.Children.Insert(i, oNew);
                    AddNew = false;
                    break;
                }
            }

            if (AddNew)
            {
                spAppointments.Children.Add(oNew);
            }

            // Adding shows the group even if RefreshVisibility had collapsed it.
            Visibility = Visibility.Visible;
        }

        /// <summary>
        /// As async void, the method returns at the await, and any exception from the handler goes
        /// to the dispatcher rather than back to the event's raiser.
        /// </summary>
        internal async void oAppointmentButton_ProjectOpen(object sender, EventArgs args)
        {
            AppointmentButton oAppointmentButton = (AppointmentButton)sender;
            await OpenProjectHandler.Invoke(oAppointmentButton, oAppointmentButton.Project, true, null, null);
        }

        internal async void oAppointmentButton_ProjectDelete(object sender, EventArgs args)
        {
            AppointmentButton oAppointmentButton = (AppointmentButton)sender;

            await DeleteProjectHandler.Invoke(oAppointmentButton, oAppointmentButton.Project);
        }

        #endregion

        #region Retrieving

        /// <summary>
        /// Deferred: the children are read during the caller's enumeration, in display order.
        /// </summary>
        internal IEnumerable<AppointmentButton> GetAppointmentButtons()
        {
            foreach (AppointmentButton oAppointmentButton in spAppointments.Children)
            {
                yield return oAppointmentButton;
            }
        }

        #endregion

        #region Removing

        /// <summary>
        /// Matches on both the project and the ForAppointment flag, so one project may have two
        /// buttons here; only the first match is removed.
        /// </summary>
        internal void RemoveProject(WBCProjectForTQForWindows Project, bool ForAppointment)
        {
            AppointmentButton oAppointmentButton = null;

            foreach (AppointmentButton oInnerAppointmentButton in spAppointments.Children)
            {
                if (oInnerAppointmentButton.Project == Project && oInnerAppointmentButton.ForAppointment == ForAppointment)
                {
                    oAppointmentButton = oInnerAppointmentButton;
                    break;
                }
            }

            spAppointments.Children.Remove(oAppointmentButton);

            RefreshVisibility();
        }

        internal void RefreshVisibility()
        {
            bool HasProjects = false;
            // Only buttons whose Visibility is Visible count; an empty panel or one holding only
            // hidden or collapsed buttons collapses the group.
            foreach (AppointmentButton oAppointmentButton in spAppointments.Children)
            {
                if (oAppointmentButton.Visibility == Visibility.Visible)
                {
                    HasProjects = true;
                    break;
                }
            }

            Visibility = HasProjects ? Visibility.Visible : Visibility.Collapsed;
        }

        #endregion
    }
}
