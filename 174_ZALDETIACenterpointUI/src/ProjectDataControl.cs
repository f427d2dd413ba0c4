using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using DorroTo.ZALDETIACalendarControl;
using WeltaRia.ProgrammingPoints;
using System.Threading;
using System.Globalization;

namespace ZALDETIA.CenterpointUI
{
    /// <summary>
    /// Use this user control to display the project configuration and data and acquire data from it to transfer
    /// to a project data object.
    /// 
    /// Use by setting the ProjectConfig, ProjectInfo, and Quote before displaying. 
    /// The ProjectDataChanged event will be fired when the data changes and can taken advantage of if needed.
    /// 
    /// </summary>
    public class ProjectDataControl : System.Windows.Forms.UserControl
    {
        private const int LEFT_COL_LBL_X = 12;      // left column Label x
        private const int LEFT_COL_BOX_X = 325;     // left column textbox x
        private const int RIGHT_COL_LBL_X = 507;    // right column Label x
        private const int RIGHT_COL_BOX_X = 820;    // right column textbox x
        private const int VERT_SPACER = 26;         // y offset distance between items
        /// <summary>
        /// This is the slot number at which layout switches to the right column; a note counts as
        /// three slots.
        /// </summary>
        private const int NEW_COLUMN = 23;          // new column after this number
        private const int INITIAL_Y = 6;            // initial y position

        private int m_iCurLblY;                     // current y position counter, for label
        private int m_iCurBoxY;                     // current y position counter, for textbox
        /// <summary>
        /// Extra slots taken by notes, two per note.
        /// </summary>
        private int m_iCompensator;                 // Account for additional labels not counted
        private bool m_bRightColumnStarted;         // has layout moved to the right column?

        private bool m_bUpdating;                   // In updates, we do not want to fire changed events.

        private readonly Size LBL_SIZE = new Size(307, 13);     // default label size
        private readonly Size BOX_SIZE = new Size(174, 20);     // default control size
        private readonly Size NOTE_SIZE = new Size(174, 72);    // default note size

        private Dictionary<int, Label> m_dictLabels = new Dictionary<int, Label>();
        private Dictionary<int, Control> m_dictControlBoxes = new Dictionary<int, Control>();

        private bool m_bReqLblVis = false;                      // does a required label exist?
        private ProjectConfigQuestionList m_oQsConfig = null;

        private float m_fScaleFactorX;
        private float m_fScaleFactorY;

        private int m_iLeftColLabel_X;
        private int m_iLeftColTextbox_X;
        private int m_iRightColLabel_X;
        private int m_iRightColTextbox_X;
        private int m_iVerticalSpacer;
        private int m_iInitial_Y;
        private Size m_sizeLabel;
        private Size m_sizeBox;
        private Size m_sizeNote;

        private System.ComponentModel.IContainer components = null;

        #region Constructors & Destructors
        public ProjectDataControl()
        {
            InitializeComponent();
        }

        public ProjectDataControl(clsApplicationObject appObject, CommonLibrary.Quotation.clsQuotation quote, AProgrammingPoints programmingPoints)
        {
            InitializeComponent();

            AppObject = appObject;

            if (AppObject != null)
            {
                // During a preload an empty question list is used, so no questions are drawn.
                if (!programmingPoints.RunningPreload)
                    m_oQsConfig = AppObject.ProjectQuestions;
                else
                    m_oQsConfig = new ProjectConfigQuestionList();
            }

            Quote = quote;

            if (quote != null && quote.ProjectInfo != null)
            {
                ProjectInfo = quote.ProjectInfo;

                // The opportunity ID is copied only when the project has none and the quote's
                // opportunity has an ID that is neither empty nor "-1".
                if (AppObject != null && AppObject.AppConfig != null &&
                    AppObject.AppConfig.ProjectLevelDataForOpportunities &&
                    string.IsNullOrEmpty(ProjectInfo.OpportunityID) && quote.Opportunity != null &&
                    !string.IsNullOrEmpty(quote.Opportunity.ID) && quote.Opportunity.ID != "-1")
                {
                    ProjectInfo.OpportunityID = quote.Opportunity.ID;
                }
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion

        #region Component Designer generated code
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ProjectDataControl));
            this.SuspendLayout();
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Name = "ProjectDataControl";
            this.ResumeLayout(false);
        }
        #endregion

