/*
 * Hosts one configurator question: a header with the title, marketing text, hard-stop marker, info
 * link and an optional update-drawing icon, and a content area that callers fill with answer
 * controls after construction. The full constructor stores the question, configuration, window and
 * unit IDs first, then builds the header pieces that read those fields. A pair of differs buttons
 * switches between setting an answer for all units and setting it per unit, and raises
 * DiffersClicked. The selected breakout index decides which unit IDs go out with UpdateDrawing
 * requests. SelectBreakoutQuestion, AddDiffersMultiChoiceControl or the multi-choice control's own
 * event set that index.
 */
#region using statements

using System;
using System.Collections.Generic;
using System.Windows.Controls;
using WeltaRia.Data;
using System.Windows;
using System.IO;
using System.Windows.Media.Imaging;
using System.Windows.Input;
using System.Collections.ObjectModel;
using ZALDETIA.CommonLibrary;
using WeltaRia.BusinessLogic;
using WeltaRia.DECGraphic.DecGraphicResources;

#endregion

namespace WeltaRia.DECGraphic.Steps.Questions
{
  /// <summary>
  /// Interaction logic for StepsQuestionWrapper.xaml
  /// </summary>
  public partial class StepsQuestionWrapper : UserControl
  {
    #region Fields

    /// <summary>
    /// Question shown by this wrapper; the header builders, the event handlers and the rule-history
    /// lookup all read it.
    /// </summary>
    private WeltaRia.BusinessLogic.QuestionInformation _currentQuestion;
    /// <summary>
    /// Mode last chosen with the differs buttons; it is passed out in DiffersClicked.
    /// </summary>
    private DiffersModeEnum _currentDiffersMode;
    private CombinedProductSelectionAndDECConfiguration _configInfo;
    private System.Windows.Window _parentWindow;
    /// <summary>
    /// Unit IDs sent with UpdateDrawing when no breakout is selected; when null or empty, the
    /// update-drawing icon is never added.
    /// </summary>
    private List<Guid> _unitIDsForDrawing;
    /// <summary>
    /// Per-breakout unit IDs keyed by breakout index, set by AddDiffersMultiChoiceControl; the
    /// handlers index it directly, so each selected index must be a key.
    /// </summary>
    private Dictionary<int, List<Guid>> _unitIDsForDrawingByBreakoutIndex;
    /// <summary>
    /// -1 means no breakout is selected, so drawing updates fall back to _unitIDsForDrawing.
    /// </summary>
    private int _currentlySelectedDiffersBreakout = -1;

    /// <summary>
    /// Registered without metadata, so the value defaults to false.
    /// </summary>
    public static DependencyProperty IsAutoAdvanceQuestionProperty =
        DependencyProperty.Register("IsAutoAdvanceQuestion", typeof(bool), typeof(StepsQuestionWrapper));

    #endregion

    #region Public Events
    public event DiffersClickedEventHandler DiffersClicked;

    public event UpdateDrawingClickedEventHandler UpdateDrawing;

    public bool IsAutoAdvanceQuestion
    {
        get { return (bool)GetValue(IsAutoAdvanceQuestionProperty); }
        set { SetValue(IsAutoAdvanceQuestionProperty, value); }
    }
    #endregion

    #region Constructors

    /// <summary>
    /// Clears the title so a wrapper built without a question shows no title text.
    /// </summary>
    public StepsQuestionWrapper()
    {
      InitializeComponent();
      this.textBlockQuestionTitle.Text = string.Empty;
    }

