/*
 * Shows a question's differs-breakout subquestions as a row of unit images in
 * wrapPanelUnitWithAnswer, with the answers of the selected one shown below by a single
 * StepsQuestionMultichoiceControl in wrapPanelAnswerList. The constructor only stores its inputs,
 * and Initialize must be called afterwards to build the UI. RefreshQuestionAnswers asks
 * ConfigurationHelper for each subquestion's answer list, keeps the lists in _answersForBreakouts,
 * and adds one image per subquestion. UpdateSelectedBreakoutQuestions then marks the selected
 * image and refreshes the shared answer control. Left mouse down and up on an unlocked unit image
 * switches the breakout, focus handlers keep one image drawn as focused, and events from the inner
 * controls are raised again to this control's subscribers.
 */
using ZALDETIA.CommonLibrary;
using WeltaRia.BusinessLogic;
using WeltaRia.CommonUI;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Threading;
using Size = System.Windows.Size;
using System.Collections.ObjectModel;

namespace WeltaRia.DECGraphic.Steps.Questions
{
    using Point = System.Windows.Point;
    public partial class StepsDiffersMultiChoiceUnitWithAnswer : System.Windows.Controls.UserControl
    {
        #region Variables

        /// <summary>
        /// Parent question whose SubQuestions are the breakouts, and which the Question property
        /// returns.
        /// </summary>
        private QuestionInformation _currentQuestion = null;
        /// <summary>
        /// Passed by ref to ConfigurationHelper.LoadImageBackground, together with the localized
        /// path below, so any value the helper stores carries over to later subquestions.
        /// </summary>
        private string _imagesFolderPath = string.Empty;
        private string _imagesLocalizedFolderPath = string.Empty;

        private CombinedProductSelectionAndDECConfiguration _configInfo = null;
        /// <summary>
        /// Starts null and is passed by ref to ConfigurationHelper.RefreshQuestionAnswers for every
        /// subquestion, so the helper can set it once and reuse it.
        /// </summary>
        private Favorites _favorites = null;
        private NumericDisplayParameters _numericDisplayParameters = null;
        /// <summary>
        /// Both dimension flags are only passed on to ConfigurationHelper.RefreshQuestionAnswers
        /// and to the inner multichoice control.
        /// </summary>
        private bool _callWidthDimensionUsesDiffersBreakout = false;
        private bool _callHeightDimensionUsesDiffersBreakout = false;
        private ProductTreeInfo _productTree = null;
        private QuestionSectionInformation _productSelectionSection;
        /// <summary>
        /// Last pointer position accepted by wrapPanelUnitWithAnswer_MouseMove; moves of one unit
        /// or less from it are ignored.
        /// </summary>
        private Point _mousePosition;

        /// <summary>
        /// Starts null and is passed by ref to LoadImageBackground, so the same image list is
        /// shared across subquestions.
        /// </summary>
        private System.Windows.Forms.ImageList _staticImages = null;

        #endregion

        #region Model/View Variables

        private ComputedSizeInformation _computedSizeInformation;
        /// <summary>
        /// Image under a left mouse down. A click switches breakout only when the mouse up comes
        /// from this same image, and MouseLeave or mouse up clears it.
        /// </summary>
        private ISelectedAnswerWPF _mouseDownImage = null;
        /// <summary>
        /// Image currently drawn as focused, or null; UnfocusImage resets it.
        /// </summary>
        private BaseAnswerControlWPF _currentlyFocusedImage = null;
        #endregion

        #region Events

        /// <summary>
        /// These events are raised with this control as sender, after the inner controls raise
        /// their own.
        /// </summary>
        public event DiffersBreakoutSelectedEventHandler DiffersBreakoutSelected;
        public event SelectAnswerEventHandler SelectAnswer;
        public event PreviewAnswerDrawingEventHandler PreviewAnswerDrawing;
        public event QuoteClonedEventHandler QuoteCloned;
        public event AnswerListLostFocusEventHandler AnswerListLostFocus;