        #region Setup Control Code
        /// <summary>
        /// Builds the full control presentation in the window 
        /// </summary>
        private void SetupControls()
        {
            // Rebuilding starts from an empty form and empty maps, because IDs already in the maps
            // are skipped when adding.
            this.Controls.Clear();
            m_dictLabels.Clear();
            m_dictControlBoxes.Clear();

            // do setup
            m_iCurLblY = m_iInitial_Y;
            m_iCurBoxY = m_iInitial_Y;
            m_iCompensator = 0;
            m_bRightColumnStarted = false;
            int iTabIndex = 0;//this will control the tabIndex of the dynamically created UIs.

            // foreach Quesstion found in the Project Config
            foreach (ProjectConfigQuestion configQuestion in m_oQsConfig)
            {

                //Retrieve teh associated Answer to the configQuestion
                ProjectAnswer projQ = null;
                // With no answers yet, projQ stays null and the business logic decides whether to
                // create one.
                if (ProjectInfo.Answers.Count > 0)
                {
                    projQ = ProjectInfo.Question(configQuestion.ID);
                }
                // This is read before QuestionShouldBeAdded, which may replace projQ through ref.
                // Only an answer that was null here and created by that call is appended below.
                bool bAnswerAdded = projQ == null;
                // -1 is passed when there is no quote.
                var segmentation =  (Quote != null) ? Quote.BusinessSegment : -1; 
                if (ProjectsDataControlBusinessLogic.QuestionShouldBeAdded(configQuestion, ref projQ, segmentation))
                {
                    Label curLabel = new Label();
                    if (!m_dictLabels.ContainsKey(configQuestion.ID))
                    {
                        // Build Label
                        curLabel = BuildLabel();
                        curLabel.Text = configQuestion.Display;
                        if (configQuestion.Required)
                        {
                            curLabel.Text = "*" + curLabel.Text;
                            m_bReqLblVis = true;
                        }
                        m_dictLabels.Add(configQuestion.ID, curLabel);
                        this.Controls.Add(curLabel);
                    }

                    // Build Controls
                    Control curControl = BuildControl(configQuestion, projQ);
                    if (bAnswerAdded && projQ != null)
                    {
                        //Add all Created answers to the ProjectInfo so that they are saved
                        //to avoid tracking them on Save()
                        ProjectInfo.Answers.Add(projQ);
                    }

                    //Set the TabIndex for the controls
                    curControl.TabIndex = iTabIndex++;

                    // Text and note boxes stay enabled but read-only so their text can still be
                    // selected and scrolled. Other controls are disabled.
                    if (configQuestion.Deleted || configQuestion.ReadOnly || ReadOnly)
                    {
                        switch (configQuestion.QuestionType)
                        {
                            case ProjectQuestionType.FreeText:
                                ((TextBox)curControl).ReadOnly = true;
                                curControl.BackColor = SystemColors.Control;
                                break;
                            case ProjectQuestionType.Notes:
                                ((RichTextBox)curControl).ReadOnly = true;
                                curControl.BackColor = SystemColors.Control;
                                break;
                            default:                                 // comboboxes and date pickers
                                curControl.Enabled = false;
                                break;
                        }
                    }

                    if (!m_dictControlBoxes.ContainsKey(configQuestion.ID))
                    {
                        m_dictControlBoxes.Add(configQuestion.ID, curControl);
                        this.Controls.Add(curControl);
                    }
                }
            }

            // add required label at the end, ensuring its always on the lower left
            if (m_bReqLblVis)
            {
                // Built with BuildLabel so it takes the next slot after the last question.
                Label curLabel = BuildLabel();
                curLabel.Text = "*Question requires an answer";
                this.Controls.Add(curLabel);
            }
        }