    public StepsQuestionWrapper(QuestionInformation question, CombinedProductSelectionAndDECConfiguration configInfo,System.Collections.ObjectModel.Collection<System.Windows.ResourceDictionary> mergedDictionary, System.Windows.Window parentWindow, List<Guid> unitIDsForDrawing)            : this()
    {


      // Merged before the header is built so the TryFindResource checks in AddUpdateDrawingIcon
      // and AddInfoLink can find styles from the caller's dictionaries.
      if (mergedDictionary != null)
      {
          foreach (ResourceDictionary dictionary in mergedDictionary)
          {
              Resources.MergedDictionaries.Add(dictionary);
          }
      }
        // These fields must be set before InitializeContextMenus and AddInfoLink run, since both
        // read them.
        _currentQuestion = question;
      _configInfo = configInfo;
      _parentWindow = parentWindow;
      _unitIDsForDrawing = unitIDsForDrawing;

      textBlockQuestionTitle.Text = question.QuestionText;
      if (question.Question != null && !string.IsNullOrEmpty(question.Question.MarketingText))
      {
          // The newlines pad the marketing text with a blank line above and below.
          textBlockQuestionMarketingText.Text = Environment.NewLine + question.Question.MarketingText + Environment.NewLine;
          dockPanelMarketingText.Visibility = System.Windows.Visibility.Visible;
          textBlockQuestionMarketingText.SetResourceReference(TextBlock.StyleProperty, "QuestionMarketingText");
      }
      else
      {
          textBlockQuestionMarketingText.Text = "";
          dockPanelMarketingText.Visibility = System.Windows.Visibility.Collapsed;
      }
     
      InitializeContextMenus();
      AddInfoLink();
      if (unitIDsForDrawing != null && unitIDsForDrawing.Count > 0)
      {
          AddUpdateDrawingIcon();
      }
      // With breakouts already present, the question starts in per-unit mode and only the "set for
      // all" button is shown, to switch back. Otherwise it starts in set-for-all mode with only
      // the "set per unit" button. Hidden keeps the unused button's space; Collapsed is used only
      // when the differs area is off.
      if (question.DisplayAnswersDiffer)
      {
          this.gridDiffers.Visibility = System.Windows.Visibility.Visible;
          if (this._currentQuestion.HasDiffersBreakoutQuestions)
          {
              this.buttonSetForAll.Visibility = Visibility.Visible;
              this.buttonSetPerUnit.Visibility = Visibility.Hidden;
              _currentDiffersMode = DiffersModeEnum.SetPerUnit;
          }
          else
          {
              _currentDiffersMode = DiffersModeEnum.SetForAll;
              this.buttonSetForAll.Visibility = Visibility.Hidden;
              this.buttonSetPerUnit.Visibility = Visibility.Visible;
          }
      }
      else
      {
          this.gridDiffers.Visibility = System.Windows.Visibility.Collapsed;
          this.buttonSetForAll.Visibility = Visibility.Collapsed;
          this.buttonSetPerUnit.Visibility = Visibility.Collapsed;
      }
      // The hard-stop marker appears only on unlocked questions whose stop type is HardStop.
      if (!question.IsLocked && question.StopType == StopTypeEnum.HardStop)
      {
          imageHardStop.Visibility = Visibility.Visible;
      }
      else
      {
          imageHardStop.Visibility = Visibility.Collapsed;
      }
    }

    /// <summary>
    /// Adds a clickable header icon only for question classes that the business logic says can
    /// update the drawing. The style is applied only when the resource exists; otherwise the image
    /// keeps its default style.
    /// </summary>
    private void AddUpdateDrawingIcon()
    {
        if (BusinessLogicQandA.QuestionClassSupportsUpdateDrawing(this._currentQuestion.QuestionClass))
        {
            //Add the image.
            var image = new Image();
            if (this.TryFindResource("BaseImageQuestionUpdateDrawing") != null)
            {
                image.SetResourceReference(Image.StyleProperty, "BaseImageQuestionUpdateDrawing");
            }
            image.MouseLeftButtonUp += new MouseButtonEventHandler(UpdateDrawingIcon_MouseLeftButtonUp);

            stackPanelQuestionHeaderIcons.Children.Add(image);
        }

    }

    /// <summary>
    /// Sends the whole-question unit list unless a breakout is selected and per-breakout lists
    /// exist; in that case it sends the selected breakout's list, e.g. with breakout 2 selected it
    /// sends the list stored under key 2. Nothing happens if no handler is attached.
    /// </summary>
    private void UpdateDrawingIcon_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
    {
        if(UpdateDrawing != null)
        {
            List<Guid> unitIDsToDraw = this._unitIDsForDrawing;
            if(this._currentlySelectedDiffersBreakout >= 0 && this._unitIDsForDrawingByBreakoutIndex != null)
            {
                unitIDsToDraw = this._unitIDsForDrawingByBreakoutIndex[this._currentlySelectedDiffersBreakout];
            }
            this.UpdateDrawing(this,new UpdateDrawingClickedEventArgs(this._currentQuestion,unitIDsToDraw));
        }
    }

