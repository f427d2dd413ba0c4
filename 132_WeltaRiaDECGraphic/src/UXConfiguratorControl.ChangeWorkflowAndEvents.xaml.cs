using System;
using System.Collections.Generic;
using System.Drawing.Design;
using System.Linq;
using System.Resources;
using System.Runtime.InteropServices;
using System.Windows;
using System.Windows.Input;
using System.Windows.Markup;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.PerformanceData;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.DECGraphic.DecGraphicResources;
using WeltaRia.UI;
using ZALDETIA.User;
using System.Windows.Forms;
using TenTec.Windows.iGridLib;

namespace WeltaRia.DECGraphic
{
	/// <summary>
	/// Interaction logic for UXConfiguratorControl.xaml
	/// </summary>
	public partial class UXConfiguratorControl : System.Windows.Controls.UserControl, IUnitIsCompleteDisplayHost
	{
    #region Private Methods
    #region Window Changing Methods
    /// <summary>
    /// Runs after a product is picked in the change workflow. With the same brand, and not clearing
    /// answers, the existing window group is kept and stacked in place. Otherwise a new group is
    /// built for the chosen brand. The control then switches to nomenclature or DEC mode.
    /// </summary>
    private void PerformChangeWorkflow(bool? applyLineDefaults)
    {
      // Determine which Brand is associated with the configurator
      bool validConfigurationExists = false;
      bool weHaveANewWindowGroup = false;

      // Clear out the nomenclature attributes when changing brands for a unit.  We don't know whether or not the
      // brand that the unit is changed to is nomenclature or not until after its evaluated.
      m_oNomenclatureAttributes = null;
      NomenclatureWindowSetID = null;

      // A subconfigurator never takes the clear-answers path, even when the flag is set.
      bool changeWorkflowIsForClearAnswers = (ChangeWorkflowIsForClearAnswers && !IsSubconfigurator);

      // Keeping the window group needs all three: a product selection, the same brand, and not
      // clearing answers.
      if (ProductSelectionIsForChangeWorkflow && ProductSelectionWindowset.DataAccess.CurrentBrandID == CurrentConfigurationBrandID && !changeWorkflowIsForClearAnswers)
      {
        // In this case we aren't creating a new window group, so we need to do what we
        // did in the old config when an existing window group gets replaced with the selected entry
        #region side by side stacking logic
        bool performedSideBySideLogic = false;

        if (WindowGroup.MullingWorkflow == MullingWorkflows.MullTemporaryMain)
        {
          if (ConfigurationHelper.PerformSideBySideStackingLogic(ProductSelectionWindowset, true, _selectedWindowsetIndex,
           CurrentProductTree.SelectedMullingSites, false,
            null, BeforeStackingRulesDisplayedParameters.StackingRulesMode.Automatic, AddFormBusinessLogic,
          WindowGroup, Configuration, NumericDisplayParameters))
          {
            performedSideBySideLogic = true;
          }
        }
        else if (PerformChangeLogicForStandardStackingCase())
        {
          performedSideBySideLogic = true;
        }

        #endregion

        // Dimensions are synced between the changed windowset and the remote selection only when
        // the stacking logic succeeded. If it did not, validConfigurationExists stays false and
        // none of the mode setup below runs.
        if (performedSideBySideLogic)
        {
          bool syncByWidth = Configuration.ConfiguratorAppConfig.AllowSyncingByCallSize && SyncWindowSetObjects.CanSyncByCallWidth(this.WindowGroup, Configuration.ConfiguratorAppConfig.CustomDimensionNameWidth);
          bool syncByHeight = Configuration.ConfiguratorAppConfig.AllowSyncingByCallSize && SyncWindowSetObjects.CanSyncByCallHeight(_selectedWindowset, Configuration.ConfiguratorAppConfig.CustomDimensionNameHeight);

          // 2016-08-22:  Pass the main selected windowset on the remote DECGraphic control so that the synchronized dimensions are updated between it and the changed windowset.
          AWindowset aRemoteSelectedWindowset = this.ProductSelectionWindowset;
          SyncWindowSetObjects.SyncWindowSetData(this.WindowGroup, _selectedWindowset, ref aRemoteSelectedWindowset, false,
            Configuration.ConfiguratorAppConfig.CustomDimensionNameWidth, Configuration.ConfiguratorAppConfig.CustomDimensionNameHeight, syncByWidth, syncByHeight,
              SynchronizationContext.Nomenclature);

          // 2016-11-01:  Quantity synchronization also occurs, but doing that is controlled within the sync method via the Synchronize Quantities setting in Paradigm.
          this.WindowGroup.ChangingUnit = false;

          validConfigurationExists = true;

        }
      }
      else
      {
        // A brand change builds a new window group from the current one, then copies the line item
        // info from the group being edited.
        SetWindowGroup(AddFormBusinessLogic.GetNewWindowGroupFromExistingGroup(Configuration.AllDataAccess.All[ProductSelectionWindowset.DataAccess.CurrentBrandID], this.WindowGroup), false);
        this.WindowGroup.CopyLineItemInfoOnBrandChange(m_oOriginalEditWindowGroup);

        bool wasCancelled = false;
        AWindowGroup windowGroup = this.WindowGroup;
        AddFormBusinessLogic.RunLogicForWindowSetAdd(out wasCancelled, ref windowGroup, ProductSelectionWindowset, EUnitType.This, null, Guid.Empty, m_oOriginalEditWindowGroup);

        // A cancelled add may return a different group through the ref argument, and that group
        // becomes the current one.
        if (wasCancelled == true)
        {
          SetWindowGroup(windowGroup, false);
        }

        AddFormBusinessLogic.PerformMullValidation(this.WindowGroup, ProductSelectionWindowset);

        //Pass the selected windowset to the active one from which to load available styles
        // This will recalculate the available configuration section styles and refresh the UI

        SetCurrentConfigurationBrandID(windowGroup.DataAccess.CurrentBrandID);
        weHaveANewWindowGroup = true;
        validConfigurationExists = true;
      }

      if (validConfigurationExists == true)
      {
        // A new group has already run its product selection handling during the add, so only a
        // kept group needs it here.
        if (!weHaveANewWindowGroup)
        {
          BusinessLogicProductLists.AfterProductSelection(WindowGroup, ProductSelectionWindowset, true);
        }

        // This reads the raw flag rather than the local, so a subconfigurator still has the flag
        // reset and the cached groups dropped.
        if (ChangeWorkflowIsForClearAnswers == true)
        {
          _nomenclatureWindowGroup = null;
          AssessmentWindowGroup = null;
          ChangeWorkflowIsForClearAnswers = false;
        }

        // 2012-12-04 Change tracking - Cancel the ProductSelection workflow if requested.
        // In this way the ProductSelection workflow modifications are just dumped along with any
        // other changes to the dimensions or accessories.  Use to revert to the original configuration.
        // Or if we are keeping the window group then clear changes
        // This is necessary in the case of a brand change since in this case we are creating a new window group.
        if ((Configuration.UserConfigurationChanges != null))
        {
          if ((Configuration.ConfiguratorAppConfig.TrackProductSelectionChangesForDec == false))
          {
            Configuration.UserConfigurationChanges.CancelTracking(UserConfigurationChangeWorkflows.ProductSelection);
          }

          if ((validConfigurationExists == true))
          {
            Configuration.UserConfigurationChanges.ClearTracking(UserConfigurationChangeWorkflows.Nomenclature);
          }
        }

        // The window IDs are collected only inside a subconfigurator, so that their answer history
        // survives the mode switch.
        List<Guid> aWindowIDsForHistoryPreservation = null;

        if (this.SubconfiguratorContextInformation != null)
        {
          aWindowIDsForHistoryPreservation = BusinessLogicQandA.GetWindowIDsForWindowset(ProductSelectionWindowset);
        }


        if (ConfigurationSessionHelper.IsNomenclatureBrand(Configuration, CurrentConfigurationBrandID) == true)
        {
          SetInNomenclatureMode(true, false);
        }
        else
        {
          #region completed initial configuration method
          if (this.TentativeInitialConfigurationMethod != ZALDETIA.CommonLibrary.Quotation.InitialConfigurationMethods.Unknown)
          {
            if (this.TentativeInitialConfigurationMethod == ZALDETIA.CommonLibrary.Quotation.InitialConfigurationMethods.GuidedProductSelection)
            {
              m_iSelectedGuidedProductSelectionNodeID = GetCurrentGuidedProductSelectionLeafNodeID();
              // A zero leaf node means guided selection did not reach a product, and the method is
              // then recorded as UserMadeUnknown.
              if (m_iSelectedGuidedProductSelectionNodeID == 0)
              {
                this.TentativeInitialConfigurationMethod = ZALDETIA.CommonLibrary.Quotation.InitialConfigurationMethods.UserMadeUnknown;
              }
            }
            this.CompletedInitialConfigurationMethod = this.TentativeInitialConfigurationMethod;
          }
          #endregion completed initial configuration method


          SetInDECMode(validConfigurationExists,
            aWindowIDsForHistoryPreservation, false, false, false, applyLineDefaults, null);
        }
      }
    }
    #endregion Window Changing Methods
    private void butHowTo_Click(object sender, RoutedEventArgs e)
    {
      RevertControlClickMode();
      TrainingHelper.DisplayTrainingModule("CFG");
    }