        /// <summary>
        /// Builds a label for the questions based on qyestion number
        /// </summary>
        private Label BuildLabel()
        {
            // are we in the new column?
            bool isNewlyAdded = (m_dictLabels.Count + m_iCompensator + 1) >= NEW_COLUMN;
            Label curLabel = new Label();
            Point p = new Point();

            // The label and box Y go back to the top for the first label whose running slot count
            // reaches NEW_COLUMN, even when a note makes the count jump past it.
            // The X test uses >=, so every later label stays in the right column. With no notes,
            // questions 1 to 22 fill the left column and question 23 starts the right one at the
            // top.
            if (isNewlyAdded && !m_bRightColumnStarted)
            {
                m_iCurLblY = m_iInitial_Y;
                m_iCurBoxY = m_iInitial_Y;
                m_bRightColumnStarted = true;
            }

            p.Y = m_iCurLblY;
            p.X = m_iLeftColLabel_X;

            if (isNewlyAdded)
                p.X = m_iRightColLabel_X;

            curLabel.Location = p;
            curLabel.Size = m_sizeLabel;

            return curLabel;
        }

        /// <summary>
        /// Function to create a control for input
        /// </summary>
        /// <param name="configQuestion">Configuration Question for lookup</param>
        /// <param name="projQ"></param>
        /// <returns>New control</returns>
        private Control BuildControl(ProjectConfigQuestion configQuestion, ProjectAnswer projQ)
        {
            // are we in the new column?
            bool isNewlyAdded = (m_dictControlBoxes.Count + m_iCompensator + 1) >= NEW_COLUMN;
            Point p = new Point();
            Control curControl = null;
            Size controlBoxSize = m_sizeBox;
            int vSpacing = m_iVerticalSpacer;
            switch (configQuestion.QuestionType)
            {
                // combobox
                case ProjectQuestionType.ComboBox:
                    curControl = new ComboBox();
                    // Items and the saved selection are set before the handler below is attached,
                    // so loading an answer raises no change.
                    SetupComboBoxAnswers((ComboBox)curControl, configQuestion.AvailableAnswers, projQ);
                    ((ComboBox)curControl).SelectedIndexChanged += comboBox_SelectedIndexChanged;
                    ((ComboBox)curControl).DropDownStyle = ComboBoxStyle.DropDownList;
                    break;
                // date picker
                case ProjectQuestionType.DatePicker:
                    curControl = new DatePicker();
                    ((DatePicker)curControl).DateChanged += datePicker_DateChanged;
                    ((DatePicker)curControl).EnableNoneButton(true);
                    ((DatePicker)curControl).EnableTodayButton(true);
                    SetUpDatePickerControlAnswer((DatePicker)curControl, projQ);
                    break;
                // note
                case ProjectQuestionType.Notes:
                    curControl = new RichTextBox();
                    ((RichTextBox)curControl).LostFocus += richTextBox_LostFocus;
                    ((RichTextBox)curControl).MaxLength = 2000;
                    // A note fills three layout slots, so two extra are counted toward NEW_COLUMN
                    // for every later label and control.
                    m_iCompensator += 2;
                    controlBoxSize = m_sizeNote;
                    // At 96 DPI this is 72 + 6 = 78 pixels, which is three normal rows of 26. That
                    // matches the two extra slots added to m_iCompensator above.
                    vSpacing = m_sizeNote.Height + m_iInitial_Y;    // offset entire size of the note, and add 6 to pad to next control
                    if (projQ != null && !String.IsNullOrEmpty(projQ.Answer))
                    {
                        curControl.Text = projQ.Answer;
                        curControl.Tag = projQ.Answer;
                    }
                    break;
                // textbox should be the default catch-all
                case ProjectQuestionType.FreeText:
                default:
                    curControl = new TextBox();
                    ((TextBox)curControl).LostFocus += textBox_LostFocus;
                    ((TextBox)curControl).MaxLength = 250;
                    if (projQ != null && !String.IsNullOrEmpty(projQ.Answer))
                    {
                        curControl.Text = projQ.Answer;
                        curControl.Tag = projQ.Answer;
                    }
                    break;
            }

            p.Y = m_iCurBoxY;
            p.X = m_iLeftColTextbox_X;

            if (isNewlyAdded)
                p.X = m_iRightColTextbox_X;

            curControl.Location = p;
            curControl.Size = controlBoxSize;
            curControl.TabIndex = m_dictControlBoxes.Count;
            
            // BuildLabel moves Y only back to the top of the right column, so a question's label
            // must be built before its control.
            // Advancing both counters here keeps them in step.
            m_iCurBoxY += vSpacing;
            m_iCurLblY += vSpacing;

            return curControl;
        }

