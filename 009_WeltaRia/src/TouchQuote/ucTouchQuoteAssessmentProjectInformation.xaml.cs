using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using ZALDETIA.GeneralUI;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using System.Windows.Input;
using System.Threading.Tasks;
using Task = System.Threading.Tasks.Task;

namespace WeltaRia.TouchQuote
{
    using Window = System.Windows.Window;
    using Point = System.Windows.Point;
    /// <summary>
    /// Interaction logic for ucTouchQuoteAssessmentProjectInformation.xaml
    /// </summary>
    internal partial class ucTouchQuoteAssessmentProjectInformation : UserControl, ITouchQuoteForWindowsViewControl
    {
        private clsQuotation m_oProject; // the project object
        private clsApplicationObject m_oAppObject;
        private bool HasBeenLoaded; // protects from running the load event after the form has been configured once
        public Window SourceWindow; // a reference to the form that hosts this window, used to show message boxes
        /// <summary>
        /// The keyboard height can change while it is open, and no event reports that. The timer
        /// polls once a second instead.
        /// </summary>
        private System.Windows.Threading.DispatcherTimer UIUpdateTimer; // a timer to update the UI display, checking on the location and appearance of the touch keyboard during scrolling to keep the focused text box visible
        private double m_dInitialExtentHeight; // the vertical extent of the project information scrollviewer, at the time we initialize
        private bool m_bProcessedLayout; // whether we have already processed layout
        private ResourceDictionary m_oStyles; // the page's styles, for use with date selector
        private ITouchQuoteForWindowHost HostForm; // the form that hosts this window

        public clsQuotation Project
        {
            get { return m_oProject; }
        }

        #region ITouchQuoteForWindowsViewControl members

        /// <summary>
        /// Gets or sets whether this view is displaying.
        /// </summary>
        public bool IsDisplaying { get; set; }

        /// <summary>
        /// Always returns True, so the user cannot switch to another view while the project information is displayed.
        /// </summary>
        public bool IsModal
        {
            get
            {
                return true;
            }
        }

        #endregion

