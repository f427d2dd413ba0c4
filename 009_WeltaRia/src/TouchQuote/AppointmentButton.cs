/*
 * Implements a templated WPF button that shows one project row in a project list, with appointment
 * time, dates, customer, address and phone data read from its project and styled from a supplied
 * resource dictionary. All mouse, touch and stylus handlers funnel into three steps:
 * InitiateManipulation on press, ContinueManipulation on move and EndManipulation on release.
 * Those steps record the press in a caller-supplied AppointmentButtonManipulationInformation, and
 * on release decide between a tap, a tap on the delete button and a horizontal swipe. A tap or
 * delete raises ProjectOpen or ProjectDelete and sets IsBusy, while a swipe only toggles the
 * IsSwipedLeft dependency property. AppointmentComparer orders buttons by DateForComparison around
 * a reference date, and SpinnerUIProperties bundles spinner display settings.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Runtime.CompilerServices;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.TouchQuote
{
    using Point = System.Windows.Point;
    using CenterpointResources = WeltaRia.CenterpointResources.Strings;
    /// <summary>
    /// Uses itself as DataContext, so template elements bind directly to the public string and
    /// Style properties below. The template must contain elements named grdProjectData, grdMain and
    /// btnDeleteProject, which are looked up by name and cast.
    /// </summary>
    internal class AppointmentButton : Button
    {
        /// <summary>
        /// Registered without metadata, so it defaults to false; SwipeLeft sets it to true and
        /// SwipeRight back to false, and no other code in this class writes it.
        /// </summary>
        public static DependencyProperty IsSwipedLeftProperty = DependencyProperty.Register("IsSwipedLeft", typeof(bool), typeof(AppointmentButton));
        /// <summary>
        /// Press state supplied by the caller, recording which button was pressed, where and when.
        /// It may be the same object for several buttons, which is why ContinueManipulation and
        /// EndManipulation compare CurrentlyManipulatedButton with this.
        /// </summary>
        private AppointmentButtonManipulationInformation AppointmentButtonManipulationInformation;

        #region Internal Properties

        /// <summary>
        /// Source of every displayed value; the getters below read it on each call, so it must be
        /// set before bindings evaluate.
        /// </summary>
        internal WBCProjectForTQForWindows Project;
        /// <summary>
        /// Chooses which project date DateForComparison returns, and therefore where
        /// AppointmentComparer sorts this button.
        /// </summary>
        internal bool ForAppointment;
        internal ResourceDictionary Styles;
        internal event EventHandler ProjectOpen;
        internal event EventHandler ProjectDelete;
        /// <summary>
        /// Clock for gesture timing; only the difference in ElapsedMilliseconds between
        /// InitiateManipulation and EndManipulation is used. It must keep running, otherwise every
        /// gesture measures zero milliseconds.
        /// </summary>
        internal System.Diagnostics.Stopwatch m_oApplicationStopwatch;
        /// <summary>
        /// Set by EndManipulation after a tap or delete; while true, presses and moves wipe the
        /// press state and releases raise nothing.
        /// </summary>
        internal bool IsBusy;
        /// <summary>
        /// Gesture thresholds, in device-independent units of this button's own coordinates and in
        /// stopwatch milliseconds. A tap needs at most 500 ms and at most 20 units of travel on
        /// each axis; a swipe needs under 1000 ms and at least 100 units horizontally.
        /// </summary>
        internal const double SWIPE_MINIMUM_DISTANCE = 100;
        internal const double SWIPE_MAXIMUM_MILLISECONDS = 1000;
        internal const double CLICK_MAXIMUM_MILLISECONDS = 500;
        internal const double CLICK_MAXIMUM_DISTANCE = 20;
        #endregion

        #region Internal Public Properties

        /// <summary>
        /// Returns the appointment time if for an appointment, or the follow-up date of this button's project if
        /// not for an appointment.
        /// </summary>
        internal DateTime? DateForComparison
        {
            get
            {
                // Either date may be null, and AppointmentComparer places null after every real
                // date.
                return ForAppointment ? Project.AppointmentTime : Project.FollowUpDate;
            }
        }

        /// <summary>
        /// Returns the follow-up date of this button's project.
        /// </summary>
        internal DateTime? FollowUpDate
        {
            get
            {
                return Project.FollowUpDate;
            }
        }


        public bool IsSwipedLeft
        {
            get { return (bool)GetValue(IsSwipedLeftProperty); }
            set { SetValue(IsSwipedLeftProperty, value); }
        }
        #endregion

        /// <summary>
        /// Wires all pointer events and then applies the style. For the first-project helper, the
        /// message is added on the first layout pass, because named template parts can only be
        /// found once the template has been applied.
        /// </summary>
        internal AppointmentButton(WBCProjectForTQForWindows Project, bool ForAppointment, ResourceDictionary Styles,
            System.Windows.Controls.ControlTemplate ControlTemplate, System.Diagnostics.Stopwatch ApplicationStopwatch,
            AppointmentButtonManipulationInformation ManipulationInfo, bool IsFirstProjectHelper)
        {
            this.Project = Project;
            this.ForAppointment = ForAppointment;
            this.Template = ControlTemplate;
            this.Styles = Styles;
            this.IsFirstProjectHelper = IsFirstProjectHelper;
            // Makes the template's bindings resolve against this button's own properties, such as
            // TimeValue and the Style getters.
            this.DataContext = this;
            m_oApplicationStopwatch = ApplicationStopwatch;
            AppointmentButtonManipulationInformation = ManipulationInfo;

            // Preview (tunneling) events let this button see input before its template children,
            // including the delete button, handle it. Touch, stylus and mouse each feed the same
            // three manipulation methods.
            MouseLeave += new MouseEventHandler(AppointmentButton_MouseLeave);
            PreviewMouseUp += new MouseButtonEventHandler(AppointmentButton_PreviewMouseUp);
            PreviewMouseDown += new MouseButtonEventHandler(AppointmentButton_PreviewMouseDown);
            PreviewMouseMove += new MouseEventHandler(AppointmentButton_PreviewMouseMove);
            PreviewTouchDown += new EventHandler<TouchEventArgs>(AppointmentButton_PreviewTouchDown);
            PreviewTouchMove += new EventHandler<TouchEventArgs>(AppointmentButton_PreviewTouchMove);
            PreviewTouchUp += new EventHandler<TouchEventArgs>(AppointmentButton_PreviewTouchUp);
            PreviewStylusDown += new StylusDownEventHandler(AppointmentButton_PreviewStylusDown);
            PreviewStylusUp += new StylusEventHandler(AppointmentButton_PreviewStylusUp);
            PreviewStylusMove += new StylusEventHandler(AppointmentButton_PreviewStylusMove);

            // The row's own style comes from the supplied dictionary under a fixed key, like every
            // Style getter below.
            Style = UIHelper.GetStyle(StyleTarget.Button, "ProjectListAppointment", Styles);

            if (IsFirstProjectHelper)
                LayoutUpdated += AppointmentButton_LayoutUpdated;

        } // AppointmentButton.AppointmentButton


        /// <summary>
        /// Created at most once per button, guarded by the null check in the handler below.
        /// </summary>
        private ucMessageWithButton m_oMessageWithButton = null;
        private void AppointmentButton_LayoutUpdated(object sender, EventArgs e)
        {
            // Unsubscribes first so the work runs on a single layout pass; LayoutUpdated fires
            // after every layout and would otherwise repeat the lookups.
            LayoutUpdated -= AppointmentButton_LayoutUpdated;

            if (m_oMessageWithButton == null)
            {
                m_oMessageWithButton = new ucMessageWithButton();
                var oGridToPlaceMessage = (Grid)Template.FindName("grdProjectData", this);

                // The message is added to the outer grid in the same column that the project-data
                // grid occupies.
                Grid.SetColumn(m_oMessageWithButton, Grid.GetColumn(oGridToPlaceMessage));

                var oOuterGrid = (Grid)Template.FindName("grdMain", this);
                m_oMessageWithButton.Initialize(Styles, CenterpointResources.TQ4WinTapStartupProject);
                oOuterGrid.Children.Add(m_oMessageWithButton);
            }
        }


        #region Manipulation

        /// <summary>
        /// Release handlers for stylus, touch and mouse all end the same gesture. WPF also raises
        /// promoted events for touch and stylus, so one physical release can reach EndManipulation
        /// more than once; the later call finds the press state cleared or IsBusy set, and raises
        /// nothing.
        /// </summary>
        private void AppointmentButton_PreviewStylusUp(object sender, StylusEventArgs e)
        {
            EndManipulation(e.GetPosition(this));
        } // AppointmentButton.AppointmentButton_PreviewStylusUp


        private void AppointmentButton_PreviewTouchUp(object sender, TouchEventArgs e)
        {
            //This is the case for all manipulation events
            //WPF "simulates" mouse events from touch
            EndManipulation(e.GetTouchPoint(this).Position);
        } // AppointmentButton.AppointmentButton_PreviewTouchUp


        private void AppointmentButton_PreviewMouseUp(object sender, MouseButtonEventArgs e)
        {
            EndManipulation(e.GetPosition(this));
        } // AppointmentButton.AppointmentButton_PreviewMouseUp


        /// <summary>
        /// Move handlers only validate the press; the position itself is never used for tracking.
        /// </summary>
        private void AppointmentButton_PreviewStylusMove(object sender, StylusEventArgs e)
        {
            ContinueManipulation(e.GetPosition(this));
        } // AppointmentButton.AppointmentButton_PreviewStylusMove


        private void AppointmentButton_PreviewMouseMove(object sender, MouseEventArgs e)
        {
            ContinueManipulation(e.GetPosition(this));
        } // AppointmentButton.AppointmentButton_PreviewMouseMove


        private void AppointmentButton_PreviewTouchMove(object sender, TouchEventArgs e)
        {
            //This is the case for all manipulation events
            //WPF "simulates" mouse events from touch
            ContinueManipulation(e.GetTouchPoint(this).Position);
        } // AppointmentButton.AppointmentButton_PreviewTouchMove


        /// <summary>
        /// Press handlers for all three input kinds start the same gesture.
        /// </summary>
        private void AppointmentButton_PreviewMouseDown(object sender, MouseButtonEventArgs e)
        {
            InitiateManipulation(e.GetPosition(this));
        } // AppointmentButton.AppointmentButton_PreviewMouseDown


        private void AppointmentButton_PreviewStylusDown(object sender, StylusDownEventArgs e)
        {
            InitiateManipulation(e.GetPosition(this));
        } // AppointmentButton.AppointmentButton_PreviewStylusDown


        private void AppointmentButton_PreviewTouchDown(object sender, TouchEventArgs e)
        {
            InitiateManipulation(e.GetTouchPoint(this).Position);
        } // AppointmentButton.AppointmentButton_PreviewTouchDown


        /// <summary>
        /// Records this button as the pressed one, replacing any earlier press held in the same
        /// information object. The start time comes from the stopwatch so EndManipulation can
        /// subtract it. While busy, it wipes the state instead, so no later release can act on it.
        /// </summary>
        private void InitiateManipulation(Point Position)
        {
            if (IsBusy)
            {
                AppointmentButtonManipulationInformation.Clear();
                return;
            }

            AppointmentButtonManipulationInformation.CurrentlyManipulatedButton = this;
            AppointmentButtonManipulationInformation.StartingPoint = Position;
            AppointmentButtonManipulationInformation.StartingTime = m_oApplicationStopwatch.ElapsedMilliseconds;
        } // AppointmentButton.InitiateManipulation


        /// <summary>
        /// Cancels the gesture if this button is busy or the recorded press belongs to another
        /// button, for example a drag that began elsewhere. Moves on the pressed button leave the
        /// state intact, so a swipe is judged only by its two endpoints.
        /// </summary>
        private void ContinueManipulation(Point Position)
        {
            //The user moved off the button?
            if (IsBusy || AppointmentButtonManipulationInformation.CurrentlyManipulatedButton != this)
                AppointmentButtonManipulationInformation.Clear();

        } // AppointmentButton.ContinueManipulation


        /// <summary>
        /// Classifies a release in fixed priority. A release inside the visible delete button
        /// deletes, whatever the press history. Otherwise, if this button holds the recorded press,
        /// a short, near-stationary gesture opens the project and a fast horizontal one swipes. At
        /// most one outcome is acted on: the state is cleared and IsBusy set before ProjectOpen or
        /// ProjectDelete is raised.
        /// </summary>
        private void EndManipulation(Point Position)
        {
            bool SendProjectOpen = false;
            bool SendSwipeRight = false;
            bool SendSwipeLeft = false;
            bool SendProjectDelete = false;

            if (!IsBusy)
            {
                //If the position is in the bounds of the delete button, send a delete event
                Button DeleteButton = (Button)Template.FindName("btnDeleteProject", this);
                // Maps the delete button's top-left corner into this button's coordinates, the
                // same space as Position, so the bounds test compares them directly; edges count
                // as inside.
                Point DeleteTopLeft = DeleteButton.TranslatePoint(new Point(0, 0), this);

                if (DeleteButton.Visibility == Visibility.Visible
                    && Position.X >= DeleteTopLeft.X && Position.X <= DeleteTopLeft.X + DeleteButton.ActualWidth
                    && Position.Y >= DeleteTopLeft.Y && Position.Y <= DeleteTopLeft.Y + DeleteButton.ActualHeight)
                {
                    SendProjectDelete = true;
                }
                else
                {
                    // A release with no matching press on this button, for instance after
                    // MouseLeave or a move cleared the state, produces no open or swipe.
                    if (AppointmentButtonManipulationInformation.CurrentlyManipulatedButton == this)
                    {
                        Point EndingPoint = Position;
                        long EndingTime = m_oApplicationStopwatch.ElapsedMilliseconds;

                        double Xgap = EndingPoint.X - AppointmentButtonManipulationInformation.StartingPoint.X;
                        double Ygap = EndingPoint.Y - AppointmentButtonManipulationInformation.StartingPoint.Y;
                        // Example: a press at (50, 30) and release at (180, 40) after 400 ms gives
                        // Xgap 130 and Ygap 10. 130 exceeds the 20-unit tap limit, so this is not
                        // a tap; 400 is under 1000 and 130 is at least 100, so it is a right
                        // swipe. Vertical travel is not limited for swipes.
                        double MillisecondsElapsedTime = (double)EndingTime - (double)AppointmentButtonManipulationInformation.StartingTime;

                        if (MillisecondsElapsedTime <= CLICK_MAXIMUM_MILLISECONDS &&
                            Math.Abs(Xgap) <= CLICK_MAXIMUM_DISTANCE && Math.Abs(Ygap) <= CLICK_MAXIMUM_DISTANCE)
                        {
                            SendProjectOpen = true;
                        }
                        else if (MillisecondsElapsedTime < SWIPE_MAXIMUM_MILLISECONDS && IsFirstProjectHelper == false)
                        {
                            if (Xgap >= SWIPE_MINIMUM_DISTANCE)
                            {
                                SendSwipeRight = true;
                            }
                            else if (Xgap <= -SWIPE_MINIMUM_DISTANCE)
                            {
                                SendSwipeLeft = true;
                            }
                        }
                    }
                }
            }

            // Cleared on every release, whatever the outcome, so the next gesture starts from a
            // fresh press.
            AppointmentButtonManipulationInformation.Clear();

            // IsBusy is set before the events are raised, so a duplicate release from the same
            // gesture, or any later input, cannot open or delete again.
            if (SendProjectDelete || SendProjectOpen)
            {
                IsBusy = true;
            }

            if (SendProjectOpen)
            {
                ProjectOpen(this, new EventArgs());
            }
            else if (SendProjectDelete)
            {
                ProjectDelete(this, new EventArgs());
            }
            else if (SendSwipeLeft)
            {
                SwipeLeft();
            }
            else if (SendSwipeRight)
            {
                SwipeRight();
            }
        } // AppointmentButton.EndManipulation


        /// <summary>
        /// Leaving the button with the mouse cancels a pending press, so a release afterwards opens
        /// nothing and cannot swipe.
        /// </summary>
        private void AppointmentButton_MouseLeave(object sender, MouseEventArgs e)
        {
            AppointmentButtonManipulationInformation.Clear();
        } // AppointmentButton.AppointmentButton_MouseLeave


        /// <summary>
        /// Swipes raise no event; they only change IsSwipedLeft, which bindings and triggers can
        /// observe.
        /// </summary>
        private void SwipeRight()
        {
            IsSwipedLeft = false;
        } // AppointmentButton.SwipeRight


        private void SwipeLeft()
        {
            IsSwipedLeft = true;
        } // AppointmentButton.SwipeLeft

        #endregion

        #region Content

        /// <summary>
        /// Always returns the appointment label, whatever ForAppointment is; TimeValue and
        /// DateValue likewise read only AppointmentTime.
        /// </summary>
        public string TimeType
        {
            get
            {
                return CenterpointResources.AppointmentInitialInProjectList;
                // The original version supported other data types but this is a product decision to only count on the appointment time.
            }
        }


        public string TimeValue
        {
            get
            {
                DateTime? Value = Project.AppointmentTime;
                // The original version supported other data types but this is a product decision to only count on the appointment time.

                string Result = string.Empty;

                // With no appointment, a single space is returned rather than an empty string.
                if (Value.HasValue)
                    Result = Value.Value.ToString("t"); // This will yield something like 4:20 PM or 11:20 AM depending on localization.
                else
                    Result = " ";

                return Result;
            }
        } // AppointmentButton.TimeValue


        public string DateValue
        {
            get
            {
                DateTime? Value = Project.AppointmentTime;
                // The original version supported other data types but this is a product decision to only count on the appointment time.

                string Result = string.Empty;

                if (Value.HasValue)
                {
                    // Uses the culture-ordered day, abbreviated month and four-digit year format
                    // built by GetDateStringForDisplay, not the raw short date pattern.
                    Result = GetDateStringForDisplay(Value.Value);
                }
                else
                {
                    Result = " ";
                }

                return Result;
            }
        } // AppointmentButton.DateValue


        public string ProjectName
        {
            get
            {
                return Project.ProjectName;
            }
        } // AppointmentButton.ProjectName


        public string CustomerName1
        {
            get
            {
                return Project.CustomerName1;
            }
        } // AppointmentButton.CustomerName1


        public string CustomerName2
        {
            get
            {
                return Project.CustomerName2;
            }
        } // AppointmentButton.CustomerName2


        public string IntegrationID
        {
            get
            {
                return Project.IntegrationID;
            }
        } // AppointmentButton.IntegrationID


        public string Address1
        {
            get
            {
                return Project.Address1;
            }
        } // AppointmentButton.Address1


        public string Address2
        {
            get
            {
                return Project.Address2;
            }
        } // AppointmentButton.Address2


        /// <summary>
        /// Builds the address line from city, state and zip. If either city or state is present,
        /// the missing one becomes the UnknownCityOrState text and the pattern with or without zip
        /// is used. With neither present, the result is the zip alone or an empty string. Example:
        /// city present, state empty and zip present give CityAndStateAndZipPattern filled with the
        /// city, the unknown text and the zip. The result is never null.
        /// </summary>
        public string CityAndState
        {
            get
            {
                string Result;
                string City = Project.City;
                string State = Project.State;
                string Zip = Project.Zip;
                bool HaveCity = HaveCity = City != null && City.Length > 0;
                bool HaveState = HaveState = State != null && State.Length > 0; ;
                bool HaveZip = Zip != null && Zip.Length > 0;
                          

                if (HaveCity || HaveState)
                {
                    if (HaveCity == false)
                        City = CenterpointResources.UnknownCityOrState;

                    if (HaveState == false)
                        State = CenterpointResources.UnknownCityOrState;

                    if (HaveZip)
                        Result = string.Format(CenterpointResources.CityAndStateAndZipPattern, City, State, Zip);
                    else
                        Result = string.Format(CenterpointResources.CityAndStatePattern, City, State);
                }
                else
                {
                    if (HaveZip)
                        Result = Zip;
                    else
                        Result = string.Empty;
                }

                return Result;
            }
        } // AppointmentButton.CityAndState


        /// <summary>
        /// Returns the entry at position numberToSkip among the non-blank numbers, taken in the
        /// fixed order home, work 1, work 2, mobile 1, mobile 2, so blanks leave no gaps. Example:
        /// with only work 2 and mobile 1 filled, index 0 gives work 2, index 1 gives mobile 1 and
        /// index 2 gives an empty string. Whitespace-only numbers count as blank, and a negative
        /// index returns the first non-blank number.
        /// </summary>
        internal string GetPhoneNumber(int numberToSkip)
        {
            int Found = 0;

            if (string.IsNullOrWhiteSpace(Project.HomePhone) == false)
            {
                if (Found >= numberToSkip)
                    return Project.HomePhone;
                Found++;
            }

            if (string.IsNullOrWhiteSpace(Project.WorkPhone1) == false)
            {
                if (Found >= numberToSkip)
                    return Project.WorkPhone1;
                Found++;
            }

            if (string.IsNullOrWhiteSpace(Project.WorkPhone2) == false)
            {
                if (Found >= numberToSkip)
                    return Project.WorkPhone2;
                Found++;
            }

            if (string.IsNullOrWhiteSpace(Project.MobilePhone1) == false)
            {
                if (Found >= numberToSkip)
                    return Project.MobilePhone1;
                Found++;
            }

            if (string.IsNullOrWhiteSpace(Project.MobilePhone2) == false)
            {
                if (Found >= numberToSkip)
                    return Project.MobilePhone2;
                Found++;
            }

            return string.Empty;
        } // AppointmentButton.GetPhoneNumber


        /// <summary>
        /// Phone1 to Phone3 expose the first three non-blank numbers; numbers beyond the third are
        /// not exposed by this class.
        /// </summary>
        public string Phone1
        {
            get
            {
                return GetPhoneNumber(0);
            }
        } // AppointmentButton.Phone1


        public string Phone2
        {
            get
            {
                return GetPhoneNumber(1);
            }
        } // AppointmentButton.Phone2


        public string Phone3
        {
            get
            {
                return GetPhoneNumber(2);
            }
        } // AppointmentButton.Phone3


        /// <summary>
        /// Label for the follow-up column; it is an empty string, not a space, when there is no
        /// follow-up date, unlike TimeValue and DateValue.
        /// </summary>
        public string OtherTimeType
        {
            get
            {
                DateTime? Value = FollowUpDate;

                string Message = string.Empty;

                if (Value.HasValue)
                    Message = CenterpointResources.AppointmentFollowUpInProjectList;

                return Message;
            }
        } // AppointmentButton.OtherTimeType


        /// <summary>
        /// Uses the same culture-ordered format as DateValue, and is empty when the project has no
        /// follow-up date.
        /// </summary>
        public string OtherTimeDate
        {
            get
            {
                DateTime? Value = FollowUpDate;

                string Result = string.Empty;

                if (Value.HasValue)
                {
                    Result = GetDateStringForDisplay(Value.Value);
                }

                return Result;
            }
        } // AppointmentButton.OtherTimeDate


        /// <summary>
        /// Builds a display format that keeps the current culture's day, month and year order from
        /// ShortDatePattern but always uses dd, MMM and yyyy separated by spaces. It scans the
        /// pattern once, treating each run of d, m or y letters in either case as one part. Parts
        /// are numbered in the order their runs end, and a part letter seen again after its part is
        /// done is ignored.
        /// </summary>
        private string GetDateStringForDisplay(DateTime dt)
        {
            string DayFormat = string.Empty;
            string MonthFormat = string.Empty;
            string YearFormat = string.Empty;
            bool DayDone = false;
            bool MonthDone = false;
            bool YearDone = false;
            bool InDay = false;
            bool InMonth = false;
            bool InYear = false;
            int PartIndex = 0;
            int MonthPosition = 0;
            int DayPosition = 0;

            // Process each character, assume the format is first character of what is the first part of the string.
            // e.g. if the pattern is yyyy/dd/mm, we are going to store the first letter "y" since it is the first thing
            // we encounter, similarly with m and d. To check it, we just go until we hit something different, then record
            // where that took place (PartIndex, which is an index we increment after we find the first set) and switch the logical switches ON/OFF.
            // Once we are done, we simply build the appropriate string and return it.

            string originalFormat = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern;

            // Example with M/d/yyyy: M opens the month run and the slash closes it with
            // MonthPosition 0. Then d opens the day and the next slash closes it with DayPosition
            // 1. The four y characters form the year run, closed after the loop, giving MMM dd
            // yyyy. For dd.MM.yyyy the positions give dd MMM yyyy.
            for (int i = 0; i < originalFormat.Length; i++)
            {
                char c = originalFormat[i];
                bool isD = c == 'd' || c == 'D';
                bool isM = c == 'm' || c == 'M';
                bool isY = c == 'y' || c == 'Y';

                if (InDay == true)
                {
                    if (isD == true)
                    {
                        DayFormat += c.ToString();
                    }
                    else
                    {
                        // The character that ends a run is consumed here without starting a new
                        // part. In yyyyMMdd the first M only closes the year, and the second M
                        // starts the month run, so all three parts are still found.
                        DayDone = true;
                        InDay = false;
                        DayPosition = PartIndex;
                        PartIndex++;
                    }
                }
                else if (InMonth == true)
                {
                    if (isM == true)
                    {
                        MonthFormat += c.ToString();
                    }
                    else
                    {
                        MonthDone = true;
                        InMonth = false;
                        MonthPosition = PartIndex;
                        PartIndex++;
                    }
                }
                else if (InYear == true)
                {
                    if (isY == true)
                    {
                        YearFormat += c.ToString();
                    }
                    else
                    {
                        YearDone = true;
                        InYear = false;
                        // The year's position is not stored; the assembly below gives the year
                        // whichever slot neither DayPosition nor MonthPosition claims.
                        PartIndex++;
                    }
                }
                else
                {
                    // Separators and any other characters outside a run are skipped.
                    if ((isD == true || isM == true || isY == true) == false)
                        continue;

                    if (isD && DayDone || isM && MonthDone || isY && YearDone)
                    {
                        continue;
                    }
                    else
                    {
                        if (isD == true)
                        {
                            InDay = true;
                            DayFormat = c.ToString();
                        }
                        else if (isM == true)
                        {
                            InMonth = true;
                            MonthFormat = c.ToString();
                        }
                        else if (isY == true)
                        {
                            InYear = true;
                            YearFormat = c.ToString();
                        }
                    }
                }
            }

            // Closes a run that reaches the end of the pattern, since no following character ended
            // it.
            if (InDay == true)
            {
                DayDone = true;
                InDay = false;
                DayPosition = PartIndex;
            }
            else if (InMonth == true)
            {
                MonthDone = true;
                InMonth = false;
                MonthPosition = PartIndex;
            }
            else if (InYear == true)
            {
                YearDone = true;
                InYear = false;
            }

            string ReturnMe;

            // All three parts must have been found; otherwise the culture's short date pattern is
            // used unchanged. DayPosition and MonthPosition both start at 0, so they mean
            // something only once their part is done.
            if (DayDone && MonthDone && YearDone)
            {
                MonthFormat = "MMM";
                DayFormat = "dd";
                YearFormat = "yyyy";

                ReturnMe = string.Empty;
                // Each of the three slots takes the day if its position matches, else the month if
                // its position matches, else the year.
                if (DayPosition == 0) { ReturnMe += DayFormat; } else if (MonthPosition == 0) { ReturnMe += MonthFormat; } else { ReturnMe += YearFormat; }
                ReturnMe += " ";
                if (DayPosition == 1) { ReturnMe += DayFormat; } else if (MonthPosition == 1) { ReturnMe += MonthFormat; } else { ReturnMe += YearFormat; }
                ReturnMe += " ";
                if (DayPosition == 2) { ReturnMe += DayFormat; } else if (MonthPosition == 2) { ReturnMe += MonthFormat; } else { ReturnMe += YearFormat; }
            }
            else
            {
                ReturnMe = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern;
            }

            return (dt.ToString(ReturnMe));
        }

        #endregion

        #region Styles

        /// <summary>
        /// Every style getter passes a target kind, a key and Styles to UIHelper.GetStyle on each
        /// read; nothing is cached here.
        /// </summary>
        public Style RowStyle
        {
            get
            {
                return UIHelper.GetStyle(StyleTarget.RowBar, "ProjectListAppointmentRow", Styles);
            }
        } // AppointmentButton.RowStyle


        public Style TimeBorderStyle
        {
            get
            {
                return UIHelper.GetStyle(StyleTarget.Border, "ProjectListAppointmentTime", Styles);
            }
        } // AppointmentButton.TimeBorderStyle


        public Style TimeTypeTextStyle
        {
            get
            {
                return UIHelper.GetStyle(StyleTarget.TextBlock, "ProjectListAppointmentTimeType", Styles);
            }
        } // AppointmentButton.TimeTypeTextStyle


        public Style TimeTypeTimeValueStyle
        {
            get
            {
                return UIHelper.GetStyle(StyleTarget.TextBlock, "ProjectListAppointmentTimeValue", Styles);
            }
        } // AppointmentButton.TimeTypeTimeValueStyle


        public Style TimeTypeDateValueStyle
        {
            get
            {
                return UIHelper.GetStyle(StyleTarget.TextBlock, "ProjectListAppointmentDateValue", Styles);
            }
        } // AppointmentButton.TimeTypeDateValueStyle


        public Style ProjectNameTextStyle
        {
            get
            {
                return UIHelper.GetStyle(StyleTarget.TextBlock, "ProjectListAppointmentProjectName", Styles);
            }
        } // AppointmentButton.ProjectNameTextStyle


        /// <summary>
        /// The three-line style is chosen only when all three values are non-empty; any empty value
        /// gives the two-or-fewer style. The address and phone columns below follow the same rule.
        /// </summary>
        public Style FirstDataColumnTextStyle
        {
            get
            {
                if (String.IsNullOrEmpty(CustomerName1) ||
                    String.IsNullOrEmpty(CustomerName2) ||
                    String.IsNullOrEmpty(IntegrationID))
                    return DataTwoOrFewerLinesTextStyle;
                else
                    return DataThreeLinesTextStyle;
            }
        } // AppointmentButton.FirstDataColumnTextStyle


        public Style AddressColumnTextStyle
        {
            get
            {
                if (String.IsNullOrEmpty(Address1) ||
                    String.IsNullOrEmpty(Address2) ||
                    String.IsNullOrEmpty(CityAndState))
                    return DataTwoOrFewerLinesTextStyle;
                else
                    return DataThreeLinesTextStyle;
            }
        } // AppointmentButton.AddressColumnTextStyle


        public Style PhoneNumberColumnTextStyle
        {
            get
            {
                // Phone3 is non-empty only when at least three numbers are filled, so in effect
                // this tests for three phone numbers; each check reruns GetPhoneNumber.
                if (String.IsNullOrEmpty(Phone1) ||
                    String.IsNullOrEmpty(Phone2) ||
                    String.IsNullOrEmpty(Phone3))
                    return DataTwoOrFewerLinesTextStyle;
                else
                    return DataThreeLinesTextStyle;
            }
        } // AppointmentButton.PhoneNumberColumnTextStyle


        private Style DataTwoOrFewerLinesTextStyle
        {
            get
            {
                return UIHelper.GetStyle(StyleTarget.TextBlock, "ProjectListAppointmentDataTwoOrFewerLines", Styles);
            }
        } // AppointmentButton.DataTwoOrFewerLinesTextStyle


        private Style DataThreeLinesTextStyle
        {
            get
            {
                return UIHelper.GetStyle(StyleTarget.TextBlock, "ProjectListAppointmentDataThreeLines", Styles);
            }
        } // AppointmentButton.DataThreeLinesTextStyle


        public Style OtherTimeTypeTextStyle
        {
            get
            {
                return UIHelper.GetStyle(StyleTarget.TextBlock, "ProjectListAppointmentOtherTimeType", Styles);
            }
        } // AppointmentButton.OtherTimeTypeTextStyle


        public Style OtherTimeDateTextStyle
        {
            get
            {
                return UIHelper.GetStyle(StyleTarget.TextBlock, "ProjectListAppointmentOtherTimeDate", Styles);
            }
        } // AppointmentButton.OtherTimeDateTextStyle


        public Style ProjectInfoStackPanelStyle
        {
            get
            {
                return UIHelper.GetStyle(StyleTarget.StackPanel, "ProjectListAppointmentProjectInfo", Styles);
            }
        } // AppointmentButton.ProjectInfoStackPanelStyle


        public Style DeleteButtonStyle
        {
            get
            {
                return UIHelper.GetStyle(StyleTarget.Button, "ProjectListAppointmentDelete", Styles);
            }
        } // AppointmentButton.DeleteButtonStyle
        #endregion

        #region Non-Content

        /// <summary>
        /// Set by the constructor; when true, the row shows the startup message on its first layout
        /// and ignores swipes. Changing it later does not add or remove the message.
        /// </summary>
        public bool IsFirstProjectHelper { get; set; }


        /// <summary>
        /// Inverse of IsFirstProjectHelper, exposed as its own property.
        /// </summary>
        public bool IsRealProject
        {
            get { return !IsFirstProjectHelper; }
        } // AppointmentButton.IsRealProject
        #endregion
    } // AppointmentButton


    /// <summary>
    /// Sorts dated items at or after ReferenceDate first, in ascending order, then earlier items
    /// with the most recent first, then items with no date. Example with reference R: dates R+2, R,
    /// R-1, R-5 and none sort as R, R+2, R-1, R-5, none. Comparisons use the full DateTime, so the
    /// time of day in ReferenceDate and in each date matters.
    /// </summary>
    class AppointmentComparer : IComparer<AppointmentButton>
    {
        internal DateTime ReferenceDate { get; private set; }

        public AppointmentComparer(DateTime ReferenceDate)
        {
            this.ReferenceDate = ReferenceDate;
        }

        public int Compare(AppointmentButton x, AppointmentButton y)
        {
            DateTime? XDate = x.DateForComparison;
            DateTime? YDate = y.DateForComparison;

            int Result;

            if (XDate == null && YDate == null)     //Two equal null values
            {
                Result = 0;
            }
            else if (XDate == null)                 //Null x is greater than y (put it farther back in the list)
            {
                Result = 1;
            }
            else if (YDate == null)                 //Null y is less than x (put it farther back in the list)
            {
                Result = -1;
            }
            else
            {
                DateTime XX = XDate.Value;
                DateTime YY = YDate.Value;
                if (XX == YY)                       //Two equal date values
                {
                    Result = 0;
                }
                else if (XX >= ReferenceDate)       //x is upcoming or today
                {
                    if (YY >= ReferenceDate)        //y is upcoming or today, compare as usual
                    {
                        Result = XX.CompareTo(YY);
                    }
                    else                            //y is previous, and since x is upcoming it's greater
                    {
                        Result = -1;
                    }
                }
                else if (YY >= ReferenceDate)       //x is previous, and since y is upcoming it's greater
                {
                    Result = 1;
                } 
                else                                //Finally compare in reverse if both are previous as the closest backwards dates are less
                {
                    Result = YY.CompareTo(XX);
                }
            }

            return Result;
        } // AppointmentComparer.Compare


        /// <summary>
        /// Buckets a date against ReferenceDate using exact DateTime equality. Today and Tomorrow
        /// match only values equal to ReferenceDate or ReferenceDate plus one day, so with a
        /// midnight reference, a same-day date with a later time falls into Upcoming. Null counts
        /// as Previous.
        /// </summary>
        internal ProjectListDateType GetDateTypeForDate(DateTime? Date)
        {
            if (Date == null) return ProjectListDateType.Previous;

            DateTime D = Date.Value;

            if (D < ReferenceDate)
                return ProjectListDateType.Previous;

            if (D == ReferenceDate)
                return ProjectListDateType.Today;

            if (D == ReferenceDate.AddDays(1))
                return ProjectListDateType.Tomorrow;

            return ProjectListDateType.Upcoming;
        }
    } // AppointmentComparer

    /// <summary>
    /// Holds one in-progress press: which button, where in that button's coordinates, and the
    /// stopwatch time. After Clear, CurrentlyManipulatedButton is null, which every button's checks
    /// treat as no press.
    /// </summary>
    internal class AppointmentButtonManipulationInformation
    {
        internal AppointmentButton CurrentlyManipulatedButton;
        internal Point StartingPoint;
        internal long StartingTime;

        internal void Clear()
        {
            CurrentlyManipulatedButton = null;
            StartingPoint = new Point(0, 0);
            StartingTime = 0;      
        }
    }

    /// <summary>
    /// Groups spinner display settings into fields, each set once by the constructor.
    /// </summary>
    internal class SpinnerUIProperties
    {
        internal double OptionHeight;
        internal double SelectedFontSize;
        internal double FontSizeDecreaseMultiplier;
        internal Color EdgeTextColor;
        internal int UITimerMilliseconds;
        internal int WaitUpdateValueFromUIMilliseconds;
        internal double OffsetShiftFactor;
        internal double SpinnerHorizontalPadding;
        internal double SpinnerHorizontalMargin;

        public SpinnerUIProperties(double OptionHeight, double SelectedFontSize, double FontSizeDecreaseMultiplier,
            Color EdgeTextColor, int UITimerMilliseconds, int WaitUpdateValueFromUIMilliseconds,
            double OffsetShiftFactor, double SpinnerHorizontalPadding, double SpinnerHorizontalMargin)
        {
            this.OptionHeight = OptionHeight;
            this.SelectedFontSize = SelectedFontSize;
            this.FontSizeDecreaseMultiplier = FontSizeDecreaseMultiplier;
            this.EdgeTextColor = EdgeTextColor;
            this.UITimerMilliseconds = UITimerMilliseconds;
            this.WaitUpdateValueFromUIMilliseconds = WaitUpdateValueFromUIMilliseconds;
            this.OffsetShiftFactor = OffsetShiftFactor;
            this.SpinnerHorizontalPadding = SpinnerHorizontalPadding;
            this.SpinnerHorizontalMargin = SpinnerHorizontalMargin;
        }
    }
} // WeltaRia.TouchQuote