        /// <summary>
        /// Setup date picker control with a date which is desired
        /// </summary>
        /// <param name="picker">The date picker</param>
        /// <param name="curProjQ">The desired date</param>
        private void SetUpDatePickerControlAnswer(DatePicker picker, ProjectAnswer curProjQ)
        {
            // TryParseExact leaves DateTime.MinValue when the text does not match MM/dd/yyyy, so
            // an unparseable answer shows as "None" like an empty one. A null curProjQ also shows
            // as "None".
            DateTime pickerDate = DateTime.MinValue;
            if (curProjQ != null && !String.IsNullOrEmpty(curProjQ.Answer))
            {
                DateTime.TryParseExact(curProjQ.Answer, "MM/dd/yyyy", CultureInfo.InvariantCulture, DateTimeStyles.None, out pickerDate);
            }
            picker.Value = pickerDate;
            // Tag stores the shown date so DateChanged can tell an edit from a reload.
            picker.Tag = picker.Value;
            if (pickerDate == DateTime.MinValue)
                picker.Text = "None";
        }

        /// <summary>
        /// Add the possible selected items to a combo box
        /// </summary>
        /// <param name="combo">The combo box</param>
        /// <param name="availableAnswers">The entire list of choices</param>
        /// <param name="curProjQ">The choice (if any)</param>
        private void SetupComboBoxAnswers(ComboBox combo, List<ProjectConfigAnswer> availableAnswers, ProjectAnswer curProjQ)
        {
            int answerIndex = 0;
            foreach (ProjectConfigAnswer answer in availableAnswers)
            {
                // A deleted choice is still listed when it is the saved answer, so the current
                // value stays visible.
                bool keepDeleted = (curProjQ != null && !String.IsNullOrEmpty(curProjQ.Answer) && curProjQ.Answer == answer.AnswerValue);
                if (!answer.Deleted | keepDeleted)
                {
                    if (!String.IsNullOrEmpty(answer.AnswerValue))
                    {
                        combo.Items.Add(answer.AnswerValue);

                        if (keepDeleted)
                        {
                            combo.SelectedIndex = answerIndex;
                            // Tag holds the last reported index. The change handler compares
                            // against it so events are raised only for real changes.
                            combo.Tag = answerIndex;
                        }
                        // This counts only the items actually added, so it matches the combo box
                        // index even when deleted or empty choices are skipped.
                        answerIndex++;
                    }
                }
            }
        }

        #endregion

        #region Control Holders

        /// <summary>
        /// Our Application Object and the physical project configuration with all the possible answers.
        /// </summary>
        public clsApplicationObject AppObject { get; set; }

        /// <summary>
        /// The project information that is shown on the control.  Set this before showing the control.
        /// </summary>
        public ProjectData ProjectInfo { get; set; }

        /// <summary>
        /// set new project configuration for drawing selectors
        /// </summary>
        public ProjectConfigQuestionList ProjectConfig
        {
            set
            {
                m_oQsConfig = value;
            }
        }

        /// <summary>
        /// The quote that is using the control.
        /// </summary>
        public clsQuotation Quote { get; set; }

        /// <summary>
        /// READ ONLY
        /// </summary>
        public bool ReadOnly { get; set; }
        public int OpenedHashCode { get; set; }

        #endregion