        #endregion

        #region  Constructor

        /// <summary>
        /// Only loads the XAML; no answers or images exist until the full constructor's caller runs
        /// Initialize.
        /// </summary>
        public StepsDiffersMultiChoiceUnitWithAnswer()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Merges the given dictionaries before anything else so their styles are in this.Resources
        /// when Initialize passes the merged dictionaries to the helpers and to the answer control.
        /// </summary>
        public StepsDiffersMultiChoiceUnitWithAnswer(QuestionInformation question,
                                                      int selectedBreakoutIndex,
                                                      CombinedProductSelectionAndDECConfiguration configInfo,
                                                      ProductTreeInfo productTree,
                                                      ComputedSizeInformation computedSizeInformation,
                                                      NumericDisplayParameters numericDisplayParameters,
                                                      bool callWidthDimensionUsesDiffersBreakout,
                                                      bool callHeightDimensionUsesDiffersBreakout,
                                                      QuestionSectionInformation productSelectionSection,
                                                      StepsQuestionDisplayType displayType,
                                                      Collection<System.Windows.ResourceDictionary> mergedDictionary,
                                                      ZALDETIA.CommonLibrary.Quotation.clsQuotation clonedQuote,
                                                      CustomerPricingOutput currentCustomerPricing,
                                                      DimensionList tipToTipDimensionList,
                                                      WindowGroupCloneSnapshot windowGroupCloneSnapshot,
                                                      WeltaRia.Data.IAppDataAccess clonedDataAccess,
                                                      bool doPriceDiffs,
                                                      List<Guid> selectedImageIDs,
                                                      List<QuestionSectionInformation> questionSections,
                                                      System.Windows.Window parentWindow): this()
        {
            if (mergedDictionary != null)
            {
                foreach (System.Windows.ResourceDictionary resourceDictionary in mergedDictionary)
                {
                    this.Resources.MergedDictionaries.Add(resourceDictionary);
                }
            }

            _currentQuestion = question;
            _configInfo = configInfo;
            _selectedBreakoutIndex = selectedBreakoutIndex;
            _computedSizeInformation = computedSizeInformation;
            _productTree = productTree;
            _numericDisplayParameters = numericDisplayParameters;
            _callWidthDimensionUsesDiffersBreakout = callWidthDimensionUsesDiffersBreakout;
            _callHeightDimensionUsesDiffersBreakout = callHeightDimensionUsesDiffersBreakout;
            _productSelectionSection = productSelectionSection;
            _questionDisplayType = displayType;
            _clonedQuote = clonedQuote;
            _currentCustomerPricing = currentCustomerPricing;
            _tipToTipDimensionList = tipToTipDimensionList;
            _windowGroupCloneSnapshot = windowGroupCloneSnapshot;
            _clonedDataAccess = clonedDataAccess;
            _doPriceDiffs = doPriceDiffs;
            _selectedImageIDs = selectedImageIDs;
            _questionSections = questionSections;
            _parentWindow = parentWindow;
        }

        #endregion

        /// <summary>
        /// Must be called once after construction; the UI stays empty until then.
        /// </summary>
        public void Initialize()
        {
            RefreshQuestionAnswers();
        }

        #region Dictionaries

        /// <summary>
        /// Answer lists keyed by each subquestion's DiffersBreakoutIndex.
        /// UpdateSelectedBreakoutQuestions reads them by position i, together with SubQuestions[i]
        /// and wrap panel child i, so the nth subquestion must have breakout index n.
        /// </summary>
        private Dictionary<int, BreakoutAnswersInfo> _answersForBreakouts;

        // The index of the subquestion currently selected.
        private int _selectedBreakoutIndex;

        #endregion

        #region Drawing