    #region Styles
    /// <summary>
    /// Ensures that the given styles dictionary is filled and ready to use.
    /// </summary>
    public static void EnsureStyleDictionaryBuilt(bool runningFromThread, clsUser User, BrandList Brands)
    {
      // The shared fields are read and written under the lock, but the possibly slow build runs
      // outside it. Two threads may both build, and the last one to finish wins.
      LineItemControlDictionaryTypes aCurrentStylesDictionaryType;
      Dictionary<String, ResourceDictionary> theAvailableStyles;
      lock (m_oStyleLocker)
      {
        aCurrentStylesDictionaryType = CurrentStylesDictionaryType;
        theAvailableStyles = AllAvailableStyles;
      }
      bool bHadToFillNewDictionary;
      aCurrentStylesDictionaryType = ConfigurationHelper.EnsureStyleDictionaryBuilt(runningFromThread, User, Brands, aCurrentStylesDictionaryType, ref theAvailableStyles, out bHadToFillNewDictionary);
      if (bHadToFillNewDictionary == true)
      {
        lock (m_oStyleLocker)
        {
          CurrentStylesDictionaryType = aCurrentStylesDictionaryType;
          AllAvailableStyles = theAvailableStyles;
        }
      }
    }
    #endregion Styles
    #region Event Handling Methods
    public void HandleKeyDown(Key Key)
    {
      if (Key == Key.LeftCtrl || Key == Key.RightCtrl)
      {
        // 2013-08-01 - Internal Defect 17743 - Attempting to solve at least somewhat the issue where this.WindowGroup == null
        if ((InControlClickMode == false) && (SubconfiguratorContextInformation == null) &&
            (brdUnitDrawing.Visibility == Visibility.Visible) && (ctrlDrawingContainer.Visibility == Visibility.Visible) &&
            (Context != ConfigurationSessionContexts.RFQ) && ctrlDrawingContainer.HasDrawingPrimes() && (BusinessLogicQandA.HasMultipleWindows(this.WindowGroup)))
        {
          InControlClickMode = true;
          RefreshDrawingMessage();
          // Selection starts out empty so the user can pick units one at a time.
          ctrlDrawingContainer.SetSelectedImages(new List<Guid>(), true, true);
        }
      }
    }