    /// <summary>
    /// Shows the help link only when the question supplies a link URL. It sets the tooltip, icon,
    /// cursor and click handler, and stores the link with the brand ID in the border's Tag for the
    /// click handler.
    /// </summary>
    private void AddInfoLink()
    {
        string infolinkURL;
        string infolinkIconPath;
        string informationalText = null;

        this._currentQuestion.GetInfoLinkInformation(out infolinkURL, out infolinkIconPath);
        if (!string.IsNullOrEmpty(infolinkURL))
        {
            // Any exception while building the link is caught and ignored, so the question still
            // displays; by then the border has already been made visible.
            try
            {
                this.borderHelpMeChoose.Visibility = Visibility.Visible;

                // The tooltip text falls back from the configurator's default for questions to the
                // built-in resource string.
                if (string.IsNullOrEmpty(informationalText))
                {
                    informationalText = this._configInfo.ConfiguratorAppConfig.InfoLinkDefaultToolTipMessageQuestion;
                }
                if (string.IsNullOrEmpty(informationalText))
                {
                    informationalText = Strings.DefaultQuestionInfoLinkToolTip;
                }
                int brandID = this._currentQuestion.BrandID;
                // The brand's data access supplies the images folder that icon paths are resolved
                // against; the brand ID must be a key in All.
                IAppDataAccess dataAccess = this._configInfo.AllDataAccess.All[brandID];
                // Leading slashes and backslashes are trimmed so Path.Combine does not treat the
                // icon path as rooted and drop the images folder; e.g. "\icons\i.png" becomes
                // "icons\i.png" under that folder. A missing question icon falls back to the
                // configured default, and if that file is missing too, the default is tried one
                // folder above the images folder.
                if (string.IsNullOrEmpty(infolinkIconPath) || !File.Exists(Path.Combine(dataAccess.ConfiguratorImagesPath, infolinkIconPath.TrimStart("\\/".ToCharArray()))))
                {
                    infolinkIconPath = this._configInfo.ConfiguratorAppConfig.DefaultInfolinkIconURL;
                    if (!File.Exists(Path.Combine(dataAccess.ConfiguratorImagesPath, infolinkIconPath.TrimStart("\\/".ToCharArray()))))
                    {
                        // Check to see if the icon file is in the default location...
                        infolinkIconPath = @"..\" + infolinkIconPath.TrimStart("\\/".ToCharArray());
                    }
                }
                // If no candidate file exists, the icon packaged with the application is used
                // instead.
                if (!string.IsNullOrEmpty(infolinkIconPath) && File.Exists(Path.Combine(dataAccess.ConfiguratorImagesPath, infolinkIconPath.TrimStart("\\/".ToCharArray()))))
                {
                    this.imageHelpMeChoose.Source = new BitmapImage(new Uri(Path.Combine(
                        dataAccess.ConfiguratorImagesPath, infolinkIconPath.TrimStart("\\/".ToCharArray()))));
                }
                else
                {
                    this.imageHelpMeChoose.Source = new BitmapImage(new Uri(@"pack://application:,,,/DecGraphic;component/resources/StepInfolinkIconBlueGrey.png"));
                }
                this.borderHelpMeChoose.Cursor = System.Windows.Input.Cursors.Hand;
                this.borderHelpMeChoose.ToolTip = informationalText;
                this.borderHelpMeChoose.Tag = new InfoLinkInfo(infolinkURL, brandID);
                this.borderHelpMeChoose.MouseLeftButtonDown += new MouseButtonEventHandler(InfolinkImage_MouseLeftButtonDown);

                if (this.TryFindResource("BaseImageQuestionImage") != null)
                {
                    this.imageHelpMeChoose.SetResourceReference(Image.StyleProperty, "BaseImageQuestionImage");
                }
            }
            catch
            {
            }
        }
        else
        {
            this.borderHelpMeChoose.Visibility = Visibility.Hidden;
        }
    }

