using WeltaRia.BusinessLogic;
using WeltaRia.DECGraphic.DecGraphicResources;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace WeltaRia.DECGraphic.Steps.Questions
{
    /// <summary>
    /// Interaction logic for StepsQuestionFreeText.xaml
    /// </summary>
    public partial class StepsQuestionFreeText : UserControl
    {
        /// <summary>
        /// Set once by the constructor; every handler reads it, so the parameterless constructor
        /// leaves a control whose handlers would fail on a null question.
        /// </summary>
        private QuestionInformation _currentQuestion;
        private CombinedProductSelectionAndDECConfiguration _configInfo;
        private int _currentConfigurationBrandID;
        public int NumberAnswerKeyStrokes { get; set; }
        /// <summary>
        /// Text captured on focus, so leaving the box only reports an answer when the text actually
        /// changed.
        /// </summary>
        private string _previousTextEntry;
        private const String FEATURE_SEARCH_BACKEND_NAME = "FeatureSearch_StdPK";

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

        public StepsQuestionFreeText()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Resources are merged before any other setup. The field values must be set before the
        /// visibility checks below, because those checks read them.
        /// </summary>
        public StepsQuestionFreeText(CombinedProductSelectionAndDECConfiguration configInfo, QuestionInformation currentQuestion,
            int currentConfigurationBrandID, Collection<ResourceDictionary> mergedDictionary,  List<Guid> unitIDsToDisplay, bool InSelectedUnitMode)
            : this()
        {
            if (mergedDictionary != null)
            {
                foreach (ResourceDictionary resourceDictionary in mergedDictionary)
                    this.Resources.MergedDictionaries.Add(resourceDictionary);
            }

            _configInfo = configInfo;
            _currentQuestion = currentQuestion;
            _currentConfigurationBrandID = currentConfigurationBrandID;
            _unitIDsToDisplay = unitIDsToDisplay;


            bool questionIsProductLabel = _currentQuestion.QuestionClass == WeltaRia.BusinessLogic.QuestionClass.ProductLabel;

            //Only text entry questions have the ObscureAnswer property.
            if (_currentQuestion.Question != null)
            {
                txtTextEntry.ObscureAnswer = _currentQuestion.Question.ObscureAnswer;
                txtTextEntry.ObscureAnswerCharacter = _currentQuestion.Question.ObscureAnswerCharacter;
            }
            else
            {
                txtTextEntry.ObscureAnswer = false;
            }           
            
            // The "answers differ" placeholder is never shown as editable text, so a user who
            // leaves the box unchanged does not submit it as an answer.
            txtTextEntry.ClearText = (_currentQuestion.AnswerText == Strings.AnswersDiffer) ? String.Empty : _currentQuestion.AnswerText;

            // Without a positive configured limit, input length is effectively unbounded; a limit
            // of zero or less counts as unset.
            int maxLength = int.MaxValue;
            //use room max length configured in config app
            if (_currentQuestion.QuestionClass == WeltaRia.BusinessLogic.QuestionClass.RoomComment &&
                _configInfo.ConfiguratorAppConfig.CommentRoomFieldLength > 0)
            {
                maxLength = _configInfo.ConfiguratorAppConfig.CommentRoomFieldLength;
            }

            txtTextEntry.MaxLength = maxLength;
            bool isUnlockedQuestion = !_currentQuestion.IsLocked;          
            // A product label question is always shown locked, even when the question itself is
            // not locked.
            IsQuestionLocked = !isUnlockedQuestion || questionIsProductLabel;

            // Check if the question is feature search qustion and it is a nomenclature brand. Display the tips under the answer entry control.
            if (_currentQuestion != null && _currentQuestion.Question != null && _currentQuestion.Question.BackendName == FEATURE_SEARCH_BACKEND_NAME &&
                ConfigurationSessionHelper.IsNomenclatureBrand(_configInfo, _currentConfigurationBrandID))
            {
                wrapPanelFeatureSearchTips.Visibility = Visibility.Visible;
            }
            else
            {
                wrapPanelFeatureSearchTips.Visibility = Visibility.Collapsed;
            }

            // TTP 44190 for Steps UI
            // The question label needs to display sometimes if we are in the unit mode, so we removed the check for multi-units.
            // The unit indicator needs to be hidden sometimes if we are in the unit mode.
            Visibility visibilityOfUpdateDrawingIcon = Visibility.Collapsed;

            // With no differs indicator, the label is emptied as well as collapsed, and the redraw
            // icon stays collapsed.
            if (String.IsNullOrWhiteSpace(_currentQuestion.DiffersVisualIndicator))
            {
                textBlockUnitLabel.Visibility = Visibility.Collapsed;
                textBlockUnitLabel.Text = "";
            }
            else
            {
                textBlockUnitLabel.Text = _currentQuestion.DiffersVisualIndicator + ":";
                textBlockUnitLabel.Visibility = Visibility.Visible;
                
                // The redraw icon needs a differs indicator, no selected-unit mode, and at least
                // one unit to redraw. A null or empty unit list keeps it hidden.
                if (!InSelectedUnitMode)
                {
                    if(_unitIDsToDisplay != null && _unitIDsToDisplay.Count > 0)
                    {
                        visibilityOfUpdateDrawingIcon = Visibility.Visible;
                    }
                }
            }
            imageUpdateDrawing.Visibility = visibilityOfUpdateDrawingIcon;



            // A locked question never shows the hard-stop marker. Hidden, unlike Collapsed, keeps
            // its space so rows stay aligned.
            if (isUnlockedQuestion && _currentQuestion.StopType == ZALDETIA.CommonLibrary.StopTypeEnum.HardStop)
            {
                imageHardStop.Visibility = Visibility.Visible;                
            }
            else
            {
                imageHardStop.Visibility = Visibility.Hidden;
            }
        } 

        /// <summary>
        /// Focus is set about 100 ms later from a pool thread, then marshalled back through the
        /// dispatcher, since the control may not be ready for focus yet. Invoke blocks the pool
        /// thread until the UI thread has run the call.
        /// </summary>
        public void SetFocusToControl()
        {
            System.Threading.ThreadPool.QueueUserWorkItem(a =>
            {
                System.Threading.Thread.Sleep(100);
                txtTextEntry.Dispatcher.Invoke((Action)(() =>
                {
                    txtTextEntry.Focus();
                }));
            });     
        }
        private void SetFocusToTextEntryField()
        {          
            this.txtTextEntry.SelectAll();
            Keyboard.Focus(this.txtTextEntry);
        }

        /// <summary>
        /// Enter submits only while the grid is visible, the box is enabled and the question is
        /// unlocked; other keys pass through untouched.
        /// </summary>
        private void txtTextEntry_KeyDown(object sender, KeyEventArgs e)
        {
            if (gridTextEntry.Visibility == Visibility.Visible && txtTextEntry.IsEnabled && _currentQuestion.IsLocked == false)
            {

                //1. Fire select answer event handler when Enter key is pressed
                if (e.Key == Key.Return || e.Key == Key.Return)
                {
                    NumberAnswerKeyStrokes++;
                    // A false result from the handler keeps focus in the box so the user can
                    // correct the entry. Marking the key handled stops Enter from reaching parent
                    // controls.
                    if (SelectAnswer != null && SelectAnswer(this, new SelectAnswerEventArgs(this.txtTextEntry.ClearText, _currentQuestion)) == false)
                        this.txtTextEntry.Focus();
                    e.Handled = true;
                }
            }
        }

        /// <summary>
        /// Fires even when Enter already submitted the same text, unless focus was regained in
        /// between; handlers may see one value twice.
        /// </summary>
        private void txtTextEntry_LostFocus(object sender, RoutedEventArgs e)
        {
            if (txtTextEntry.Text != _previousTextEntry)
            {
                // TTP 50497
                if (SelectAnswer != null)
                    SelectAnswer(this, new SelectAnswerEventArgs(this.txtTextEntry.ClearText, _currentQuestion));
            }
        }

        private void txtTextEntry_GotFocus(object sender, RoutedEventArgs e)
        {
            _previousTextEntry = txtTextEntry.Text;
        }

        /// <summary>
        /// Passes the question and its unit list so the handler knows which units to redraw.
        /// </summary>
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