    public void HandleKeyUp(Key Key)
    {
      if (Key == Key.F6)
      {
        if (butBack.IsEnabled)
        {
          // Keyboard navigation is counted only when the matching button is enabled, except F8,
          // which always resets to the starting question.
          m_numNavKeyStrokes += 1;
          butBack_Click(null, null);
        }
      }
      else if (Key == Key.F7)
      {
        if (butNext.IsEnabled)
        {
          m_numNavKeyStrokes += 1;
          butNext_Click(null, null);
        }
      }
      else if (Key == Key.F8)
      {
        m_numNavKeyStrokes += 1;
        // Bring the Configurator to its starting point
        RevertControlClickMode();
        GoToNextQuestion(true);
      }
      else if (Key == Key.LeftCtrl || Key == Key.RightCtrl)
      {
        if (InControlClickMode == true)
        {
          // The selection is copied before leaving click mode, because reverting resets the active
          // images.
          List<Guid> aImages = new List<Guid>(this.ctrlDrawingContainer.SelectedImageIDs);

          RevertControlClickMode();
          if (aImages != null && aImages.Count > 0)
          {
            // Releasing Ctrl with at least one image selected opens the subconfigurator for those
            // units.
            RunSubconfiguratorForSpecifiedUnits(aImages, null, null, DoubleClickLimitationQuestionContext.None, SubconfiguratorLaunchedFrom.ClickOnDrawing);
          }
        }
      }
    }

    /// <summary>
    /// Does nothing unless click mode is on, so it can be called at the start of any handler.
    /// </summary>
    private void RevertControlClickMode()
    {
      if (InControlClickMode == true)
      {
        InControlClickMode = false;
        SetActiveImageItems(CurrentImageItems, true);
        RefreshDrawingMessage();
      }
    }