        /// <summary>
        /// Creates the user control for project information, populating the fields from the given project, if any.
        /// </summary>
        /// <param name="Project">The project whose information is edited, or null for a new project.</param>
        internal ucTouchQuoteAssessmentProjectInformation(ResourceDictionary Styles, clsQuotation Project, clsApplicationObject AppObject, Window SourceWindow, bool InTouchMode)
        {
            InitializeComponent();

            // put the project information panel into the scroll container
            this.grdMain.Children.Remove(this.spProjectInformation);
            // The panel is declared in the grid only so XAML can name its children. It has to
            // leave the grid first, because an element can have only one visual parent, and only
            // then can it go into the touch scroll viewer.
            this.svProjectInformation.SetScrollViewerContent(this.spProjectInformation);

            // update field names for touch quote style
            foreach (IProjectInformationField oField in GetAllProjectInfoFields())
            {
                // save the original field names
                oField.FieldDisplayNameSaved = oField.FieldDisplayName;
                // add star for required field names
                if (oField.IsRequired)
                {
                    oField.FieldDisplayName = String.Format(WeltaRia.CenterpointResources.Strings.TouchQuoteProjectInformationRequiredField, oField.FieldDisplayNameSaved);
                }
            }
            // store a reference to the form that hosts this control
            this.SourceWindow = SourceWindow;

            // save refs
            m_oStyles = Styles;
            // The hosting window must implement ITouchQuoteForWindowHost, or this cast throws
            // during construction.
            this.HostForm = (ITouchQuoteForWindowHost)SourceWindow;

            // configure the update timer
            this.UIUpdateTimer = new System.Windows.Threading.DispatcherTimer();
            this.UIUpdateTimer.Tick += this.UIUpdateTimer_Click;
            // The one-second interval keeps the keyboard check light, but a hidden field can stay
            // out of view for up to a second.
            this.UIUpdateTimer.Interval = new TimeSpan(0, 0, 1);
            this.UIUpdateTimer.Start();

            // configure the look of the form from the application styles
            this.Style = UIHelper.GetStyle(StyleTarget.TouchQuote, "EditProject", Styles);

            // hand refs into controls for styles
            this.svProjectInformation.Initialize(UIHelper.GetStyle(StyleTarget.TouchQuote, "TouchScrollViewerInlineEditProject", Styles), InTouchMode);

            // get touch sizes
            var tqDateTemplate = (ControlTemplate)this.Resources["ctDateField"];
            var tqDateNameStyle = UIHelper.GetStyle(StyleTarget.TouchQuoteDateFieldTextBlock, "EditProjectDateFieldName", Styles);
            var tqFieldNameStyle = UIHelper.GetStyle(StyleTarget.TouchQuoteFieldTextBlock, "EditProjectField", Styles);
            var tqTextFieldStyle = UIHelper.GetStyle(StyleTarget.TouchQuoteTextBox, "EditProjectField", Styles);
            var tqDateFieldImageStyle = UIHelper.GetStyle(StyleTarget.TouchQuoteImage, "EditProjectDateField", Styles);

            foreach (IProjectInformationField oField in GetAllProjectInfoFields())
            {
                if (oField is AssessmentTextBox)
                {
                    ((AssessmentTextBox)oField).Style = tqTextFieldStyle;
                }
                else if (oField is ProjectInformationDateFieldButton)
                {
                    var oDateButton = ((ProjectInformationDateFieldButton)oField);
                    oDateButton.Template = tqDateTemplate;
                    oDateButton.FieldDisplayNameStyle = tqDateNameStyle;
                    oDateButton.Style = tqFieldNameStyle;
                    oDateButton.ImageStyle = tqDateFieldImageStyle;
                    oDateButton.ImageSource = TouchQuoteWPFShared.ConstructSingleColorIconFromTransparentBackgroundIcon("pack://application:,,,/CenterpointForm;Component/TouchQuoteForWindowsOS/resources/TouchQuoteDateField.png", oDateButton.ImageColor);
                }
            }

            // save project
            this.m_oProject = Project;
            this.m_oAppObject = AppObject;

            // if we have a project, populate all fields
            if (Project != null)
            {
                // write the known values
                this.txtProjectName.Text = Project.QuotationName;
                SetDateField(btnAppointmentTime, m_oProject.SiteMeasurementDate);
                // A missing follow-up date becomes DateTime.MinValue, which the date buttons treat
                // as "no value".
                SetDateField(btnFollowUpDate, m_oProject.TouchQuote.FollowupDate ?? DateTime.MinValue);
                this.txtConsultantName.Text = Project.TeamMember;

                // write fields from the client information tables
                this.txtAddress1.Text = Project.clientinfo.JobAddress;
                this.txtAddress2.Text = Project.clientinfo.JobAddress2;
                this.txtWorkPhone1.Text = Project.clientinfo.JobBusinessPhone;
                this.txtWorkPhone2.Text = Project.clientinfo.JobBusinessPhone2;
                this.txtMobilePhone1.Text = Project.clientinfo.JobMobilePhone;
                this.txtMobilePhone2.Text = Project.clientinfo.JobMobilePhone2;
                this.txtCity.Text = Project.clientinfo.JobCity;
                this.txtEmail.Text = Project.clientinfo.JobEmail;
                this.txtCustomerName1.Text = Project.clientinfo.JobName;
                this.txtCustomerName2.Text = Project.clientinfo.JobName2;
                this.txtHomePhone.Text = Project.clientinfo.JobPhone;
                this.txtStateOrProvince.Text = Project.clientinfo.JobState;
                this.txtPostalCode.Text = Project.clientinfo.JobZip;

                // write TouchQuote tables fields
                if (m_oProject.TouchQuote.YearBuilt.HasValue)
                {
                    // Only the year is kept in the form. AcceptProjectInformation stores it back
                    // as January 1 of that year.
                    this.txtYearBuilt.Text = m_oProject.TouchQuote.YearBuilt.Value.Year.ToString();
                }
                this.txtSpecialConsiderations.Text = m_oProject.TouchQuote.SpecialConsiderations;
                this.txtProjectNotes.Text = m_oProject.TouchQuote.Notes;
                this.txtCRMLeadNumber.Text = string.Format(CenterpointResources.Strings.TouchQuoteProjectInformationCRMLeadNumber, Project.IntegrationID);
            }
        }