        /// <summary>
        /// Does nothing beyond clearing the unit panel when the question has no differs-breakout
        /// subquestions; the answer panel then stays empty.
        /// </summary>
        private void RefreshQuestionAnswers()
        {
            wrapPanelUnitWithAnswer.Children.Clear();

            BaseAnswerControlWPF actualImage = null;
            bool loadImages = false;
            List<BaseAnswerControlWPF> answerList = null;

            if (_currentQuestion.HasDiffersBreakoutQuestions)
            {
                _answersForBreakouts = new Dictionary<int, BreakoutAnswersInfo>();
                // Captures the caller's culture so LoadImageBackground can apply it when loading
                // localized images.
                ThreadCultureParameters threadCultureParameters = new ThreadCultureParameters
                {
                    ThreadCulture = Thread.CurrentThread.CurrentCulture,
                    ThreadUICulture = Thread.CurrentThread.CurrentUICulture
                };

                //get the subquestions//
                foreach (QuestionInformation subquestion in _currentQuestion.SubQuestions)
                {
                    // Stays null unless price differences are requested, so the answer controls
                    // only show predicted prices when _doPriceDiffs is set.
                    AnswerPredictionParameters answerPredicionParameters = null;
                    if (_doPriceDiffs)
                    {
                        //setup the answerPrediction parameters here for answercontrols to display the prediction
                        answerPredicionParameters = new AnswerPredictionParameters()
                        {
                            CurrentAnswerPricing = _currentCustomerPricing,
                            Question = subquestion,
                            TipToTipDimensions = _tipToTipDimensionList,
                            WindowGroupSnapShot = _windowGroupCloneSnapshot,
                            DataAccess = _clonedDataAccess,
                            DoCustomerPricingDifferences = _doPriceDiffs,
                            SelectedImageIDs = _selectedImageIDs
                        };
                    }

                    // Builds the answer controls for this subquestion and sets actualImage and
                    // loadImages as outputs; when actualImage is non-null it becomes the source of
                    // this subquestion's unit image.
                    answerList = ConfigurationHelper.RefreshQuestionAnswers(subquestion,
                                                                            out actualImage,
                                                                            _configInfo,
                                                                            null,
                                                                            ref _favorites,
                                                                            _numericDisplayParameters,
                                                                            _callWidthDimensionUsesDiffersBreakout,
                                                                            _callHeightDimensionUsesDiffersBreakout,
                                                                            _productTree,
                                                                            _productSelectionSection,
                                                                            out loadImages,
                                                                            this.Resources.MergedDictionaries,
                                                                            answerPredicionParameters,
                                                                            _clonedQuote, _questionSections, AnswerControl_QuoteCloned, true,
                                                                            _configInfo.ConfiguratorAppConfig.StepProductImageSize, _configInfo.ConfiguratorAppConfig.StepAnswerImageSmallSize);

                    // Add throws if two subquestions share a DiffersBreakoutIndex. The true flag
                    // marks that the answer images have not yet been loaded by the answer control.
                    _answersForBreakouts.Add(subquestion.DiffersBreakoutIndex, new BreakoutAnswersInfo(true, answerList));

                    AnswerControlWPF unitSelectionImage = null;

                    if (actualImage != null)
                    {
                        // Cloned so the unit image is a separate control from the one in the
                        // answer list, then given its background; the cast throws if the helper
                        // returned another BaseAnswerControlWPF type.
                        unitSelectionImage = ((AnswerControlWPF)actualImage).Clone();
                        ConfigurationHelper.LoadImageBackground(null, new List<BaseAnswerControlWPF> { unitSelectionImage }, subquestion.BrandID, threadCultureParameters, _configInfo, ref _staticImages, ref _imagesFolderPath, ref _imagesLocalizedFolderPath, false);
                    }
                    else
                    {
                        // Blank image used when the subquestion has no current answer image, so
                        // every subquestion still gets a unit image.
                        unitSelectionImage = new AnswerControlWPF(_configInfo, false, true, null, null, null, null);
                    }

                    unitSelectionImage.SetOverallSize(_configInfo.ConfiguratorAppConfig.StepAnswerImageSmallSize, false);
                    // A visual indicator of "A" is shown as "A:".
                    unitSelectionImage.SetUnitDescriptor(subquestion.DiffersVisualIndicator + ":");
                    // Clears the pressed state when the pointer leaves before release; see
                    // AnswerControl_MouseLeave.
                    unitSelectionImage.MouseLeave += new MouseEventHandler(AnswerControl_MouseLeave);
                    wrapPanelUnitWithAnswer.Children.Add(unitSelectionImage);
                    // Links the image back to its subquestion; the mouse and focus handlers read
                    // it to find the breakout index and lock state.
                    unitSelectionImage.AlternateQuestionSource = subquestion;

                    unitSelectionImage.ApplyDictionaryStylesForUnitSelectionAnswer(this.Resources.MergedDictionaries);

                    // We have to call this so that the images get the correct bg and borders.
                    unitSelectionImage.AfterAddedToUI(_computedSizeInformation);

                    // Only unlocked hard-stop subquestions get the hard-stop icon.
                    if (!subquestion.IsLocked && subquestion.StopType == StopTypeEnum.HardStop)
                    {
                        unitSelectionImage.AddIcon(ImageTypes.HardStop, null);
                    }
                }

                // Selects _selectedBreakoutIndex, initially the index given to the constructor,
                // and passes true so DiffersBreakoutSelected reports this as the initial load.
                UpdateSelectedBreakoutQuestions(true);
            }
        }