    private void butCustom_Click(object sender, RoutedEventArgs e)
    {
      RevertControlClickMode();
      if (ZALDETIABox.Show(DecGraphicResources.Strings.ThisWillResetAllOfYourAnsweredQuestionsContinue, DecGraphicResources.Strings.Warning, MessageBoxButtons.YesNo) == DialogResult.Yes)
      {
        Form aForm = new FormSideBySideWindowSets(Configuration.FormIcon, Configuration.MainDataAccess, WindowGroup, Configuration.ConfiguratorAppConfig, Configuration.MainDataAccess.GetTokenNodeID(Configuration.Token));
        aForm.ShowInTaskbar = false;
        if (aForm.ShowDialog() == System.Windows.Forms.DialogResult.OK)
        {
          UpdateTheWorld(true);
          bool regNotAutoAdvancingQuestionExists;
          SelectQuestion(GetFirstAutoAdvanceQuestion(out regNotAutoAdvancingQuestionExists), true, QuestionSelectedScrollBehavior.ScrollToMiddle);
        }
      }
    }

    private void butDiffers_Click(object sender, RoutedEventArgs e)
    {
      RevertControlClickMode();
      // A question is added to the forced breakout set only once. Call width and call height also
      // set their own flags.
      if (ForceDiffersBreakoutsForQuestions.Contains(SelectedQuestion.QuestionInfo.UniqueIdentifier) == false)
      {
        ForceDiffersBreakoutsForQuestions.Add(SelectedQuestion.QuestionInfo.UniqueIdentifier);

        if (SelectedQuestion.QuestionInfo.Dimension != null)
        {
          if (SelectedQuestion.QuestionInfo.Dimension.MeasurementKind == MeasurementTypes.Call1)
          {
            CallWidthDimensionUsesDiffersBreakout = true;
          }
          else if (SelectedQuestion.QuestionInfo.Dimension.MeasurementKind == MeasurementTypes.Call2)
          {
            CallHeightDimensionUsesDiffersBreakout = true;
          }
        }

        RefreshLeftHandSideSections(false, false, QuestionSelectedScrollBehavior.BringIntoView);
      }

      // Focus moves to the first breakout question whether or not it was just added.
      if (SelectedQuestion != null && SelectedQuestion.DiffersBreakoutQuestions != null && SelectedQuestion.DiffersBreakoutQuestions.Count > 0)
      {
        SelectQuestion(SelectedQuestion.DiffersBreakoutQuestions[0], true, QuestionSelectedScrollBehavior.ScrollToMiddleIfInBottomHalf);
      }
    }

    private void ToggleWhetherTabControlDisplays()
    {
      // Flip whether the Tab Control (and the messages table) should be collapsed
      m_bTabControlCollapsed = !m_bTabControlCollapsed;

      // Propagate this setting to the UI
      if (TabsAndMessagesControl != null)
      {
        TabsAndMessagesControl.SetExpandCollapseToggleChecked(m_bTabControlCollapsed);
      }

      if (PastConstructor == true)
      {
        if (m_bTabControlCollapsed == true)
        {
          // The current tab row height is remembered here so that expanding later can restore the
          // same split.
          m_glTabMessageRowlHeight = rowTabs.ActualHeight;

          if (brdUnitDrawing.Visibility == Visibility.Visible)
          {
            // The drawing row is pinned to its current pixel size as a star value so that resizing
            // the other rows does not make it jump.
            rowUnitDrawing.Height = new GridLength(rowUnitDrawing.ActualHeight, GridUnitType.Star);
            rowUnitDrawing.MinHeight = c_dMinRowUnitDrawingModeHeight;
          }

          // Collapsing hands the tab row's height, plus the splitter, back to the answers row,
          // keeping only the tab header strip. Example: answers 300, tabs 200, splitter 5, header
          // 25 gives 300 + 200 + 5 - 25 = 480.
          double dRowAnswersDisplayNewHeight = rowAnswersDisplay.ActualHeight + m_glTabMessageRowlHeight + splAnswersTabs.SplitterWidth - c_dMinTabHeaderHeight;
          // Row heights are clamped to at least 1 so a very small layout never gets a zero or
          // negative star height.
          if (dRowAnswersDisplayNewHeight < 1)
          {
            dRowAnswersDisplayNewHeight = 1;
          }
          rowAnswersDisplay.Height = new GridLength(dRowAnswersDisplayNewHeight, GridUnitType.Star);

          rowTabs.MinHeight = 0;
          rowTabs.Height = new GridLength(c_dMinTabHeaderHeight, GridUnitType.Pixel);

          splAnswersTabs.Visibility = Visibility.Collapsed;
        }
        else
        {
          // Attempt to restore the preferred relative height for the tabs/messages control.
          if (m_glTabMessageRowlHeight == 0)
          {
            // With no remembered height, the tabs take half of the answer entry area. Example:
            // area 400, header 25, splitter 5 gives (400 + 25 - 5) / 2 = 210.
            m_glTabMessageRowlHeight = (gridAnswerEntry.ActualHeight + c_dMinTabHeaderHeight - splAnswersTabs.SplitterWidth) / 2;
          }
          if (m_glTabMessageRowlHeight < 1)
          {
            m_glTabMessageRowlHeight = 1;
          }

          if (brdUnitDrawing.Visibility == Visibility.Visible)
          {
            rowUnitDrawing.Height = new GridLength(rowUnitDrawing.ActualHeight, GridUnitType.Star);
            rowUnitDrawing.MinHeight = c_dMinRowUnitDrawingModeHeight;
          }

          // Expanding is the reverse of collapsing: the answers row gives back the remembered tab
          // height and the splitter, and gets the header strip height back.
          double dRowAnswersDisplayNewHeight = rowAnswersDisplay.ActualHeight - m_glTabMessageRowlHeight - splAnswersTabs.SplitterWidth + c_dMinTabHeaderHeight;
          if (dRowAnswersDisplayNewHeight < 1)
          {
            dRowAnswersDisplayNewHeight = 1;
          }
          rowAnswersDisplay.Height = new GridLength(dRowAnswersDisplayNewHeight, GridUnitType.Star);

          rowTabs.Height = new GridLength(m_glTabMessageRowlHeight, GridUnitType.Star);
          splAnswersTabs.Visibility = Visibility.Visible;
          rowTabs.MinHeight = 35;
        }

        // Splitter visibility is set again after both branches, so it always matches the collapsed
        // flag.
        splAnswersTabs.Visibility = (m_bTabControlCollapsed == true) ? Visibility.Collapsed : Visibility.Visible;
      }
      else
      {
        // Before the constructor has finished, ActualHeight values are not yet meaningful, so only
        // section visibility is set.
        SetDrawingAnswersTabsSectionsVisibility(!m_bTabControlCollapsed);
      }
    }

