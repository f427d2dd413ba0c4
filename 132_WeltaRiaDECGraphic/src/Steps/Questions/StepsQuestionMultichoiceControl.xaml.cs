using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Collections.ObjectModel;
using WeltaRia.BusinessLogic;
using System.ComponentModel;
using System.Windows.Controls.Primitives;
using WeltaRia.Data;
using System.Threading;
using ZALDETIA.CommonLibrary;
using WeltaRia.DECGraphic.DecGraphicResources;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.DECGraphic.Steps.Questions
{
    using Point = System.Windows.Point;
  /// <summary>
  /// Interaction logic for StepsQuestionMultichoiceControl.xaml
  /// </summary>
  public partial class StepsQuestionMultichoiceControl : UserControl
  {
    private string _imagesFolderPath = String.Empty;
    private string _imagesLocalizedFolderPath = String.Empty;
    private QuestionSectionInformation _productSelectionSection = null;
    private CombinedProductSelectionAndDECConfiguration _configInfo = null;
    private ISelectedAnswerWPF _mouseDownImage = null;
    private BaseAnswerControlWPF _currentlyFocusedImage = null;
    private QuestionInformation _currentQuestion = null;
    private Favorites _favorites = null;
    private bool _callWidthDimensionUsesDiffersBreakout = false;
    private bool _callHeightDimensionUsesDiffersBreakout = false;
    private NumericDisplayParameters _numericDisplayParameters = null;
    private ComputedSizeInformation _computedSizeInformation = null;
    private ProductTreeInfo _productTree = null;

    private BackgroundWorker _imageLoadingBackgroundWorker = null;
    private System.Windows.Forms.ImageList _staticImages = null;
    
    private string _currentAnswerAutoCompleteString = null;
    private DateTime _lastAnswerAutoCompleteDate = DateTime.MinValue;

    private bool _inStepsConfigurator = false;
    private bool _useSmallImageSize = false;
    private Point _mousePosition = new Point();

    private System.Windows.Window _parentWindow = null;
    
    public event SelectAnswerEventHandler SelectAnswer;
    public event PageUpEventHandler PageUpAnswer;
    public event PageDownEventHandler PageDownAnswer;
    public event PreviewAnswerDrawingEventHandler PreviewAnswerDrawing;
    public event AnswerListLostFocusEventHandler AnswerListLostFocus;
    public event QuoteClonedEventHandler QuoteCloned;

    public int NumberNavKeyStrokes { get; set; }
    public int NumberAnswerKeyStrokes { get; set; }

    public bool IsQuestionLocked
    {
      get
      {
        return (bool)GetValue(StepsHelperMethods.IsQuestionLockedProperty);
      }
      set
      {
        SetValue(StepsHelperMethods.IsQuestionLockedProperty, value);
      }
    }
    
    public StepsQuestionMultichoiceControl()
    {
      InitializeComponent();    
    }

    public StepsQuestionMultichoiceControl(QuestionSectionInformation productSelectionSection, CombinedProductSelectionAndDECConfiguration configInfo,
      QuestionInformation currentQuestion, NumericDisplayParameters numericDisplayParameters, ProductTreeInfo productTree,
      ComputedSizeInformation computedSizeInformation, bool inStepsConfigurator, bool useSmallImageSize, 
      Collection<ResourceDictionary> mergedDictionary, System.Windows.Window parentWindow)
      : this()
    {
      if (mergedDictionary != null)
      {
        foreach (ResourceDictionary mergedDictEntry in mergedDictionary)
        {
          Resources.MergedDictionaries.Add(mergedDictEntry);
        }
      }

      _productSelectionSection = productSelectionSection;
      _configInfo = configInfo;
      _currentQuestion = currentQuestion;
      IsQuestionLocked = _currentQuestion.IsLocked;
      _numericDisplayParameters = numericDisplayParameters;
      _productTree = productTree;
      _computedSizeInformation = computedSizeInformation;
      _inStepsConfigurator = inStepsConfigurator;
      _useSmallImageSize = useSmallImageSize;
      _parentWindow = parentWindow;
    }

    /// <summary>
    /// New answers are provided when this control is used in the product tree
    /// The control will generate the answers if they are not supplied
    /// </summary>
    public void RefreshQuestionAnswers(QuestionInformation question, List<BaseAnswerControlWPF> newAnswers, bool loadImages, 
      ZALDETIA.CommonLibrary.Quotation.clsQuotation clonedQuote, CustomerPricingOutput currentCustomerPricing, DimensionList tipToTipDimensionList, 
      WindowGroupCloneSnapshot windowGroupCloneSnapshot, IAppDataAccess clonedDataAccess, bool doPriceDiffs, List<Guid> selectedImageIDs,
      List<QuestionSectionInformation> questionSections)
    {
      _currentQuestion = question;

      // Old tiles are cleared before new ones are added, so indexes in Children always match the
      // current answer list. Arrow-key and type-ahead navigation rely on this.
      wrapPanelMain.Children.Clear();

      BaseAnswerControlWPF childToFocusAfterLoading = null;

      bool noImages = false;

      // When the caller passes null answers they are built here. That call also fills
      // childToFocusAfterLoading, noImages and may load _favorites through the ref.
      if (newAnswers == null)
      {
        AnswerPredictionParameters parms = null;
        // Pricing parameters are built only when price differences are requested. Otherwise null
        // is passed and no price prediction is done.
        if (doPriceDiffs)
        {
          parms = new AnswerPredictionParameters()
          {
            CurrentAnswerPricing = currentCustomerPricing,
            Question = _currentQuestion,
            TipToTipDimensions = tipToTipDimensionList,
            WindowGroupSnapShot = windowGroupCloneSnapshot,
            DataAccess = clonedDataAccess,
            DoCustomerPricingDifferences = doPriceDiffs,
            SelectedImageIDs = selectedImageIDs
          };
        }

        int tipToTipImageSize = _configInfo.ConfiguratorAppConfig.StepAnswerImageSize;
        if (_useSmallImageSize)
        {
          tipToTipImageSize = _configInfo.ConfiguratorAppConfig.StepAnswerImageSmallSize;
        }

        newAnswers = ConfigurationHelper.RefreshQuestionAnswers(question, out childToFocusAfterLoading, _configInfo, null, ref _favorites,
          _numericDisplayParameters, _callWidthDimensionUsesDiffersBreakout, _callHeightDimensionUsesDiffersBreakout,
          _productTree, _productSelectionSection, out noImages, Resources.MergedDictionaries, parms, clonedQuote, questionSections,
          new QuoteClonedEventHandler(AnswerControl_QuoteCloned), true, _configInfo.ConfiguratorAppConfig.StepProductImageSize, tipToTipImageSize);
      }
      foreach (BaseAnswerControlWPF oAnswerControl in newAnswers)
      {
        // The favourites filter tile gets no MouseLeave handler, so the pressed and focus reset on
        // leave never applies to it.
        if (!(oAnswerControl is FilterMyFavoriteUserControl))
        {
          oAnswerControl.MouseLeave += new MouseEventHandler(oAnswerControl_MouseLeave);
        }

        wrapPanelMain.Children.Add(oAnswerControl);

        // The selected icon is added only when images are being loaded, so a refresh without
        // images leaves selected tiles unmarked.
        if (oAnswerControl.Selected && loadImages)
        {
          oAnswerControl.AddIcon(ImageTypes.SelectedAnswer, null);
        }
        oAnswerControl.AfterAddedToUI(_computedSizeInformation);
      }

      //don't do image loading if answers were not provided or no answers needed images loaded
      //if we don't do this, then the user may be trying to add this image to a drawing and find
      //that it fails because the image would still be loading
      if (newAnswers.Count > 0 && !noImages && loadImages)
      {
        //use a new background worker everytime we are loading images
        //for the purpose of the way we are doing a one-time load, we don't have to worry about the other existing created 
        //background worker's events running.
        //note that if an existing worker was still busy we will throw away the old attached event completed that would also create a new DEC logic instance
        //after the image loading is complete for a long running multichoice question
        //we would like to avoid creating  new DEC logic instance after the image loading is complete, because it creates too many new DEC logic instance
        bool allocateBackgroundWorker = false;
        // A worker is reused only when it exists and is idle. A busy one is detached from DoWork
        // and replaced, so this call never throws on RunWorkerAsync of a busy worker. The old
        // worker keeps running its current load.
        if (_imageLoadingBackgroundWorker == null)
        {
          allocateBackgroundWorker = true;
        }
        else if (_imageLoadingBackgroundWorker.IsBusy)
        {
          //get rid of the old one, to prevent DEC logic instance from creating after the image loading if the worker was busy
          _imageLoadingBackgroundWorker.DoWork -= new DoWorkEventHandler(ImageLoadingBackgroundWorker_DoWork);
          allocateBackgroundWorker = true;
        }
        if (allocateBackgroundWorker)
        {
          _imageLoadingBackgroundWorker = new BackgroundWorker();
          _imageLoadingBackgroundWorker.WorkerSupportsCancellation = true;
          _imageLoadingBackgroundWorker.DoWork += new DoWorkEventHandler(ImageLoadingBackgroundWorker_DoWork);
        }
        // The culture is read here on the UI thread because the worker thread cannot see it. Both
        // culture and UI culture are passed, since number formatting and localized resources
        // depend on them separately.
        ThreadCultureParameters threadCultureParms = new ThreadCultureParameters { ThreadCulture = Thread.CurrentThread.CurrentCulture, ThreadUICulture = Thread.CurrentThread.CurrentUICulture };
        // Argument order is fixed: answers, brand id, culture parameters, overlay repository.
        // DoWork reads the first three by index, so reordering them here breaks the casts there.
        _imageLoadingBackgroundWorker.RunWorkerAsync(new object[] {newAnswers, question.BrandID, 
          threadCultureParms, _configInfo.ProdNodeImageOverlayRepository});
      }
    }

    private void AnswerControl_QuoteCloned(object sender, QuoteClonedEventArgs e)
    {
      if (QuoteCloned != null)
      {
        QuoteCloned(sender, e);
      }
    }

    private void ImageLoadingBackgroundWorker_DoWork(object sender, DoWorkEventArgs e)
    {
      BackgroundWorker worker = (BackgroundWorker)sender;
      object[] parameters = (object[])e.Argument;
      List<BaseAnswerControlWPF> answerControls = (List<BaseAnswerControlWPF>)parameters[0];
      Int32 brandId = (int)parameters[1];
      ThreadCultureParameters threadCultureParmsFromMainThread = (ThreadCultureParameters)parameters[2];

      //thread in threadpool is still in the culture that was used in the previous or init run,
      //set the current localize value to be the same as the main thread
      ConfigurationHelper.LoadImageBackground(worker, answerControls, brandId, 
        threadCultureParmsFromMainThread, _configInfo, ref _staticImages, ref _imagesFolderPath, ref _imagesLocalizedFolderPath, true);
      
      //no question to focus after images loaded, that would be too confusing for reading the does not apply scenario
    }

    public void RemoveAnswers()
    {
      if (wrapPanelMain.Children != null && wrapPanelMain.Children.Count > 0)
      {
        // Only AnswerControlWPF tiles are unhooked. Other BaseAnswerControlWPF types keep their
        // MouseLeave handler attached.
        foreach (UIElement oUIElement in wrapPanelMain.Children)
        {
          if (oUIElement is AnswerControlWPF)
          {
            ((AnswerControlWPF)oUIElement).MouseLeave -= new MouseEventHandler(oAnswerControl_MouseLeave);
          }
        }
      }
    }
    
    private void oAnswerControl_MouseLeave(object sender, MouseEventArgs e)
    {
      //if mouse leaves image or is released after clicking the increment or decrement nav button, display as unpressed
      if (_mouseDownImage == sender)
      {
        if (_currentQuestion != null && !_currentQuestion.IsLocked)
        {
          _mouseDownImage.DisplayAsUnpressed();
        }
        _mouseDownImage = null;
      }

      // Focus is moved to the hidden text block so that the answer loses keyboard focus. The text
      // block is made focusable only for this moment. Its LostFocus turns that off again, so Tab
      // cannot reach it otherwise.
      if (_currentlyFocusedImage == sender)
      {
        //when last answer was focused and mouse leaves that answer need to set focus back to the container (otherwise if focus is not unfocus, focus will stay at the answer and tiggering Lost_Focus event for the container)
        textNoItemFocused.Focusable = true;
        textNoItemFocused.Focus();
      }
    }

    private void wrapPanelMain_KeyDown(object sender, KeyEventArgs e)
    {
      switch (e.Key)
      {
        case Key.Left:
        case Key.Up:
        case Key.Right:
        case Key.Down:
          // Arrows are marked handled even when nothing moves, as long as the question is
          // unlocked. On a locked question they are left unhandled so a parent can use them.
          if ((_currentQuestion != null && !_currentQuestion.IsLocked))
          {
            if (_currentlyFocusedImage != null)
            {
              NumberNavKeyStrokes++;
              int currentIndex = wrapPanelMain.Children.IndexOf(_currentlyFocusedImage);
              //key up/down = move focus up or down
              //key left/up = move focus left
              if (currentIndex > -1)
              {
                Point zeroPoint = new Point(0, 0);
                Point curFocusPoint = _currentlyFocusedImage.TranslatePoint(zeroPoint, wrapPanelMain);

                BaseAnswerControlWPF tryFocusImage = null;
                // Left and Right step through Children order and skip disabled tiles. At either
                // end the focus stays where it is, with no wrap-around.
                if (e.Key == Key.Left)
                {
                  // previous image
                  while (currentIndex > 0 && tryFocusImage == null)
                  {
                    tryFocusImage = (BaseAnswerControlWPF)wrapPanelMain.Children[--currentIndex];
                    if (!tryFocusImage.IsEnabled)
                      tryFocusImage = null;
                  }
                }
                else if (e.Key == Key.Right)
                {
                  // next image
                  while (currentIndex < wrapPanelMain.Children.Count - 1 && tryFocusImage == null)
                  {
                    tryFocusImage = (BaseAnswerControlWPF)wrapPanelMain.Children[++currentIndex];
                    if (!tryFocusImage.IsEnabled)
                      tryFocusImage = null;
                  }
                }
                else if (e.Key == Key.Up || e.Key == Key.Down)
                {
                  // Set tryFocusImage to the control in the previous or next row (directly beneath or
                  // above) the row that the current control belongs to.  If there is no image there, look
                  // at left and right images to find the one closest to the current control's column.
                  int lastIndex = wrapPanelMain.Children.Count - 1;
                  int direction = e.Key == Key.Up ? -1 : 1;
                  int index = currentIndex + direction;
                  while (index >= 0 && index <= lastIndex)
                  {
                    BaseAnswerControlWPF i = (BaseAnswerControlWPF)wrapPanelMain.Children[index];
                    if (i.IsEnabled)
                    {
                      Point point = i.TranslatePoint(zeroPoint, wrapPanelMain);
                      
                      //item is in row above or below
                      if (point.X == curFocusPoint.X)
                      {
                        //item is in same column as curFocusPoint
                        tryFocusImage = i;
                        break;
                      }
                      else if (tryFocusImage == null && point.Y != curFocusPoint.Y)
                      {
                        //first item we have found that is in an adjacent row to current control
                        tryFocusImage = i;
                      }
                      //else point.Y = curFocusPoint.Y (item is in the same row), continue looking for
                      //item in a column to the left or right of the current item
                    }
                    index += direction;
                  }
                }
                if (tryFocusImage != null)
                {
                  tryFocusImage.SetFocus();
                }
              }
            }
            e.Handled = true;
            break;
          }
          else
          {
            break;
          }
        case Key.Space:
        case Key.Return:
          if ((_currentQuestion != null && !_currentQuestion.IsLocked) && _currentlyFocusedImage != null)
          {
            NumberAnswerKeyStrokes++;
            
            if (SelectAnswer != null)
            {
              SelectAnswer(this, new SelectAnswerEventArgs(_currentlyFocusedImage, _currentQuestion, false));
            }
            e.Handled = true;
            break;
          }
          else
          {
            break;
          }
        // PageUp and PageDown stay unhandled so the key goes on to the parent question list after
        // the event is raised.
        case Key.PageUp:
          //pageup, pagedown does not apply to steps configurator
          if (!_inStepsConfigurator)
          {
            NumberNavKeyStrokes++;
            if (PageUpAnswer != null)
            {
              PageUpAnswer(this, new EventArgs());
              //not handled is true so that after this event propigates to the parent, the question list box will handle the key up event
            }
          }
          break;
        case Key.PageDown:
          //pageup, pagedown does not apply to steps configurator
          if (!_inStepsConfigurator)
          {
            NumberNavKeyStrokes++;
            if (PageDownAnswer != null)
            {
              PageDownAnswer(this, new EventArgs());
              //not handled is true so that after this event propigates to the parent, the question list box will handle the key up event
            }
          }
          break;
        default:
          //handle custom key strokes which are for selecting multiple items without ctrl
          if (!Keyboard.IsKeyDown(Key.LeftCtrl) && !Keyboard.IsKeyDown(Key.RightCtrl) &&
            !Keyboard.IsKeyDown(Key.LeftAlt) && !Keyboard.IsKeyDown(Key.RightAlt))
          {
            if ((e.Key >= Key.D0 && e.Key <= Key.D9) || (e.Key >= Key.NumPad0 && e.Key <= Key.NumPad9) || //key 0.....key9
              (e.Key >= Key.A && e.Key <= Key.Z)) //key A ......key Z
            {
              DateTime currentDate = DateTime.Now;
              string characterTyped = null;
              if (e.Key >= Key.A && e.Key <= Key.Z)
                characterTyped = e.Key.ToString();
              else
              {
                switch (e.Key)
                {
                  case Key.D0:
                  case Key.NumPad0:
                    characterTyped = "0";
                    break;
                  case Key.D1:
                  case Key.NumPad1:
                    characterTyped = "1";
                    break;
                  case Key.D2:
                  case Key.NumPad2:
                    characterTyped = "2";
                    break;
                  case Key.D3:
                  case Key.NumPad3:
                    characterTyped = "3";
                    break;
                  case Key.D4:
                  case Key.NumPad4:
                    characterTyped = "4";
                    break;
                  case Key.D5:
                  case Key.NumPad5:
                    characterTyped = "5";
                    break;
                  case Key.D6:
                  case Key.NumPad6:
                    characterTyped = "6";
                    break;
                  case Key.D7:
                  case Key.NumPad7:
                    characterTyped = "7";
                    break;
                  case Key.D8:
                  case Key.NumPad8:
                    characterTyped = "8";
                    break;
                  case Key.D9:
                  case Key.NumPad9:
                    characterTyped = "9";
                    break;
                }
              }
              
              //if the character typed is within 5 seconds of the last character typed, add onto the previously typed value
              if (!string.IsNullOrEmpty(_currentAnswerAutoCompleteString) && _lastAnswerAutoCompleteDate != DateTime.MinValue && _lastAnswerAutoCompleteDate.AddSeconds(5) >= currentDate)
                _currentAnswerAutoCompleteString += characterTyped;
              else
                _currentAnswerAutoCompleteString = characterTyped;

              _lastAnswerAutoCompleteDate = currentDate;

              bool doAutoSearch = true;
              //if the currently focused item fits the text refine to, don't move the focus
              if (_currentlyFocusedImage != null && !string.IsNullOrEmpty(_currentlyFocusedImage.AnswerTextForAutoComplete) && _currentlyFocusedImage.AnswerTextForAutoComplete.StartsWith(_currentAnswerAutoCompleteString, StringComparison.InvariantCultureIgnoreCase))
              {
                doAutoSearch = false;
              }

              if (doAutoSearch)
              {
                //loop through answers in this question looking for a match, move the focus to each match
                foreach (BaseAnswerControlWPF answer in wrapPanelMain.Children)
                {
                  if (answer.IsEnabled && !string.IsNullOrEmpty(answer.AnswerTextForAutoComplete) && answer.AnswerTextForAutoComplete.StartsWith(_currentAnswerAutoCompleteString, StringComparison.InvariantCultureIgnoreCase))
                  {
                    answer.SetFocus();
                    e.Handled = true;
                  }
                }
              }
            }
          }
          break;
      }
    }

    private void wrapPanelMain_MouseUp(object sender, System.Windows.Input.MouseButtonEventArgs e)
    {
      if (e.ChangedButton == MouseButton.Left)
      {
        // A click selects only when press and release happen on the same tile. A drag from one
        // tile to another selects nothing.
        if (e.Source == _mouseDownImage)
        {
          if (_mouseDownImage.IsMouseOverInfoLinkImage() == true)
          {
            ConfigurationHelper.OnClickAnswerInfoLink(_mouseDownImage.AnswerTag, _currentQuestion, _configInfo, _parentWindow);
          }
          else if (_currentQuestion != null && !_currentQuestion.IsLocked)
          {
            bool canSelectAnswer = true;
            // The favourites filter tile is only selectable when the user has favourites.
            // Favourites are fetched once and cached in _favorites. With none, a message is shown
            // and selection is skipped.
            if (_mouseDownImage.AnswerTag.TreeNode != null && _mouseDownImage.AnswerTag.TreeNode.NodeType == TreeNodeType.FilterMyFavorite &&
              _configInfo.CenterpointApplicationObject != null)
            {
              Favorites filterMyFavorites = null;
              if (_favorites == null)
              {
                _favorites = _configInfo.CenterpointApplicationObject.DataAccess.GetAllUserFavorites(_configInfo.CenterpointApplicationObject.User.UserID, false, true);
              }
              filterMyFavorites = ConfigurationSessionHelper.FilteringMyFavorites(_favorites, _configInfo);

              //if my favorites do not contain favorites, they do not exist; therefore, we will let them know it doesn't exist and then bail out of the interface
              if (filterMyFavorites == null || filterMyFavorites.Count == 0)
              {
                ZALDETIAMessageBox msgBox = new ZALDETIAMessageBox(String.Format(DecGraphicResources.Strings.YouCurrentlyHaveNoFavorites, _configInfo.CenterpointApplicationObject.AppConfig.MyFavoritesName), DecGraphicResources.Strings.NoneAvailable, System.Windows.Forms.MessageBoxButtons.OK);
                msgBox.ShowDialog();
                canSelectAnswer = false;
              }
            }

            if (canSelectAnswer)
            {
              if (SelectAnswer != null)
              {
                SelectAnswer(this, new SelectAnswerEventArgs(_mouseDownImage, _currentQuestion, false));
              }
            }
          }
        }
        // The pressed look is always cleared on a left release, even when no selection happened,
        // and _mouseDownImage is reset so the next release cannot reuse it.
        if (_mouseDownImage != null && _currentQuestion != null && !_currentQuestion.IsLocked)
        {
          _mouseDownImage.DisplayAsUnpressed();
        }
        _mouseDownImage = null;
      }
    }

    private void wrapPanelMain_MouseDown(object sender, System.Windows.Input.MouseButtonEventArgs e)
    {
      if (e.ChangedButton == MouseButton.Left)
      {
        ISelectedAnswerWPF image = e.Source as ISelectedAnswerWPF;
        // A null value here means the press was not on an answer tile, and MouseUp will then
        // select nothing.
        _mouseDownImage = image;  //note: _mouseDownImage could be null
        if ((_currentQuestion != null && !_currentQuestion.IsLocked) && image != null)
        {
          ((ISelectedAnswerWPF)_mouseDownImage).DisplayAsPressed();
        }
      }
    }

    /// <summary>
    /// If the mouse position input event changed, focus is set to the mouse 
    /// event's source and the drawing preview if question is configured so
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void wrapPanelMain_MouseMove(object sender, MouseEventArgs e)
    {
      if(e.Source is BaseAnswerControlWPF ) 
      {     
        BaseAnswerControlWPF AnswerControlSource = (BaseAnswerControlWPF)e.Source;
        //only perform mouse move events when a discernable position change
        Point mousePositionNew = Mouse.GetPosition(this);
        double diffX = (mousePositionNew.X - _mousePosition.X);
        double diffY = (mousePositionNew.Y - _mousePosition.Y);
        if((Math.Abs(diffX) > 1) || (Math.Abs(diffY) > 1))
        {
          _mousePosition =  mousePositionNew;
          if ((_currentQuestion != null && !_currentQuestion.IsLocked) &&
            AnswerControlSource != null &&
            AnswerControlSource.IsEnabled == true)
          {
            if (AnswerControlSource != _currentlyFocusedImage)
            {
              AnswerControlSource.SetFocus();
            }

            // A preview is raised only for tiles that are not already selected, so hovering the
            // current answer does not redraw it.
            if (_currentQuestion != null && _currentQuestion.EnableDrawingPreview && !AnswerControlSource.Selected)
            {
              if(PreviewAnswerDrawing != null) 
              {
                PreviewAnswerDrawing(this, new PreviewAnswerDrawingEventArgs(AnswerControlSource, _currentQuestion));
              }
            }
          }
        }
      }
    }

    private void wrapPanelMain_GotFocus(object sender, RoutedEventArgs e)
    {
      BaseAnswerControlWPF newFocusedImage = e.Source as BaseAnswerControlWPF;
      // Focus landing on something that is not an answer, such as the hidden text block, clears
      // the focused tile so that no tile keeps its focused look.
      if (newFocusedImage == null)
      {
        if (_currentlyFocusedImage != null)
        {
          UnfocusImage(_currentlyFocusedImage);
          _currentlyFocusedImage = null;
        }
        return;
      }

      //bring item into view of scroll viewer
      if (newFocusedImage.Parent != null && newFocusedImage.Parent is Border)
      { 
        ((Border)newFocusedImage.Parent).BringIntoView(); 
      }
      else
      { 
        //this should never happen unless we set the answer size to exceed the parent container size
        newFocusedImage.BringIntoView(); 
      }

      // Focusing the same tile again is a no-op after scrolling, which avoids restyling it.
      if (_currentlyFocusedImage == newFocusedImage)
      {
        return;
      }

      if (_currentlyFocusedImage != null)
      {
        UnfocusImage(_currentlyFocusedImage);
      }

      _currentlyFocusedImage = newFocusedImage;
      
      _currentlyFocusedImage.DisplayAsFocused();
    }

    private void UnfocusImage(BaseAnswerControlWPF answerControl)
    {
      answerControl.DisplayAsUnfocused();
      _currentlyFocusedImage = null;
    }

    private void wrapPanelMain_LostFocus(object sender, RoutedEventArgs e)
    {
      if (AnswerListLostFocus != null)
      {
        AnswerListLostFocus(this, new EventArgs());
      }

      //focus can be lost from a container when last answer was focused and then focused
      //removed when the mouse go outside the last answer for example: by mouse leave event
      //after that, Lost focus might come from the container because focus was not reset when mouse goes outside the last answer.
      if (e.Source == _currentlyFocusedImage)
      {
        UnfocusImage(_currentlyFocusedImage);
      }
    }

    private void textNoItemFocused_LostFocus(object sender, RoutedEventArgs e)
    {
      //set focusable to false, so focus cannot go to this control
      textNoItemFocused.Focusable = false;
    }

    /// <summary>
    /// The answer is picked automatically only when there is exactly one child. That includes the
    /// favourites filter tile if it is present.
    /// </summary>
    public void SelectAnswerIfOnlyAvailable()
    {
      BaseAnswerControlWPF firstAnswer = null;
      bool moreThanOneOption = false;
      foreach (BaseAnswerControlWPF answer in wrapPanelMain.Children)
      {
        if (firstAnswer == null)
        {
          firstAnswer = answer;
        }
        else
        {
          moreThanOneOption = true;
          break;
        }
      }

      if (firstAnswer != null && moreThanOneOption == false)
      {
        // SelectAnswer is called without a null check here, unlike the other places where it is
        // raised.
        SelectAnswer(this, new SelectAnswerEventArgs(firstAnswer, _currentQuestion, false));
      }
    }
  }
}