        /// <summary>
        /// Passes on quote-cloned events from answer controls created by ConfigurationHelper,
        /// keeping the original sender.
        /// </summary>
        private void AnswerControl_QuoteCloned(object sender, QuoteClonedEventArgs e)
        {
            if (null != QuoteCloned)
            {
                QuoteCloned(sender, e as QuoteClonedEventArgs);
            }
        }

        /// <summary>
        /// Moving off the pressed image cancels the click, so a release elsewhere does not switch
        /// breakouts. Moving off the focused image sends focus to textNoItemFocused, which is made
        /// focusable just for this and reset by its LostFocus handler.
        /// </summary>
        private void AnswerControl_MouseLeave(object sender, MouseEventArgs e)
        {
            if (_mouseDownImage == sender)
            {
                if (_mouseDownImage.AlternateQuestionSource != null && !_mouseDownImage.AlternateQuestionSource.IsLocked)
                {
                    _mouseDownImage.DisplayAsUnpressed();
                }
                _mouseDownImage = null;
            }

            if (_currentlyFocusedImage == sender)
            {
                textNoItemFocused.Focusable = true;
                textNoItemFocused.Focus();
            }
        }


        /// <summary>
        /// No range check. An index with no matching child leaves every unit unselected and the
        /// answer list unchanged.
        /// </summary>
        public void SelectBreakoutQuestion(int breakoutIndex)
        {
            _selectedBreakoutIndex = breakoutIndex;
            UpdateSelectedBreakoutQuestions(false);
        }