    /// <summary>
    /// Reads the link from the clicked element's Tag; a sender that is not a FrameworkElement, or a
    /// Tag that is not an InfoLinkInfo, passes null on.
    /// </summary>
    private void InfolinkImage_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
    {
        ConfigurationHelper.OnClickQuestionInfoLink(
            (sender as FrameworkElement)?.Tag as InfoLinkInfo, this._configInfo, this._parentWindow);
    }
    #endregion

    #region Public Properties

    /// <summary>
    /// Gets the current question control assigned to this wrapper.
    /// </summary>
    public WeltaRia.BusinessLogic.QuestionInformation CurrentQuestion
    {
      get
      {
        return _currentQuestion;
      }
    }

    #endregion Public Properties

    #region Public Methods

    /// <summary>
    /// Tells the contained control (if any) to set focus appropriately.
    /// </summary>
    public void SetFocusToControl()
    {
      // Visits every child without stopping. Free-text controls get focus on the control itself
      // and then on their inner field, drop-downs only on the inner field, and other kinds are
      // skipped.
      if (this.dockPanelQuestionContent.Children != null && this.dockPanelQuestionContent.Children.Count > 0)
      {
        foreach (UIElement element in this.dockPanelQuestionContent.Children)
        {
          if (element is StepsQuestionFreeText)
          {
            ((StepsQuestionFreeText)element).Focus();
            ((StepsQuestionFreeText)element).SetFocusToControl();
          }
          else if (element is StepsQuestionDropDown)
          {
            ((StepsQuestionDropDown)element).SetFocusToControl();
          }
        }
      }
    }

    /// <summary>
    /// Sets the control into the correct state relative to the passed in question being selected.
    /// </summary>
    /// <param name="questionToSelect"></param>
    public void SelectBreakoutQuestion(QuestionInformation questionToSelect)
    {
      if (this.dockPanelQuestionContent.Children != null && this.dockPanelQuestionContent.Children.Count > 0)
      {
        //reset the currently selected differs breakout index.
        _currentlySelectedDiffersBreakout = questionToSelect.DiffersBreakoutIndex;

        foreach (UIElement element in this.dockPanelQuestionContent.Children)
        {
          // Stops at the first match. A multi-choice control takes the index itself, while
          // drop-down, free-text and radio controls match on their own question's breakout index.
          if (element is StepsDiffersMultiChoiceUnitWithAnswer)
          {
            ((StepsDiffersMultiChoiceUnitWithAnswer)element).SelectBreakoutQuestion(questionToSelect.DiffersBreakoutIndex);
            break;
          }
          else if (element is StepsQuestionDropDown)
          {
            StepsQuestionDropDown dropDown = (StepsQuestionDropDown)element;
            if (dropDown.CurrentQuestion.DiffersBreakoutIndex == questionToSelect.DiffersBreakoutIndex)
            {
              dropDown.SetFocusToControl();
              break;
            }
          }
          else if (element is StepsQuestionFreeText)
          {
            StepsQuestionFreeText text = (StepsQuestionFreeText)element;
            if (text.CurrentQuestion.DiffersBreakoutIndex == questionToSelect.DiffersBreakoutIndex)
            {
              text.SetFocusToControl();
              break;
            }
          }
          else if (element is StepsQuestionRadioButtons)
          {
            StepsQuestionRadioButtons buttons = (StepsQuestionRadioButtons)element;
            if (buttons.CurrentQuestion.DiffersBreakoutIndex == questionToSelect.DiffersBreakoutIndex)
            {
              buttons.Focus();
              break;
            }
          }
        }
      }
    }

    /// <summary>
    /// Adds a control to the wrapper control - generally called after the wrapper is instantiated.
    /// </summary>
    /// <param name="controlToAdd">The control to contain in the wrapper.</param>
    public void AddContentControl(UserControl controlToAdd)
    {
      // Docking to the top stacks content controls in the order they are added.
      DockPanel.SetDock(controlToAdd, Dock.Top);
      this.dockPanelQuestionContent.Children.Add(controlToAdd);
    }

