/*
 * Shows one question as a drop-down of answers and reports the user's choice to the host. The
 * constructor merges the caller's resources, copies the lock state, and sets the unit label,
 * Update Drawing icon and hard-stop icon. It then calls LoadAnswers, which fills the combo box and
 * preselects the current answer, or an inserted placeholder if there is none. The selection
 * handler raises SelectAnswer only when a real answer different from the remembered one is picked.
 * Clicking the icon raises UpdateDrawingClicked with the question and the unit IDs kept from
 * construction.
 */
using WeltaRia.BusinessLogic;
using WeltaRia.DECGraphic.DecGraphicResources;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace WeltaRia.DECGraphic.Steps.Questions
{
    public partial class StepsQuestionDropDown : UserControl
    {
        /// <summary>
        /// This event gets fired when a user selects a new answer in a drop down question.
        /// </summary>    
        public SelectAnswerEventHandler SelectAnswer;

        /// <summary>
        /// This event gets fired when the Update Drawing icon is clicked
        /// </summary>    
        public UpdateDrawingClickedEventHandler UpdateDrawingClicked;

        /// <summary>
        /// Remembers the answer last reported or preselected, so choosing the same item again
        /// raises no SelectAnswer.
        /// </summary>
        private AnswerTag _selectedAnswer;
        private QuestionInformation _currentQuestion;
        /// <summary>
        /// ID given to the placeholder answer added when the question is unanswered; the selection
        /// handler never reports an answer with this ID.
        /// </summary>
        private const int DUMMY_ANSWERID = -99999;
        /// <summary>
        /// Incremented on every selection change that reaches the handler, including the
        /// programmatic preselection and the placeholder, not only on newly reported answers.
        /// </summary>
        public int NumberAnswerKeyStrokes { get; set; }

        public QuestionInformation CurrentQuestion
        {
            get
            {
                return _currentQuestion;
            }
        }

        private List<Guid> _unitIDsToDisplay;

        /// <summary>
        /// Gets or sets a value indicating whether to mark the question as locked.  This property is stored as a DependecyProperty.
        /// </summary>    
        public bool IsQuestionLocked
        {
            get { return (bool)GetValue(StepsHelperMethods.IsQuestionLockedProperty); }
            set { SetValue(StepsHelperMethods.IsQuestionLockedProperty, value); }
        }

        public StepsQuestionDropDown()
        {
            InitializeComponent();
        }

        public void SetFocusToControl()
        {
            // The call returns at once; a pool thread waits about 100 ms and then focuses the
            // combo box on its UI thread through the dispatcher.
            System.Threading.ThreadPool.QueueUserWorkItem(a =>
            {
                System.Threading.Thread.Sleep(100);
                comboBoxQuestion.Dispatcher.Invoke((Action)(() =>
                {
                    comboBoxQuestion.Focus();
                }));
            });
        }

        /// <summary>
        /// A null mergedDictionary just adds no resources; LoadAnswers runs last, after the
        /// resources and visibilities are in place.
        /// </summary>
        public StepsQuestionDropDown(QuestionInformation question, NumericDisplayParameters numericDisplayParameters,
            AWindowGroup windowGroup, WeltaRia.BusinessLogic.MultiBrandDataAccess allDataAccess, Collection<ResourceDictionary> mergedDictionary, List<Guid> unitIDsToDisplay, bool InSelectedUnitMode)
            : this()
        {
            if (mergedDictionary != null)
            {
                foreach (ResourceDictionary resourceDictionary in mergedDictionary)
                    this.Resources.MergedDictionaries.Add(resourceDictionary);
            }

            _currentQuestion = question;
            IsQuestionLocked = _currentQuestion.IsLocked;
            _unitIDsToDisplay = unitIDsToDisplay;

            // TTP 44190 for Steps UI
            // The question label needs to display sometimes if we are in the unit mode, so we removed the check for multi-units.
            // The unit indicator needs to be hidden sometimes if we are in the unit mode.
            Visibility visibilityOfUpdateDrawingIcon = Visibility.Collapsed;

            if (String.IsNullOrWhiteSpace(_currentQuestion.DiffersVisualIndicator))
            {
                textBlockUnitLabel.Visibility = Visibility.Collapsed;
                textBlockUnitLabel.Text = "";
            }
            else
            {
                textBlockUnitLabel.Text = _currentQuestion.DiffersVisualIndicator + ":";
                textBlockUnitLabel.Visibility = Visibility.Visible;
                
                // The icon shows only when the indicator text is non-blank, the control is not in
                // selected-unit mode, and there is at least one unit ID; e.g. indicator "X", mode
                // false, 2 IDs gives Visible, while mode true gives Collapsed.
                if (!InSelectedUnitMode)
                {
                    if(unitIDsToDisplay != null && unitIDsToDisplay.Count > 0)
                    {
                        visibilityOfUpdateDrawingIcon = Visibility.Visible;
                    }

                }
            }
            imageUpdateDrawing.Visibility = visibilityOfUpdateDrawingIcon;



            // Hidden rather than Collapsed keeps the icon's layout space, so rows line up whether
            // or not a hard stop applies.
            if (!_currentQuestion.IsLocked && _currentQuestion.StopType == ZALDETIA.CommonLibrary.StopTypeEnum.HardStop)
            {
                imageHardStop.Visibility = Visibility.Visible;
            }
            else
            {
                imageHardStop.Visibility = Visibility.Hidden;
            }

            LoadAnswers(numericDisplayParameters, windowGroup, allDataAccess);
        }

        private void comboBoxQuestion_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            AnswerTag newSelectedAnswer = null;
            NumberAnswerKeyStrokes++;
            if (comboBoxQuestion.SelectedItem != null)
            {
                newSelectedAnswer = (AnswerTag)comboBoxQuestion.SelectedItem;

                // A null IntID reads as 0 here, so only the placeholder's -99999 is filtered out,
                // not answers lacking an ID.
                if (newSelectedAnswer != _selectedAnswer && newSelectedAnswer.IntID.GetValueOrDefault(0) != DUMMY_ANSWERID)
                {
                    if (SelectAnswer != null)
                    {
                        BaseAnswerControlWPF answerControl = new BaseAnswerControlWPF();
                        answerControl.AnswerTag = newSelectedAnswer;
                        SelectAnswer(this, new SelectAnswerEventArgs(answerControl, _currentQuestion, false));

                    }
                    _selectedAnswer = newSelectedAnswer;
                }
            }
        }

        #region Private Methods
        private void LoadAnswers(NumericDisplayParameters numericDisplayParameters, AWindowGroup windowGroup, WeltaRia.BusinessLogic.MultiBrandDataAccess allDataAccess)
        {
            AnswerTag correctAnswerTag;

            bool isBrowser = false;

            // The out parameter carries the answer already chosen for the question; null means it
            // has not been answered.
            List<AnswerTag> answers = BusinessLogicQandA.GetAnswersForQuestion(_currentQuestion, out correctAnswerTag, isBrowser, numericDisplayParameters, windowGroup, false, allDataAccess).ToList();

            comboBoxQuestion.DisplayMemberPath = "AnswerText";

            //If the question hasn't been answered yet - add a dummy "Empty" answer
            if (correctAnswerTag == null)
            {
                AnswerTag emptyAnswerTag = new AnswerTag();
                emptyAnswerTag.AnswerText = Strings.StepsEmptyDropDownAnswer;
                emptyAnswerTag.IntID = DUMMY_ANSWERID;
                emptyAnswerTag.UniqueIdentifier = Guid.Empty;

                // Putting the placeholder at index 0 shows it first and lets it stand in as the
                // preselected answer.
                answers.Insert(0, emptyAnswerTag);
                correctAnswerTag = emptyAnswerTag;
            }


            comboBoxQuestion.ItemsSource = answers;

            if (correctAnswerTag != null)
            {
                // _selectedAnswer is set before SelectedItem, so the selection change this causes
                // matches the remembered answer and reports nothing.
                _selectedAnswer = correctAnswerTag;
                comboBoxQuestion.SelectedItem = correctAnswerTag;
            }
        }
        #endregion

        private void imageUpdateDrawing_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // This event occurs when the Update Drawing "icon" is clicked
            if (UpdateDrawingClicked != null)
            {
                // Sends the unit ID list given at construction, which may be null.
                UpdateDrawingClicked(this, new UpdateDrawingClickedEventArgs(_currentQuestion, _unitIDsToDisplay));
            }
        }

    }
}