    private void TabsAndMessagesControl_VisibilityToggled(object sender, RoutedEventArgs e)
    {
      RevertControlClickMode();
      ToggleWhetherTabControlDisplays();
    }

    #endregion Event Handling Methods
    #region Dependency Properties
    public double DefaultLeftSideRelativeWidth
    {
      get { return (double)GetValue(DefaultLeftSideRelativeWidthProperty); }
      set { SetValue(DefaultLeftSideRelativeWidthProperty, value); }
    }

    public double DefaultRightSideRelativeWidth
    {
      get { return (double)GetValue(DefaultRightSideRelativeWidthProperty); }
      set { SetValue(DefaultRightSideRelativeWidthProperty, value); }
    }

    public bool IsSubconfigurator
    {
      get { return (bool)GetValue(IsSubconfiguratorProperty); }
      set
      {
        // 4/27/2017 - using this dependency property is not sufficient to change subconfigurator mode in this control.
        SetValue(IsSubconfiguratorProperty, value);
        // The top row has to be told directly as well, because setting the dependency property
        // alone does not switch modes.
        rowTop.IsSubconfigurator = value;
      }
    }

    public bool BehindSubconfigurator
    {
      get { return (bool)GetValue(BehindSubconfiguratorProperty); }
      set { SetValue(BehindSubconfiguratorProperty, value); }
    }

    public int DimensionAnswerGridMinCellSize
    {
      get { return (int)GetValue(DimensionAnswerGridMinCellSizeProperty); }
      set { SetValue(DimensionAnswerGridMinCellSizeProperty, value); }
    }

    public int DimensionAnswerGridMaxCellSize
    {
      get { return (int)GetValue(DimensionAnswerGridMaxCellSizeProperty); }
      set { SetValue(DimensionAnswerGridMaxCellSizeProperty, value); }
    }

    public double DimensionAnswerGridAnswerControlToCellRatio
    {
      get { return (double)GetValue(DimensionAnswerGridAnswerControlToCellRatioProperty); }
      set { SetValue(DimensionAnswerGridAnswerControlToCellRatioProperty, value); }
    }
    #endregion Dependency Properties
    #region IUnitIsCompleteDisplayHost methods
    private void tbTopInfo_ToolTipOpening(object sender, System.Windows.Controls.ToolTipEventArgs e)
    {
      UIHelper.TextBlock_ToolTipOpening(tbTopInfo, e);
    }

    private void tbConfiguratorWarningMessage_ToolTipOpening(object sender, System.Windows.Controls.ToolTipEventArgs e)
    {
      UIHelper.TextBlock_ToolTipOpening(tbConfiguratorWarningMessage, e);
    }
    
    private void textBlockClickToSelect_ToolTipOpening(object sender, System.Windows.Controls.ToolTipEventArgs e)
    {
      UIHelper.TextBlock_ToolTipOpening(textBlockClickToSelect, e);
    }