        #region Event Handler
        /// <summary>
        /// If any item in the window is dirty, pass the event up to this
        /// object notifying the parent.
        /// </summary>
        public event ProjectData.OnProjectDataChangedHandler ProjectDataChanged;
        #endregion

        #region public Methods
        /// <summary>
        /// The base size is 560 × 150 scaled by DPI. Height is 20 (60 when any question is
        /// required, for the footer) plus one spacer per slot, up to NEW_COLUMN. More than
        /// NEW_COLUMN slots doubles the width. At 96 DPI, 10 plain questions with none required
        /// give 20 + 10 × 26 = 280, so 560 × 280.
        /// </summary>
        public System.Drawing.Size PreferredSize()
        {
            Size prefSize = new Size(Convert.ToInt32(560 * m_fScaleFactorX), Convert.ToInt32(150 * m_fScaleFactorY));
            int prefColWidth = 0;           // Preferred column width if more than NEW_COLUMN
            int labelSize = 20;             // Height of Label
            int actualWritableQs = 0;       // Actual Questions is configurable

            // Find out the preferred size right now
            foreach (ProjectConfigQuestion configQ in m_oQsConfig)
            {
                if (!configQ.Deleted)
                {
                    actualWritableQs++;
                    // A note counts as three slots, as in BuildControl.
                    if (configQ.QuestionType == ProjectQuestionType.Notes) actualWritableQs += 2;
                    if (configQ.Required) m_bReqLblVis = true;
                }

            }
            // Add up all the vertical heights based on questions
            // this isn't perfect but works out in the end.
            if (m_bReqLblVis) labelSize *= 3;
            labelSize += (m_iVerticalSpacer * ((actualWritableQs < NEW_COLUMN) ? actualWritableQs : NEW_COLUMN));
            // If we have more than NEW_COLUMN, we need to compensate for an additional
            // column
            if (actualWritableQs > NEW_COLUMN)
                prefColWidth = 2 * prefSize.Width;

            // Set the horizontal and vertical sizes
            prefSize.Width = prefSize.Width < prefColWidth ? prefColWidth : prefSize.Width;
            prefSize.Height = prefSize.Height < labelSize ? labelSize : prefSize.Height;

            return prefSize;

        }
        #endregion

        #region Event Handlers

        private void datePicker_DateChanged(object sender, EventArgs e)
        {
            DatePicker picker = sender as DatePicker;

            if (picker != null)
            {
                // A picker with no Tag compares against DateTime.MinValue, the value that stands
                // for no date. Equals compares the boxed DateTime by value.
                if (!Equals(picker.Tag == null ? DateTime.MinValue : picker.Tag, picker.Value))
                {
                    picker.Tag = picker.Value;
                    ProcessAnswerChanged();
                }
            }
        }
        
        private void comboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            ComboBox combo = sender as ComboBox;