        /// <summary>
        /// Updates all the breakoutQuestionControls with the current selection.
        /// </summary>
        private void UpdateSelectedBreakoutQuestions(bool fromInitialLoad)
        {
            // Children were added in subquestion order, so child i is the unit for subquestion i.
            // With three subquestions and index 1, children 0 and 2 are deselected and child 1 is
            // selected, and its answers fill the shared control.
            for (int i = 0; i < _answersForBreakouts.Keys.Count; i++)
            {
                AnswerControlWPF unit = (AnswerControlWPF)wrapPanelUnitWithAnswer.Children[i];
                if (i == _selectedBreakoutIndex)
                {
                    QuestionInformation unitQuestion = _currentQuestion.SubQuestions[i];

                    StepsQuestionMultichoiceControl answerBreakoutControl;

                    // The answer control is created and wired once, on the first selection; later
                    // selections reuse it and only refresh its content.
                    if (wrapPanelAnswerList.Children == null || wrapPanelAnswerList.Children.Count == 0)
                    {
                        answerBreakoutControl = new StepsQuestionMultichoiceControl(_productSelectionSection, _configInfo, unitQuestion,
                                                               _numericDisplayParameters, _productTree, _computedSizeInformation, true, _questionDisplayType == StepsQuestionDisplayType.MultiChoiceSmallIcons, this.Resources.MergedDictionaries, _parentWindow);
                        answerBreakoutControl.AnswerListLostFocus += new AnswerListLostFocusEventHandler(MultiChoiceControl_AnswerListLostFocus);
                        answerBreakoutControl.PreviewAnswerDrawing += new PreviewAnswerDrawingEventHandler(MultiChoiceControl_PreviewAnswerDrawing);
                        answerBreakoutControl.SelectAnswer += new SelectAnswerEventHandler(MultiChoiceControl_SelectAnswer);
                        answerBreakoutControl.QuoteCloned += new QuoteClonedEventHandler(MultiChoiceControl_QuoteCloned);
                        
                        wrapPanelAnswerList.Children.Add(answerBreakoutControl);
                    }
                    else
                    {
                        answerBreakoutControl = (StepsQuestionMultichoiceControl)wrapPanelAnswerList.Children[0];
                    }
                    
                    BreakoutAnswersInfo answers = _answersForBreakouts[i];
                    // LoadImages is true the first time a breakout is shown, so its answer images
                    // load then. The entry is stored back with false below, so showing the same
                    // breakout again does not reload them.
                    answerBreakoutControl.RefreshQuestionAnswers(unitQuestion, answers.NewAnswers, answers.LoadImages
                                                                 , _clonedQuote,
                                         _currentCustomerPricing,
                                         _tipToTipDimensionList,
                                        _windowGroupCloneSnapshot,
                                        _clonedDataAccess,
                                        _doPriceDiffs,
                                        _selectedImageIDs,
                                         _questionSections
                                        );

                    _answersForBreakouts[i] = new BreakoutAnswersInfo(false, answers.NewAnswers);

                    unit.Selected = true;

                    // Raised once per call, only for the selected index.
                    if (DiffersBreakoutSelected != null)
                    {
                        DiffersBreakoutSelected(this, new DiffersBreakoutSelectedEventArgs(i, fromInitialLoad));
                    }
                }
                else
                {
                    unit.Selected = false;
                }
            }
        }

        /// <summary>
        /// Passes on quote-cloned events from the shared multichoice control, keeping its sender.
        /// </summary>
        private void MultiChoiceControl_QuoteCloned(object sender, QuoteClonedEventArgs e)
        {
            if (null != QuoteCloned)
            {
                QuoteCloned(sender, e as QuoteClonedEventArgs);
            }
        }

        /// <summary>
        /// Raises the event again with this control as sender.
        /// </summary>
        private void MultiChoiceControl_AnswerListLostFocus(object sender, EventArgs e)
        {
            if (AnswerListLostFocus != null)
            {
                AnswerListLostFocus(this, e);
            }
        }

        private void MultiChoiceControl_PreviewAnswerDrawing(object sender, PreviewAnswerDrawingEventArgs e)
        {
            if (PreviewAnswerDrawing != null)
            {
                PreviewAnswerDrawing(this, e);
            }
        }

        /// <summary>
        /// Always returns true, whether or not anyone handles SelectAnswer.
        /// </summary>
        private bool MultiChoiceControl_SelectAnswer(object sender, SelectAnswerEventArgs e)
        {
            if (SelectAnswer != null)
            {
                SelectAnswer(this, e);
            }

            return true;
        }
        #endregion

        #region Events