    /// <summary>
    /// The SystemSettingUI guard stops the save and refocus from running again through this
    /// handler.
    /// </summary>
    private void txtQuantity_GotFocus(object sender, RoutedEventArgs e)
    {
      // Now that we have the Unit is Complete UI being created and destroyed fairly frequently, we will avoid
      // entering values not inside the UIC if possible.
      // Get the focus to the text entry quantity box before committing
      // answers.  This does not require a check for loss of focus, since that happens if we get control
      // back when committing the entered answer.
      if (SystemSettingUI == false)
      {
        HandleSaveTextEntryAnswer(null);
      }
      SystemSettingUI = true;
      txtQuantity.Focus();
      SystemSettingUI = false;
    }

    private void txtQuantity_PreviewKeyUp(object sender, System.Windows.Input.KeyEventArgs e)
    {
      if (tbQuantity.Visibility == Visibility.Visible)
      {
        if (e.Key == System.Windows.Input.Key.Return || e.Key == System.Windows.Input.Key.Enter)
        {
          // See The defect 18012 for background on the condition below.
          // 2012-03-28 - Expand this loss of focus logic far enough to handle the case where the
          // unit is complete display is in effect.
          if (CurrentConfiguratorState == CurrentConfiguratorState.EditingProductSelection)
          {
            // Whether the completion view was visible is captured before saving, because the save
            // may change what is displayed.
            bool aUnitIsCompleteVisible = (UnitIsCompleteDisplayControl != null && UnitIsCompleteDisplayControl.Visibility == System.Windows.Visibility.Visible);

            // 2014-10-16:  Internal defect 10345.  If the unit is complete control was visible,
            // show it again after saving the quantity; otherwise move on to the next question.
            HandleSaveTextEntryQuantity(null, true, (CurrentConfiguratorState == CurrentConfiguratorState.EditingProductSelection));
            if (aUnitIsCompleteVisible && IsUnitComplete)
            {
              ShowUnitIsCompleteUI();
            }
            else
            {
              bool regNotAutoAdvancingQuestionExists;
              SelectQuestion(GetFirstAutoAdvanceQuestion(out regNotAutoAdvancingQuestionExists), true, QuestionSelectedScrollBehavior.ScrollToMiddle);
            }
            // Enter is marked handled only in product selection editing, and other states let it
            // pass through.
            e.Handled = true;
          }
        }
      }
    }

    private void txtTextEntry_GotFocus(object sender, RoutedEventArgs e)
    {
      // Now that we have the Unit is Complete UI being created and destroyed fairly frequently, we will avoid
      // entering values not inside the UIC if possible.
      // Commit the entered quantity before the text entry box takes the focus.
      if (SystemSettingUI == false)
      {
        HandleSaveTextEntryQuantity(null, true, (CurrentConfiguratorState == CurrentConfiguratorState.EditingProductSelection));
      }
      SystemSettingUI = true;
      txtTextEntry.Focus();
      SystemSettingUI = false;
    }

    private void txtTextEntry_KeyDown(object sender, System.Windows.Input.KeyEventArgs e)
    {
      if ((gridTextEntry.Visibility == Visibility.Visible) && (txtTextEntry.IsEnabled) && (SelectedQuestion != null) && (SelectedQuestion.QuestionInfo.IsLocked == false))
      {
        if (e.Key == Key.Return || e.Key == Key.Enter)
        {
          m_numAnswerKeyStrokes += 1;
          HandleAcceptTextEntry();
          e.Handled = true;
        }
      }
    }

    #region "Sync routine between IUnitIsCompleteDisplayHost and DECGraphicControl"
    public void OnUnitIsCompleteCommentTextChanged(System.Windows.Controls.TextBox CommentField)
    {
      // Sync the data between IUnitIsCompleteDisplayHost and DecGraphicControl
      this.txtCommentRoom.Text = CommentField.Text;

      // 2020-11-10:  New Defect - 21656-25051 - Allow RFQ subconfigurator to stop performing additional functionality beyond this point when the
      // subconfigurator has been invoked for a subassembly unit.
      if (IsSubAssemblyUnit)
      {
        return;
      }

      // 2012-02-28 - Internal Defect 18418 - Subconfigurator - Comments entry not recorded. Valid for DEC Normal as well but we only care about subconfigurator case.
      if ((IsSubconfigurator == true) && (SelectedQuestion != null) && (SelectedQuestion.QuestionInfo.QuestionClass == QuestionClass.YesNoMaybeAnswerWithTextEntry)
            && (SelectedQuestion.QuestionInfo.QuestionGroup.ID == Identifiers.QuestionGroupCommonInfoID))
      {
        SelectedQuestion.UpdateAnswerByPlugin(CommentField.Text);
      }
    }