        public async Task<bool> ValidateProjectInformation()
        {
            bool PassedValidation = true;
            foreach (IProjectInformationField oField in this.GetAllProjectInfoFields())
            {
                // Validation stops at the first unanswered required field, so the user sees one
                // message at a time.
                if (oField.IsRequired && oField.IsAnswered == false)
                {
                    await HostForm.ShowMessageBoxAsync(string.Format(CenterpointResources.Strings.TouchQuoteProjectInformationFieldIsRequired, oField.FieldDisplayNameSaved), System.Windows.Forms.MessageBoxButtons.OK);
                    PassedValidation = false;
                    break;
                }
            }
            return PassedValidation;
        }

        /// <summary>
        /// Writes the values in the controls to the loaded project object.
        /// </summary>
        public void AcceptProjectInformation()
        {
            // initialize project and client if needed
            if (m_oProject == null)
            {
                m_oProject = new clsQuotation();
                m_oProject.QuotationID = Guid.NewGuid();
                m_oProject.ClientID = m_oAppObject.User.ClientDefaultID;
                m_oProject.Status = QuoteStatus.None;
                m_oProject.TouchQuote.QuoteType = TabletQuoteType.SiteMeasurement;

                // The new client gets its own ID, separate from the quotation ID and from the
                // user's default client ID.
                ClientsStruct ClientInfo = new ClientsStruct();
                ClientInfo.ClientID = Guid.NewGuid();
                m_oProject.clientinfo = ClientInfo;

                // Initialize new PIT object to keep track of who created/modified the project
                PersonalInfoTag PITUserInfo;
                PITUserInfo.gUserID = this.m_oAppObject.User.UserID;
                PITUserInfo.gMachineID = this.m_oAppObject.User.MachineID;
                m_oProject.PIT = PITUserInfo;
            }

            // clone client
            ClientsStruct oClientInfo = m_oProject.clientinfo;

            // assign from text boxes
            var sProjectName = txtProjectName.Text;
            m_oProject.QuotationName = sProjectName;
            m_oProject.ProjectName = sProjectName;
            // DateTime.MinValue is the marker for an unset appointment, both on the button and in
            // the project.
            if (btnAppointmentTime.DateValue != DateTime.MinValue)
            {
                // set date, accepting any value
                m_oProject.SiteMeasurementDate = btnAppointmentTime.DateValue;
            }
            else
            {
                // set date to min value, since no value means that the appointment has not been set
                // db will convert minvalue to db origin date, so we want to ensure time component is still stripped off and we know it's no value
                m_oProject.SiteMeasurementDate = DateTime.MinValue;
            }
            // Unlike the appointment, an unset follow-up date is stored as null rather than
            // MinValue.
            if (btnFollowUpDate.DateValue != DateTime.MinValue)
            {
                // set date, accepting any value
                m_oProject.TouchQuote.FollowupDate = btnFollowUpDate.DateValue;
            }
            else
            {
                // clear the date, since no value means that the follow-up date has not been set
                m_oProject.TouchQuote.FollowupDate = null;
            }
            m_oProject.TeamMember = txtConsultantName.Text;

            // write fields from the client information tables
            oClientInfo.JobAddress = txtAddress1.Text;
            oClientInfo.JobAddress2 = txtAddress2.Text;
            oClientInfo.JobBusinessPhone = txtWorkPhone1.Text;
            oClientInfo.JobBusinessPhone2 = txtWorkPhone2.Text;
            oClientInfo.JobMobilePhone = txtMobilePhone1.Text;
            oClientInfo.JobMobilePhone2 = txtMobilePhone2.Text;
            oClientInfo.JobCity = txtCity.Text;
            oClientInfo.JobEmail = txtEmail.Text;
            oClientInfo.JobName = txtCustomerName1.Text;
            oClientInfo.JobName2 = txtCustomerName2.Text;
            oClientInfo.JobPhone = txtHomePhone.Text;
            oClientInfo.JobState = txtStateOrProvince.Text;
            oClientInfo.JobZip = txtPostalCode.Text;

            // write TouchQuote tables fields
            Int32 YearValue = 0;
            // Blank or non-numeric text clears the year.
            if (Int32.TryParse(txtYearBuilt.Text, out YearValue))
            {
                try
                {
                    // use year passed in close enough, doesn't need full date precision
                    m_oProject.TouchQuote.YearBuilt = new DateTime(YearValue, 1, 1);
                }
                catch
                {
                    // year out of range, cannot save as has no date context
                    m_oProject.TouchQuote.YearBuilt = null;
                }
            }
            else
            {
                // year out of range, cannot save as has no date context
                m_oProject.TouchQuote.YearBuilt = null;
            }
            m_oProject.TouchQuote.SpecialConsiderations = txtSpecialConsiderations.Text;
            m_oProject.TouchQuote.Notes = txtProjectNotes.Text;

            // hide the touch keyboard
            UIHelper.HideTouchKeyboard();

            // kill the timer
            this.UIUpdateTimer.IsEnabled = false;
        }