    /// <summary>
    /// Stores the per-breakout unit lists and selects breakout 0. The breakout-selected handler is
    /// hooked only when at least one breakout has a unit, so an empty dictionary, or one whose
    /// lists are all empty, never triggers drawing updates from this control.
    /// </summary>
    public void AddDiffersMultiChoiceControl(StepsDiffersMultiChoiceUnitWithAnswer controlToAdd,Dictionary<int,List<Guid>> unitIDsToDisplayForBreakoutIndex)
    {
        this.dockPanelQuestionContent.Children.Add(controlToAdd);
        _unitIDsForDrawingByBreakoutIndex = unitIDsToDisplayForBreakoutIndex;
        this._currentlySelectedDiffersBreakout = 0;
        bool containsUnits = false;
        foreach (int key in unitIDsToDisplayForBreakoutIndex.Keys)
        {
            if (unitIDsToDisplayForBreakoutIndex[key].Count > 0)
            {
                containsUnits = true;
                break;
            }
        }
        if (containsUnits)
        {
            controlToAdd.DiffersBreakoutSelected += new DiffersBreakoutSelectedEventHandler(DiffersMultiChoiceQuestion_DiffersBreakoutSelected);
        }
    }

    /// <summary>
    /// Records the chosen breakout and, unless the event comes from initial loading, requests a
    /// drawing for the matching sub-question and its unit list. Both are looked up by the same
    /// index, so SubQuestions and the dictionary must line up.
    /// </summary>
    private void DiffersMultiChoiceQuestion_DiffersBreakoutSelected(object sender, DiffersBreakoutSelectedEventArgs e)
    {
        this._currentlySelectedDiffersBreakout = e.DiffersBreakoutIndex;
        // If a drawing update event is assigned & this is not just preloading the UI, then request a drawing update.
        if (this.UpdateDrawing != null && !e.IsFromInitialLoad)
        {
            this.UpdateDrawing(this, new UpdateDrawingClickedEventArgs(
                this._currentQuestion.SubQuestions[this._currentlySelectedDiffersBreakout], this._unitIDsForDrawingByBreakoutIndex[this._currentlySelectedDiffersBreakout]));
        }
    }

    /// <summary>
    /// Adds a limitation to the display.
    /// </summary>
    /// <param name="limitation">the limitation to add.</param>
    public void AddLimitation(Limitations limitation)
    {
      // Each limitation is docked to the top, so limitations stack in the order they are added.
      StepsLimitation block = new StepsLimitation(limitation,true);
      this.dockPanelLimitations.Children.Add(block);
      DockPanel.SetDock(block, Dock.Top);
    }

    /// <summary>
    /// Gets the controls contained within this one.
    /// </summary>
    /// <returns>The enumerable list of controls.</returns>
    public IEnumerable<UIElement> GetChildControls()
    {
      // An empty content area yields a single null rather than an empty sequence, so callers must
      // allow for a null element.
      if (this.dockPanelQuestionContent.Children != null && this.dockPanelQuestionContent.Children.Count > 0)
      {
        foreach (UIElement element in this.dockPanelQuestionContent.Children)
        {
          yield return element;
        }
      }
      else
      {
        yield return null;
      }
    }
    #endregion

    #region Event Handlers

    /// <summary>
    /// Each differs button switches the mode, notifies listeners, then hides itself and shows the
    /// other, so exactly one of the pair is visible after a click.
    /// </summary>
    private void buttonSetPerUnit_Click(object sender, RoutedEventArgs e)
    {
      this._currentDiffersMode = DiffersModeEnum.SetPerUnit;
      if (DiffersClicked != null)
      {
        this.DiffersClicked(this, new DiffersClickedEventArgs(this._currentDiffersMode, this._currentQuestion));
      }
      this.buttonSetPerUnit.Visibility = Visibility.Hidden;
      this.buttonSetForAll.Visibility = Visibility.Visible;
    }

    private void buttonSetForAll_Click(object sender, RoutedEventArgs e)
    {
      this._currentDiffersMode = DiffersModeEnum.SetForAll;
      if (DiffersClicked != null)
      {
        this.DiffersClicked(this, new DiffersClickedEventArgs(this._currentDiffersMode, this._currentQuestion));
      }
      this.buttonSetPerUnit.Visibility = Visibility.Visible;
      this.buttonSetForAll.Visibility = Visibility.Hidden;
    }