    public void OnUnitIsCompleteQuantityTextChanged(System.Windows.Controls.TextBox QuantityField)
    {
      // The guard keeps the quantity box and the completion view's quantity box from updating each
      // other in an endless loop.
      if (!SystemSettingUI)
      {
        SystemSettingUI = true;
        this.txtQuantity.Text = QuantityField.Text;
        SystemSettingUI = false;
      }
    }
    #endregion sync routine between IUnitIsCompleteDisplayHost and DECGraphicControl

    private void txtQuantity_TextChanged(object sender, System.Windows.Controls.TextChangedEventArgs e)
    {
      // Keep the Unit is Complete display up to date - 2011-06-08 User Feedback
      if (!SystemSettingUI && UnitIsCompleteDisplayControl != null)
      {
        SystemSettingUI = true;
        UnitIsCompleteDisplayControl.SetQuantityText(txtQuantity.Text);
        SystemSettingUI = false;
      }
    }

    public void OnUnitIsCompleteMullOrFinish(PostSubconfiguratorAction action)
    {
      // Internal Defect 18823 - DEC - ctrl-click on drawing,  click mull.
      if (FormIsFinished == true)
      {
        return;
      }

      RevertControlClickMode();

      if (SubconfiguratorContextInformation == null)
      {
        DoAction(action);
      }
      else
      {
        // 2013-10-15 - Internal Defect 18051 - Windowseat Used Wrong Price (with restriction)
        HandleSaveTextEntryWhenTryPerformAction(null);
        SubconfiguratorContextInformation.ActionAfterClosingSubconfigurator = action;

        FormIsFinished = true;
        FormWasAccepted = true;
        CloseConfigurator();
      }
    }

    public void OnUnitIsCompleteReturnToMainConfigurator()
    {
      butCancel_Click(null, null);
    }

    public void OnUnitIsCompleteQuantityGotFocus(System.Windows.Controls.TextBox QuantityField)
    {
      // Now that we have the Unit is Complete UI being created and destroyed fairly frequently, we will avoid
      // entering values not inside the UIC if possible.
      // Get the focus to the quantity box before committing
      // answers.  This does not require a check for loss of focus, since that happens if we get control
      // back when committing the entered answer.
      if (SystemSettingUI == false)
      {
        HandleSaveTextEntryAnswer(null);
      }
      SystemSettingUI = true;
      QuantityField.Focus();
      SystemSettingUI = false;
    }

    public void OnUnitIsCompleteQuantityPreviewKeyUp(System.Windows.Controls.TextBox QuantityField, System.Windows.Input.KeyEventArgs e)
    {
      if (UnitIsCompleteDisplayControl != null && UnitIsCompleteDisplayControl.Visibility == Visibility.Visible
          && QuantityField.Visibility == Visibility.Visible)
      {
        if (e.Key == System.Windows.Input.Key.Return || e.Key == System.Windows.Input.Key.Enter)
        {
          this.HandleSaveTextEntryQuantity(null, true, (CurrentConfiguratorState == CurrentConfiguratorState.EditingProductSelection));
          if (IsUnitComplete == true)
          {
            ShowUnitIsCompleteUI();
          }

          e.Handled = true;
        }
      }
    }
    #endregion IUnitIsCompleteDisplayHost methods

    #region "Specific to the WPF shared control"
    public void HandleAfterFirstRendered()
    {
      // Column widths are applied only after the first render, when the star sizing can take
      // effect.
      colLeftSide.Width = new GridLength(m_dLeftSideRelativeWidth, GridUnitType.Star);
      colRightSide.Width = new GridLength(m_dRightSideRelativeWidth, GridUnitType.Star);
    }

    private void butShowOrCollapseDrawing_Checked(object sender, RoutedEventArgs e)
    {
      // Checked means collapsed, so the tooltip then offers to show the drawing again.
      CollapseDrawingSection();
      butShowOrCollapseDrawing.ToolTip = DecGraphicResources.Strings.ShowDrawingSectionTooltip;
    }

    private void butShowOrCollapseDrawing_Unchecked(object sender, RoutedEventArgs e)
    {
      ShowDrawingSection();
      butShowOrCollapseDrawing.ToolTip = DecGraphicResources.Strings.CollapseDrawingSectionTooltip;
    }
    #endregion "specific to the WPF shared control"