        /// <summary>
        /// Enumerates all IProjectInformationField objects owned by the form.
        /// </summary>
        private IEnumerable<IProjectInformationField> GetAllProjectInfoFields()
        {
            // Only direct children of the panel are returned, in layout order. Field order for
            // validation and for advancing follows the XAML order.
            foreach (Object oChild in this.spProjectInformation.Children)
            {
                var oField = (oChild as IProjectInformationField);
                if (oField != null)
                {
                    yield return oField;
                }
            }
        }

        /// <summary>
        /// Advances to the next field after the provided field, setting focus to a textbox and selecting the text within it, or launching
        /// the date selector and setting focus to it.
        /// </summary>
        /// <param name="CurrentField">The current field object, after which to advance the focus.</param>
        private async Task AdvanceToNextField(Object CurrentField)
        {
            bool FoundControl = false;
            bool FocusedControl = false;
            bool NextFieldIsDateControl = false;

            // The current field is found by reference. Fields before it are skipped, and the first
            // text box or usable date button after it gets focus.
            foreach (IProjectInformationField oField in GetAllProjectInfoFields())
            {
                if (FoundControl)
                {
                    // Read-only text boxes such as the lead number can also receive focus here.
                    if (oField is TextBox)
                    {
                        FocusedControl = true;
                        TextBox oTextBoxField = (TextBox)oField;
                        oTextBoxField.SelectAll();
                        Keyboard.Focus(oTextBoxField);
                    }
                    else if (oField is ProjectInformationDateFieldButton)
                    {
                        var oDateButton = (ProjectInformationDateFieldButton)oField;
                        // Awaiting the picker means that accepting a date advances again from that
                        // date button. Fields can chain forward through several pickers.
                        if (await HandleInitiateDateFieldButtonAwait(oDateButton))
                        {
                            FocusedControl = true;
                            NextFieldIsDateControl = true;
                        }
                    }
                    if (FocusedControl)
                    {
                        break;
                    }
                }
                else
                {
                    if (oField == CurrentField)
                    {
                        FoundControl = true;
                    }
                }
            }

            // if we didn't find a control or the control is a date field, hide the touch keyboard
            if ((FocusedControl == false) | NextFieldIsDateControl)
            {
                UIHelper.HideTouchKeyboard();
            }
        }

        private async void btnAppointmentTime_Click(object sender, RoutedEventArgs e)
        {
            await HandleInitiateDateFieldButtonAwait(this.btnAppointmentTime);
        }

        private async void btnFollowUpDate_Click(object sender, RoutedEventArgs e)
        {
            await HandleInitiateDateFieldButtonAwait(this.btnFollowUpDate);
        }

        private void SetDateField(ProjectInformationDateFieldButton DateField, DateTime NewTime)
        {
            // DateTime.MinValue means empty. The button then shows its saved field name instead of
            // a date.
            bool bDateIsValid = NewTime != DateTime.MinValue;
            DateField.DateValue = bDateIsValid ? NewTime : DateTime.MinValue;
            // "f" is the culture's long date with short time, used when the field includes time.
            // "d" is the short date only.
            DateField.FieldDisplayName = bDateIsValid ? NewTime.ToString(DateField.IncludeTime ? "f" : "d") : DateField.FieldDisplayNameSaved;
        }

