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
    /// <summary>
    /// Interaction logic for StepsQuestionRadioButtons.xaml
    /// </summary>
    public partial class StepsQuestionRadioButtons : UserControl
    {
        private QuestionInformation _currentQuestion;

        public int NumberAnswerKeyStrokes { get; set; }

        /// <summary>
        /// This event gets fired when a user selects a new answer in a question.
        /// </summary>    
        public event SelectAnswerEventHandler SelectAnswer;

        /// <summary>
        /// This event gets fired when the Update Drawing icon is clicked
        /// </summary>    
        public UpdateDrawingClickedEventHandler UpdateDrawingClicked;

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

        public StepsQuestionRadioButtons()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Answers load last, after the lock and icon state are set.
        /// </summary>
        public StepsQuestionRadioButtons(QuestionInformation question, NumericDisplayParameters numericDisplayParameters,
            AWindowGroup windowGroup, WeltaRia.BusinessLogic.MultiBrandDataAccess allDataAccess, Collection<ResourceDictionary> mergedDictionary, List<Guid> unitIDsToDisplay, bool InUnitSelectionMode)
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
                // A zero-width column removes the gap left by the missing label; the star width
                // restores it when the label is present.
                colText.Width = new GridLength(0);      //Reduce the left margin space when the label is absent: TTP 45776
                textBlockUnitLabel.Text = "";
            }
            else
            {
                textBlockUnitLabel.Text = _currentQuestion.DiffersVisualIndicator + ":";
                textBlockUnitLabel.Visibility = Visibility.Visible;
                colText.Width = new GridLength(1, GridUnitType.Star);    //Provide the default margin when the label is present: TTP 45776

                // The redraw icon also needs unit mode off and a non-empty unit list.
                if (!InUnitSelectionMode)
                {
                    if(_unitIDsToDisplay != null && _unitIDsToDisplay.Count > 0)
                    {
                        visibilityOfUpdateDrawingIcon = Visibility.Visible;
                    }
                }
            }
            imageUpdateDrawing.Visibility = visibilityOfUpdateDrawingIcon;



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

        /// <summary>
        /// One radio button is built per answer, in the order the answers are returned. The button
        /// matching the current answer by reference starts checked.
        /// </summary>
        private void LoadAnswers(NumericDisplayParameters numericDisplayParameters, AWindowGroup windowGroup, WeltaRia.BusinessLogic.MultiBrandDataAccess allDataAccess)
        {
            AnswerTag correctAnswerTag;

            bool isBrowser = false;

            List<AnswerTag> answers = BusinessLogicQandA.GetAnswersForQuestion(_currentQuestion, out correctAnswerTag, isBrowser, numericDisplayParameters, windowGroup, false, allDataAccess).ToList();


            foreach (AnswerTag answer in answers)
            {
                RadioButton answerButton = new RadioButton();
                answerButton.Content = answer.AnswerText;
                answerButton.SetResourceReference(StyleProperty, "StepsAnswerRadioButton");

                // IsChecked is set before the Checked handler is attached, so the initial
                // selection neither reports an answer nor adds to the keystroke count.
                if (answer == correctAnswerTag)
                    answerButton.IsChecked = true;

                answerButton.Checked += new RoutedEventHandler(AnswerButton_Checked);
                // The answer object is stored in Tag so the Checked handler can recover it.
                answerButton.Tag = answer;

                wrapPanelQuestion.Children.Add(answerButton);
            }
        }

        /// <summary>
        /// Runs only when a button becomes checked; the button being unchecked is ignored, so each
        /// choice reports once.
        /// </summary>
        private void AnswerButton_Checked(object sender, RoutedEventArgs e)
        {            
            RadioButton rb = (RadioButton)sender;
            AnswerTag answer = (AnswerTag)rb.Tag;
            NumberAnswerKeyStrokes++;
            if (SelectAnswer != null)
            {
                BaseAnswerControlWPF answerControl = new BaseAnswerControlWPF();
                answerControl.AnswerTag = answer;
                SelectAnswer(this, new SelectAnswerEventArgs(answerControl, _currentQuestion, false));

            }

        }

        private void imageUpdateDrawing_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // This event occurs when the Update Drawing "icon" is clicked
            if (UpdateDrawingClicked != null)
            {
                UpdateDrawingClicked(this, new UpdateDrawingClickedEventArgs(_currentQuestion, _unitIDsToDisplay));
            }
        }

    }
}