    #region Right Click Context Menu
    private void mnuViewLastRule_Click(object sender, RoutedEventArgs e)
    {
      PkScriptHistoryList aQAHistoryList = new PkScriptHistoryList("QAHistory");

      if (Configuration.WindowGroup != null)
      {
        // show everything
        foreach (PkScriptHistoryList historyList in ConfigurationSessionHelper.GetAllQAHistoryLogs(Configuration.WindowGroup, true, true))
        {
          // Only Hide entries with no question are listed, which are the rules that hid whole
          // groups.
          aQAHistoryList.AddRange(historyList.FindAll(
            obj => (obj.Action == "Hide"
            && String.IsNullOrEmpty(((QAHistoryEntry)obj).Question))
          ));
        }
      }

      if (aQAHistoryList.Count > 0)
      {
        PkScriptHistoryViewer aViewForm = new PkScriptHistoryViewer(Configuration.FormIcon);
        aViewForm.Initialize(aQAHistoryList);
        aViewForm.ShowDialog();
      }
      else
      {
        System.Windows.MessageBox.Show(DecGraphicResources.Strings.NoRuleHistoryMessage, DecGraphicResources.Strings.NoRuleHistoryCaption, MessageBoxButton.OK, MessageBoxImage.None);
      }
    }

    private void mnuViewLastRuleAnswerHeader_Click(object sender, RoutedEventArgs e)
    {
      // Collate the log entries that belong to the selected question.
      PkScriptHistoryList aQAHistoryList = new PkScriptHistoryList("QAHistory");

      if (Configuration.WindowGroup != null && SelectedQuestion != null && SelectedQuestion.QuestionInfo != null)
      {
        string sQuestionGroupName = null;
        string sQuestionName = null;
        bool bIsForStandardQuestion = false;
        bool bIsForUQG = false;

        // Grille questions are logged under fixed group and question names instead of their
        // backend names. Any class not listed here finds no history.
        switch (SelectedQuestion.QuestionInfo.QuestionClass)
        {
          case QuestionClass.YesNoMaybeAnswer:
          case QuestionClass.YesNoMaybeAnswerWithDimension:
          case QuestionClass.YesNoMaybeAnswerWithTextEntry:
            sQuestionGroupName = SelectedQuestion.QuestionInfo.QuestionGroup.BackendName;
            sQuestionName = SelectedQuestion.QuestionInfo.Question.BackendName;
            bIsForStandardQuestion = true;
            break;
          case QuestionClass.YesNoMaybeGrid:
            sQuestionGroupName = SelectedQuestion.QuestionInfo.QuestionGroup.BackendName;
            sQuestionName = SelectedQuestion.QuestionInfo.Question.BackendName;
            bIsForUQG = true;
            break;
          case QuestionClass.YesNoMaybeNoGridDimension:
          case QuestionClass.YesNoMaybeAnswerGrid:
            sQuestionGroupName = "Grilles";
            sQuestionName = SelectedQuestion.QuestionInfo.Question.BackendName;
            bIsForStandardQuestion = true;
            break;
          case QuestionClass.GrilleType:
          case QuestionClass.GrilleTypeNoDimensions:
            sQuestionGroupName = "Grilles";
            sQuestionName = "Grille Type";
            bIsForStandardQuestion = true;
            break;
          case QuestionClass.GrillePattern:
          case QuestionClass.GrillePatternNoDimensions:
            sQuestionGroupName = "Grilles";
            sQuestionName = "Grille Pattern";
            bIsForStandardQuestion = true;
            break;
          default:
            break;
        }

        if (bIsForStandardQuestion || bIsForUQG)
        {
          foreach (PkScriptHistoryList historyList in ConfigurationSessionHelper.GetAllQAHistoryLogs(Configuration.WindowGroup, bIsForStandardQuestion, bIsForUQG))
          {
            // Matches Hide entries for this group and question that carry an answer, meaning
            // answers hidden by rules.
            aQAHistoryList.AddRange(historyList.FindAll(
              obj => (obj.Action == "Hide"
                            && (((QAHistoryEntry)obj).QuestionGroup == sQuestionGroupName)
                            && (((QAHistoryEntry)obj).Question == sQuestionName)
                            && (String.IsNullOrEmpty(((QAHistoryEntry)obj).Answer) == false))
            ));
          }
        }
      }

      if (aQAHistoryList.Count > 0)
      {
        PkScriptHistoryViewer aViewForm = new PkScriptHistoryViewer(Configuration.FormIcon);
        aViewForm.Initialize(aQAHistoryList);
        aViewForm.ShowDialog();
      }
      else
      {
        System.Windows.MessageBox.Show(DecGraphicResources.Strings.NoRuleHistoryMessage, DecGraphicResources.Strings.NoRuleHistoryCaption, MessageBoxButton.OK, MessageBoxImage.None);
      }
    }

    #endregion Right Click Context Menu
    #endregion Private Methods
  }
}