        private async Task<bool> HandleInitiateDateFieldButtonAwait(ProjectInformationDateFieldButton SourceDateFieldButton)
        {

            // ready the date time picker
            bool ShowDateSelector = ucDateTimeSelector.IsValidDateForDateSelector(SourceDateFieldButton.DateValue);

            if (ShowDateSelector)
            {
                // hide the visible touch keyboard
                UIHelper.HideTouchKeyboard();

                // ready the date selector and obtain the host window
                ITouchQuoteForWindowHost HostWindow = (ITouchQuoteForWindowHost)this.SourceWindow;
                // The picker starts at the button's current value, which can be DateTime.MinValue
                // when the field is empty, provided the selector accepts it.
                ucDateTimeSelector oDateControl = new ucDateTimeSelector(SourceDateFieldButton.IncludeTime, SourceDateFieldButton.DateValue, m_oStyles, this.HostForm.ApplicationStopwatch, this.HostForm.SpinnerUIProperties);

                // run modal dialog for date selector
                await HostWindow.RunModalDialogControlAsync(oDateControl);
                // A cancelled picker leaves the field unchanged and does not advance focus.
                DateTime? dtNewDateTime = (oDateControl.UserAccepted ? (DateTime?)oDateControl.DateSelected : (DateTime?)null);
                if (dtNewDateTime != null)
                {
                    // set appointment time 
                    SetDateField(SourceDateFieldButton, dtNewDateTime.Value);

                    // advance to the next field after this one
                    await AdvanceToNextField(SourceDateFieldButton);
                }
            }

            // return whether the date picker is valid
            return ShowDateSelector;
        }

        /// <summary>
        /// Handles the Loaded event for this form.  Puts focus on the first textbox.
        /// </summary>
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            // Loaded can fire again when the control is re-parented or shown again. The flag
            // limits the initial focus to the first time, and the timer waits for it.
            if (!this.HasBeenLoaded)
            {
                this.HasBeenLoaded = true;
                Keyboard.Focus(this.txtProjectName);
            }
        }