        /// <summary>
        /// Makes textNoItemFocused unfocusable again once focus leaves it, so it takes focus only
        /// when MouseLeave sends it there.
        /// </summary>
        private void textNoItemFocused_LostFocus(object sender, RoutedEventArgs e)
        {
            textNoItemFocused.Focusable = false;
        }


        /// <summary>
        /// Switch between the differs breakouts by selecting the images from the WrapPanel
        /// at the top, or by clicking on the breakout from above
        /// </summary>
        private void wrapPanelUnitWithAnswer_MouseUp(object sender, MouseButtonEventArgs e)
        {
            // Only the left button presses or releases unit images; other buttons leave
            // _mouseDownImage unchanged.
            if (e.ChangedButton == System.Windows.Input.MouseButton.Left)
            {
                // If the 'source' is the mouse down image then we switch panels.
                // Otherwise it means that the user have started pressing the image (mouse down)
                // then decided otherwise, so we do not switch panels.
                if (e.Source == _mouseDownImage)
                {
                    QuestionInformation alternateQuestionSource = _mouseDownImage.AlternateQuestionSource;

                    // A click on the info link opens the answer info and does not switch
                    // breakouts.
                    if (_mouseDownImage.IsMouseOverInfoLinkImage())
                    {
                        ConfigurationHelper.OnClickAnswerInfoLink(_mouseDownImage.AnswerTag, _currentQuestion, _configInfo, _parentWindow);
                    }
                    else
                        if (alternateQuestionSource != null && !alternateQuestionSource.IsLocked)
                        {
                            // Switches using the subquestion's own breakout index, which must
                            // equal its position for UpdateSelectedBreakoutQuestions to select it.
                            _selectedBreakoutIndex = alternateQuestionSource.DiffersBreakoutIndex;
                            UpdateSelectedBreakoutQuestions(false);
                        }
                }

                // The pressed look is removed on every left release, including one over a
                // different element.
                if (_mouseDownImage != null)
                {
                    if (_mouseDownImage.AlternateQuestionSource != null && !_mouseDownImage.AlternateQuestionSource.IsLocked)
                    {
                        _mouseDownImage.DisplayAsUnpressed();
                    }
                }
                _mouseDownImage = null;
            }
        }

        /// <summary>
        /// Prepare for the 'select breakout' event by saving the reference to the image
        /// that is currently being pressed down.
        /// </summary>
        private void wrapPanelUnitWithAnswer_MouseDown(object sender, MouseButtonEventArgs e)
        {
            if (e.ChangedButton == System.Windows.Input.MouseButton.Left)
            {
                // When the source is not an answer image, _mouseDownImage becomes null and the
                // following mouse up switches nothing.
                ISelectedAnswerWPF mouseDownImage = e.Source as ISelectedAnswerWPF;
                _mouseDownImage = mouseDownImage;

                if (mouseDownImage != null && _mouseDownImage.AlternateQuestionSource != null && !_mouseDownImage.AlternateQuestionSource.IsLocked)
                {
                    mouseDownImage.DisplayAsPressed();
                }
            }
        }

        private void wrapPanelUnitWithAnswer_MouseMove(object sender, MouseEventArgs e)
        {
            // Only answer images get focus from mouse movement.
            if (e.Source is BaseAnswerControlWPF)
            {
                BaseAnswerControlWPF focusedImageControl = (BaseAnswerControlWPF)e.Source;

                // Determine if mouse has moved. This is done to check if this MouseMove event
                // is being run as a result of moving the Mouse or by a Focus changing.
                Point currentPoint = System.Windows.Input.Mouse.GetPosition(this);

                // With a last position of (10,10), a point of (10.5,11) gives deltas 0.5 and 1 and
                // is ignored, while (12,10) gives 2 and is taken as real movement.
                double deltaX = currentPoint.X - _mousePosition.X;
                double deltaY = currentPoint.Y - _mousePosition.Y;

                if (Math.Abs(deltaX) > 1 || Math.Abs(deltaY) > 1)
                {
                    _mousePosition = currentPoint;

                    // Focus goes only to enabled images of unlocked subquestions that are not
                    // already focused.
                    if (focusedImageControl.AlternateQuestionSource != null && !focusedImageControl.AlternateQuestionSource.IsLocked && focusedImageControl != null
                        && focusedImageControl.IsEnabled 
                        && focusedImageControl != _currentlyFocusedImage)
                    {
                        focusedImageControl.SetFocus();
                    }
                }
            }
        }