            if (combo != null)
            {
                // Tag holds a boxed int that Equals compares by value. A missing Tag counts as -1,
                // meaning no selection.
                if (!Equals(combo.Tag == null ? -1 : combo.Tag, combo.SelectedIndex))
                {
                    combo.Tag = combo.SelectedIndex;
                    ProcessAnswerChanged();
                }
            }
        }

        private void textBox_LostFocus(object sender, EventArgs e)
        {
            TextBox textBox = sender as TextBox;

            if (textBox != null)
            {
                // Text boxes report only when focus leaves and the text differs from the last
                // reported value, not on each keystroke.
                if (!Equals(textBox.Tag == null ? String.Empty : textBox.Tag, textBox.Text))
                {
                    textBox.Tag = textBox.Text;
                    ProcessAnswerChanged();
                }
            }
        }

        private void richTextBox_LostFocus(object sender, EventArgs e)
        {
            RichTextBox richTextBox = sender as RichTextBox;

            if (richTextBox != null)
            {
                if (!Equals(richTextBox.Tag == null ? String.Empty : richTextBox.Tag, richTextBox.Text))
                {
                    richTextBox.Tag = richTextBox.Text;
                    ProcessAnswerChanged();
                }
            }

        }

        private void ProcessAnswerChanged()
        {
            // DisplayProject sets m_bUpdating while it rebuilds, so a reload neither writes back
            // nor raises ProjectDataChanged from here.
            if (!m_bUpdating)
            {
                // Controls are written into ProjectInfo before the event so listeners see the
                // current answers.
                AcquireDirtyData(Quote);

                if (ProjectDataChanged != null)
                {
                    Guid id = (Quote != null) ? Quote.QuotationID : Guid.Empty;
                    ProjectDataChanged(ProjectInfo, id);
                }
            }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Indicates whether all the required fields are set.
        /// </summary>
        /// <returns>true if all entries that are required are completed.</returns>
        public bool AllRequiredAnswered()
        {
            bool bAllAnswered = true;

            // Iterates through the physical configuration questions.
            foreach (ProjectConfigQuestion configQ in m_oQsConfig)
            {
                //See if we have built physical boxes for this.
                if (m_dictControlBoxes.ContainsKey(configQ.ID))
                {
                    if (configQ.Required)
                    {
                        if (configQ.QuestionType == ProjectQuestionType.DatePicker)
                        {
                            bAllAnswered = ((DatePicker)m_dictControlBoxes[configQ.ID]).Value > DateTime.MinValue;
                        }
                        else
                        {
                            bAllAnswered = !String.IsNullOrEmpty(m_dictControlBoxes[configQ.ID].Text);
                        }
                    }
                }

                // Stops at the first required question without an answer; questions without a
                // control are skipped. A date counts as answered only above DateTime.MinValue, and
                // other controls need non-empty Text.
                if (!bAllAnswered) break;
            }

            return bAllAnswered;
        }

        /// <summary>
        /// Sets the dirty data for the ProjectInfo object.
        /// </summary>
        public void AcquireDirtyData(CommonLibrary.Quotation.clsQuotation quote)
        {
            foreach (int iQID in m_dictControlBoxes.Keys)
            {
                // Only questions with a built control are written, and only when ProjectInfo
                // already holds an answer for that ID.
                ProjectAnswer projQ = ProjectInfo.Question(iQID);

                if (projQ != null)
                {
                    ProjectConfigQuestion configQ = null;
                    // Every ID with a control came from this list, so configQ is expected to be
                    // found.
                    m_oQsConfig.GetQuestionByID(iQID, out configQ);
                    // Dates are stored as MM/dd/yyyy in the invariant culture, the format
                    // SetUpDatePickerControlAnswer parses. DateTime.MinValue is stored as an empty
                    // answer.
                    if (configQ.QuestionType == ProjectQuestionType.DatePicker)
                    {
                        if (((DatePicker)m_dictControlBoxes[iQID]).Value != DateTime.MinValue)
                        {
                            projQ.Answer =
                                ((DatePicker)m_dictControlBoxes[iQID]).Value.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture);
                        }
                        else
                        {
                            projQ.Answer = String.Empty;
                        }
                    }
                    else
                    {
                        projQ.Answer = m_dictControlBoxes[iQID].Text;
                    }
                }
            }

            if (quote != null)
            {
                // The quote takes this same ProjectInfo instance along with its ProjectID.
                quote.ProjectInfo = ProjectInfo;
                quote.ProjectID = ProjectInfo.ProjectID;
            }
        }

        public bool IsDirty()
        {
            // This also writes the control values into ProjectInfo and the quote before comparing.
            // The baseline comes from Initialize(true); without that call OpenedHashCode is 0.
            AcquireDirtyData(Quote);
            return (ProjectInfo.GetHashCode() != OpenedHashCode);
        }

        /// <summary>
        /// Sets the project to be displayed on the control.
        /// </summary>
        /// <param name="project">The project to display.</param>
        public void DisplayProject(ProjectData project)
        {
            ProjectInfo = project;
            m_bUpdating = true;
            Initialize(false);
            m_bUpdating = false;
        }

        public void Initialize(bool allowUpdate)
        {
            bool lockTaken = false;
            bool updatesOccurred = false;

            if (ProjectInfo == null || m_oQsConfig == null || AppObject == null) return;

            // Controls are built first; they are rebuilt below only if the lock state or the data
            // changed.
            SetupControls();

            //Go verify that there were no database updates done and if not take a lock.
            ProjectData pInfo = ProjectInfo;
            ProjectsDataControlBusinessLogic.CheckForUpdatesAndGetLock(ref pInfo, AppObject, allowUpdate, ref lockTaken, ref updatesOccurred);
            ProjectInfo = pInfo;

            // A quote with no project (-1) adopts the project ID set by the lock check.
            if (Quote != null && Quote.ProjectID == -1 && ProjectInfo.ProjectID != -1)
                Quote.ProjectID = ProjectInfo.ProjectID;

            //if the Lock has changed, we need to redraw the controls to take into account
            //lock or unlock them.
            bool bLockChange = (ReadOnly != lockTaken);
            // ReadOnly takes the lock result directly. A change needs a rebuild, because read-only
            // styling is applied only while building.
            ReadOnly = lockTaken;
            if (bLockChange || updatesOccurred) SetupControls();

            //If there are project updates, pass up an event.
            if (updatesOccurred && ProjectDataChanged != null)
            {
                Guid id = (Quote != null) ? Quote.QuotationID : Guid.Empty;
                ProjectDataChanged(ProjectInfo, id);
            }

            // The IsDirty baseline is taken only when updates are allowed, after any database
            // changes were merged.
            if (allowUpdate)
            {
                OpenedHashCode = ProjectInfo.GetHashCode();
            }

        }
        #endregion

        #region ScaleControl
        /// <summary>
        /// This is the only place the layout fields are set; until it runs they are all zero.
        /// </summary>
        protected override void ScaleControl(SizeF factor, BoundsSpecified specified)
        {
            base.ScaleControl(factor, specified);
            UIHelper.ScaleRemainingControls(this, factor);
            using (Graphics g = this.CreateGraphics())
            {
                // Scale is relative to 96 DPI. At 144 DPI the factor is 1.5, so the left box X
                // becomes 325 × 1.5 = 487.5, which Convert.ToInt32 rounds to the even 488. Row
                // spacing becomes 39.
                m_fScaleFactorX = g.DpiX / 96;
                m_fScaleFactorY = g.DpiY / 96;
            }

            // Set AutoScroll to true if there is any scaling, but beyond cross-platform scaling
            if (factor.Height > 1 || factor.Width > 1)
                this.AutoScroll = true;

            // update all dimensions
            m_iLeftColLabel_X = Convert.ToInt32(LEFT_COL_LBL_X * m_fScaleFactorX);
            m_iLeftColTextbox_X = Convert.ToInt32(LEFT_COL_BOX_X * m_fScaleFactorX);
            m_iRightColLabel_X = Convert.ToInt32(RIGHT_COL_LBL_X * m_fScaleFactorX);
            m_iRightColTextbox_X = Convert.ToInt32(RIGHT_COL_BOX_X * m_fScaleFactorX);
            m_iVerticalSpacer = Convert.ToInt32(VERT_SPACER * m_fScaleFactorY);
            m_iInitial_Y = Convert.ToInt32(INITIAL_Y * m_fScaleFactorY);

            // modify positional offsets with new scaling
            this.m_iCurLblY = m_iInitial_Y;
            this.m_iCurBoxY = m_iInitial_Y;
            m_sizeLabel = new Size(Convert.ToInt32(LBL_SIZE.Width * m_fScaleFactorX), Convert.ToInt32(LBL_SIZE.Height * m_fScaleFactorY));
            m_sizeBox = new Size(Convert.ToInt32(BOX_SIZE.Width * m_fScaleFactorX), Convert.ToInt32(BOX_SIZE.Height * m_fScaleFactorY));
            m_sizeNote = new Size(Convert.ToInt32(NOTE_SIZE.Width * m_fScaleFactorX), Convert.ToInt32(NOTE_SIZE.Height * m_fScaleFactorY));
        }
        #endregion
    }
}