        /// <summary>
        /// Handles the Tick event for the form timer, which, in turn, checks to see if the touch keyboard is open.  
        /// If so, it evaluates whether the location of the currently selected textbox is visible.  If not, it scrolls the scroll viewer until it is visible, 
        /// as otherwise changes in the height of the lower area of the touch keyboard would mean that the currently selected textbox was not visible.  
        /// </summary>
        private void UIUpdateTimer_Click(object sender, EventArgs args)
        {
            // if the form has been loaded - if not, it's too early to do any of the calculations below
            if (this.HasBeenLoaded)
            {
                // is a textbox focused?
                TextBox oCurrentTextBox = (Keyboard.FocusedElement as TextBox);
                if (oCurrentTextBox != null)
                {
                    // if so, find out where the touch keyboard is, in screen coordinates
                    UIHelper.RECT? oTouchKeyboardLocation = UIHelper.FindTouchKeyboardLocation();
                    if (oTouchKeyboardLocation != null)
                    {
                        // if the touch keyboard is open, get its top, in screen coordinates
                        Double dKeyboardTop = oTouchKeyboardLocation.Value.Top;

                        // find out where the form is, in those same coordinates
                        Point oCurrentPointInTouchQuoteAssessment = this.svProjectInformation.TranslatePoint(new Point(0, 0), this.SourceWindow);
                        // The window's Top plus the scroll viewer's offset inside the window
                        // approximates the viewer's top in screen coordinates. This is compared
                        // with the keyboard's screen rectangle.
                        Double dFormTop = this.SourceWindow.Top + oCurrentPointInTouchQuoteAssessment.Y;

                        // is the form above the top of the keyboard?
                        if (dFormTop < dKeyboardTop)
                        {
                            Point oTextBoxPoint = oCurrentTextBox.TranslatePoint(new Point(0, 0), this.svProjectInformation);
                            Double dTextBoxTop = oTextBoxPoint.Y - (oCurrentTextBox.ActualHeight / 2);
                            Double dTextBoxMid = oTextBoxPoint.Y + (oCurrentTextBox.ActualHeight / 2);
                            var oScrollViewer = svProjectInformation.ScrollViewer;
                            // Scroll only when the focused box has moved out of view. The first
                            // test catches a box above the viewport's offset. The second catches a
                            // box whose lower half falls past the part of the viewport that the
                            // keyboard leaves uncovered. The uncovered height is dKeyboardTop -
                            // dFormTop.
                            if ((dTextBoxTop < oScrollViewer.VerticalOffset) || (dTextBoxMid > (oScrollViewer.VerticalOffset + (dKeyboardTop - dFormTop))))
                            {
                                // offset down from the target, so that the target is placed in the center of the visible area above the keyboard
                                var dKeyboardOffsetFromTextBox = (oTextBoxPoint.Y + (oCurrentTextBox.ActualHeight / 2));
                                var dAvailableHeightAboveTouchKeyboard = (dKeyboardTop - dFormTop) / 2;
                                Double dOffsetTargetFromView = dKeyboardOffsetFromTextBox - dAvailableHeightAboveTouchKeyboard;

                                // move the scroll position, adding extra space at the end if needed
                                var dAvailableHeightUnderTouchKeyboard = (oScrollViewer.ViewportHeight - (dKeyboardTop - dFormTop));
                                // The content left below the uncovered area after scrolling,
                                // measured against the extent taken at first layout. Using that
                                // extent keeps rectExtraSpace out of the sum. With extent 2000 and
                                // offset 720, this is 2000 - 720 - 600 = 680.
                                var dOffsetTouchKeyboardFromExtent = m_dInitialExtentHeight - dOffsetTargetFromView - (dKeyboardTop - dFormTop);
                                // Padding is needed only when too little content remains to fill
                                // the hidden part. 200 - 680 gives 0 here. A box near the end, at
                                // offset 1620, gives 2000 - 1620 - 600 = -220, so 420 of padding
                                // is added. The padding is never negative.
                                Double dOffsetTargetFromExtent = Math.Max((dAvailableHeightUnderTouchKeyboard - dOffsetTouchKeyboardFromExtent), 0);

                                // Without the padding from the step above, the scroll viewer would
                                // clamp this offset for fields near the end, and they would stay
                                // behind the keyboard.
                                oScrollViewer.ScrollToVerticalOffset(dOffsetTargetFromView);
                                // The padding is recalculated on every scroll and can drop back to
                                // 0.
                                this.rectExtraSpace.Height = dOffsetTargetFromExtent;
                            }
                        }
                    }
                }
            }
        }

        private void TextField_GotFocus(object sender, RoutedEventArgs e)
        {
            // show the numeric or the default touch keyboard, depending on the field's tag
            var oTag = ((TextBox)sender).Tag;
            // Only the exact tag "Numeric" selects the numeric keyboard. Any other tag, or none,
            // gives the default layout.
            string sType = oTag == null ? string.Empty : oTag.ToString();
            UIHelper.DisplayTouchKeyboard(sType == "Numeric" ? UIHelper.TouchKeyboardLayout.Numeric : UIHelper.TouchKeyboardLayout.Default);
        }

        /// <summary>
        /// Occurs after layout has been calculated.
        /// </summary>
        private void UserControl_LayoutUpdated(object sender, EventArgs e)
        {
            // The extent is captured once, at first layout, before any extra space is added. Later
            // layouts would include rectExtraSpace.
            if (m_bProcessedLayout == false)
            {
                m_dInitialExtentHeight = this.svProjectInformation.ScrollViewer.ExtentHeight;
                m_bProcessedLayout = true;
            }
        }