    /// <summary>
    /// Initializes the context menus for the application.
    /// </summary>
    private void InitializeContextMenus()
    {
      // The rule-history menu on the title is added only when a configuration is present and
      // allows viewing the QA script history.
      if (_configInfo != null && _configInfo.ConfiguratorAppConfig.CanViewQAScriptHistory)
      {
        ContextMenuHelper menuHelper = new ContextMenuHelper(_configInfo);
        menuHelper.AddContextMenu(this.textBlockQuestionTitle, this.mnuViewLastRuleAnswerHeader_Click, DecGraphicResources.Strings.ViewRulesToHideAnswersInThisQuestion);
      }
    }

    /// <summary>
    /// Collects the rule-history entries that hid answers of this question and shows them in a
    /// viewer, or shows a message when none are found.
    /// </summary>
    private void mnuViewLastRuleAnswerHeader_Click(object sender, RoutedEventArgs e)
    {
      PkScriptHistoryList list = new PkScriptHistoryList("QAHistory");

      if (_configInfo.WindowGroup != null && this._currentQuestion != null)
      {
        string questionGroupName = null;
        string questionName = null;
        bool isGrilleQuestion = false;
        bool isLimitationTabQuestion = false;

        // Maps the question class to the group and question names under which the history log
        // records it, and chooses which set of logs to search. Grille classes use the fixed group
        // "Grilles", and GrillePattern is searched in the limitation-tab logs. Any other class
        // leaves both flags false, so the list stays empty.
        switch (this._currentQuestion.QuestionClass)
        {
          case QuestionClass.AnswerFree:
          case QuestionClass.NoAnswer:
          case QuestionClass.MultiChoice:
            questionGroupName = this._currentQuestion.QuestionGroup.BackendName;
            questionName = this._currentQuestion.Question.BackendName;
            isGrilleQuestion = true;
            break;
          case QuestionClass.GrillePattern:
            questionGroupName = this._currentQuestion.QuestionGroup.BackendName;
            questionName = this._currentQuestion.Question.BackendName;
            isLimitationTabQuestion = true;
            break;
          case QuestionClass.GrilleFree:
          case QuestionClass.GrilleMultiChoice:
            questionGroupName = "Grilles";
            questionName = this._currentQuestion.Question.BackendName;
            isGrilleQuestion = true;
            break;
          case QuestionClass.GrilleType:
          case QuestionClass.GrilleTypeAndPattern:
            questionGroupName = "Grilles";
            questionName = "Grille Type";
            isGrilleQuestion = true;
            break;
          case QuestionClass.GrillePatternQuestion:
          case QuestionClass.GrillePatternQuestionPatternOnly:
            questionGroupName = "Grilles";
            questionName = "Grille Pattern";
            isGrilleQuestion = true;
            break;
          default:
              break;
        }

        if (isGrilleQuestion || isLimitationTabQuestion)
        {
          var gqList = ConfigurationSessionHelper.GetAllQAHistoryLogs(this._configInfo.WindowGroup, isGrilleQuestion, isLimitationTabQuestion);
          foreach (PkScriptHistoryList gqEntry in gqList)
          {
            // Keeps only Hide actions with a non-empty answer that match both names; every entry
            // is cast to QAHistoryEntry for the comparison.
            list.AddRange(gqEntry.FindAll(delegate(IPkScriptHistoryEntry obj)
            {
              return obj.Action == "Hide" &&
              ((QAHistoryEntry)obj).QuestionGroup == questionGroupName &&
              ((QAHistoryEntry)obj).Question == questionName &&
              !string.IsNullOrEmpty(((QAHistoryEntry)obj).Answer);
            }
            ));
          }
        }
      }

      if (list.Count > 0)
      {
        // The viewer is shown modally and disposed once it closes.
        using (PkScriptHistoryViewer viewer = new PkScriptHistoryViewer(this._configInfo.FormIcon))
        {
          viewer.Initialize(list);
          viewer.ShowDialog();
        }
      }
      else
      {
        MessageBox.Show(DecGraphicResources.Strings.NoRuleHistoryMessage, DecGraphicResources.Strings.NoRuleHistoryCaption);
      }
    }


    #endregion
  }
}