        /// <summary>
        /// Any focus inside the panel that is not an answer image clears the focus look from the
        /// previous image.
        /// </summary>
        private void wrapPanelUnitWithAnswer_GotFocus(object sender, RoutedEventArgs e)
        {
            BaseAnswerControlWPF focusedImageControl = e.Source as BaseAnswerControlWPF;

            if (focusedImageControl == null)
            {
                if (_currentlyFocusedImage != null)
                {
                    UnfocusImage((BaseAnswerControlWPF)_currentlyFocusedImage);
                    _currentlyFocusedImage = null;
                }
                return;
            }
            // When the image sits in a Border, the border is scrolled into view so its frame is
            // visible too.
            if (focusedImageControl.Parent != null && focusedImageControl.Parent is Border)
            {
                ((Border)focusedImageControl.Parent).BringIntoView();
            }
            else
            {
                focusedImageControl.BringIntoView();
            }

            // Focusing the same image again does nothing more.
            if (_currentlyFocusedImage == focusedImageControl)
            {
                return;
            }

            if (_currentlyFocusedImage != null)
            {
                UnfocusImage((BaseAnswerControlWPF)_currentlyFocusedImage);
            }

            _currentlyFocusedImage = focusedImageControl;
            _currentlyFocusedImage.DisplayAsFocused();
        }

        /// <summary>
        /// Also clears _currentlyFocusedImage, so callers need not reset it.
        /// </summary>
        private void UnfocusImage(BaseAnswerControlWPF answerControl)
        {
            answerControl.DisplayAsUnfocused();
            _currentlyFocusedImage = null; 
        }

        /// <summary>
        /// AnswerListLostFocus is raised for every lost-focus event that bubbles up from the panel,
        /// before the focused image is cleared.
        /// </summary>
        private void wrapPanelUnitWithAnswer_LostFocus(object sender, RoutedEventArgs e)
        {
            if (AnswerListLostFocus != null)
            {
                AnswerListLostFocus(this, new EventArgs());
            }
            if (e.Source == _currentlyFocusedImage)
            {
                UnfocusImage(_currentlyFocusedImage);
            }
        }

        #endregion

        #region Fields

        public QuestionInformation Question
        {
            get
            {
                return _currentQuestion;
            }
        }

        /// <summary>
        /// Changed by SelectBreakoutQuestion or by clicking a unit image.
        /// </summary>
        public int SelectedBreakoutIndex
        {
            get
            {
                return _selectedBreakoutIndex;
            }
        }

        #endregion


        #region
        /// <summary>
        /// Set only by the full constructor; these values are passed on to ConfigurationHelper and
        /// to the shared multichoice control on every refresh.
        /// </summary>
        private StepsQuestionDisplayType _questionDisplayType;
        private ZALDETIA.CommonLibrary.Quotation.clsQuotation _clonedQuote;
        private WeltaRia.BusinessLogic.CustomerPricingOutput _currentCustomerPricing;
        private DimensionList _tipToTipDimensionList;
        private WindowGroupCloneSnapshot _windowGroupCloneSnapshot;
        private WeltaRia.Data.IAppDataAccess _clonedDataAccess;
        private bool _doPriceDiffs;
        private List<Guid> _selectedImageIDs;
        private List<QuestionSectionInformation> _questionSections;
        private System.Windows.Window _parentWindow;
        #endregion
    }
}