        private async void TextField_KeyUp(object sender, KeyEventArgs e)
        {
            // advance on return or Enter of the keypad Enter key
            if (e.Key == Key.Return | e.Key == Key.Return)
            {
                await AdvanceToNextField(sender);
            }
        }
    }

    internal class ProjectInformationDateFieldButton : Button, IProjectInformationField
    {
        public static DependencyProperty FieldDisplayNameProperty = DependencyProperty.Register("FieldDisplayName", typeof(String), typeof(ProjectInformationDateFieldButton));
        public static DependencyProperty FieldDisplayNameStyleProperty = DependencyProperty.Register("FieldDisplayNameStyle", typeof(Style), typeof(ProjectInformationDateFieldButton));
        public static DependencyProperty FieldNameForegroundProperty = DependencyProperty.Register("FieldNameForeground", typeof(Brush), typeof(ProjectInformationDateFieldButton));
        public static DependencyProperty IsRequiredProperty = DependencyProperty.Register("IsRequired", typeof(Boolean), typeof(ProjectInformationDateFieldButton));
        public static DependencyProperty IsAnsweredProperty = DependencyProperty.Register("IsAnswered", typeof(Boolean), typeof(ProjectInformationDateFieldButton));
        public static DependencyProperty ImageStyleProperty = DependencyProperty.Register("ImageStyle", typeof(Style), typeof(ProjectInformationDateFieldButton));
        public static DependencyProperty ImageSourceProperty = DependencyProperty.Register("ImageSource", typeof(ImageSource), typeof(ProjectInformationDateFieldButton));
        public static DependencyProperty IncludeTimeProperty = DependencyProperty.Register("IncludeTime", typeof(Boolean), typeof(ProjectInformationDateFieldButton));
        public static DependencyProperty ImageColorProperty = DependencyProperty.Register("ImageColor", typeof(System.Windows.Media.Color), typeof(ProjectInformationDateFieldButton));

        public String FieldDisplayNameSaved { get; set; }

        private DateTime m_dtDateValue;
        public DateTime DateValue
        {
            get
            {
                return m_dtDateValue;
            }
            set
            {
                m_dtDateValue = value;
                // IsAnswered follows the date, so a required date button counts as answered only
                // when it holds a value other than MinValue.
                this.IsAnswered = (m_dtDateValue != DateTime.MinValue);
            }
        }

        public System.Windows.Media.Color ImageColor
        {
            get
            {
                return (System.Windows.Media.Color)this.GetValue(ImageColorProperty);
            }
            set
            {
                this.SetValue(ImageColorProperty, value);
            }
        }

        public String FieldDisplayName
        {
            get
            {
                return (String)this.GetValue(FieldDisplayNameProperty);
            }
            set
            {
                this.SetValue(FieldDisplayNameProperty, value);
            }
        }

        public Style FieldDisplayNameStyle
        {
            get
            {
                return (Style)this.GetValue(FieldDisplayNameStyleProperty);
            }
            set
            {
                this.SetValue(FieldDisplayNameStyleProperty, value);
            }
        }

        public Brush FieldNameForeground
        {
            get
            {
                return (Brush)this.GetValue(FieldNameForegroundProperty);
            }
            set
            {
                this.SetValue(FieldNameForegroundProperty, value);
            }
        }

        public Boolean IncludeTime
        {
            get
            {
                return (Boolean)this.GetValue(IncludeTimeProperty);
            }
            set
            {
                this.SetValue(IncludeTimeProperty, value);
            }
        }

        public Boolean IsRequired
        {
            get
            {
                return (Boolean)this.GetValue(IsRequiredProperty);
            }
            set
            {
                this.SetValue(IsRequiredProperty, value);
            }
        }

        public Boolean IsAnswered
        {
            get
            {
                return (Boolean)this.GetValue(IsAnsweredProperty);
            }
            set
            {
                this.SetValue(IsAnsweredProperty, value);
            }
        }

        public Style ImageStyle
        {
            get
            {
                return (Style)this.GetValue(ImageStyleProperty);
            }
            set
            {
                this.SetValue(ImageStyleProperty, value);
            }
        }

        public ImageSource ImageSource
        {
            get
            {
                return (ImageSource)this.GetValue(ImageSourceProperty);
            }
            set
            {
                this.SetValue(ImageSourceProperty, value);
            }
        }
    }
}
