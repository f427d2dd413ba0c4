using System;
using System.Collections;
using System.Windows.Input;

using WeltaRia.Wrap;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.BusinessLogic;
using WeltaRia.DECGraphic.DecGraphicResources;
using WeltaRia.UI;

using Forms = System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using System.Windows.Controls;
using System.Linq;
using WeltaRia.Data;
using System.Windows;
using System.IO;
using System.Windows.Threading;
using System.Windows.Resources;
using System.Collections.Generic;
using System.Windows.Interop;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Interaction logic for UXConfiguratorControl.xaml
    /// </summary>
    public partial class UXConfiguratorControl : UserControl, IUnitIsCompleteDisplayHost
    {
        #region definitions

        private Forms.Timer m_oPreviewResetTimer = null;

        #endregion

        #region methods

        /// <summary>
        /// Rebuilds everything shown for the current window group after an answer changes. The
        /// order matters: layout, mulls and drawing come first, then limitations, then
        /// unit-complete detection, then advancing to the next question, and the message tabs last.
        /// The wait cursor and the mull button states are always restored in the finally block,
        /// including after the early return on error.
        /// </summary>
        private void UpdateTheWorld(Boolean ResetGrilleTruncation, Boolean AutoAdvance = false, SubconfiguratorContextInformation AfterDisplayUnitConfiguratorContext = null, Boolean FirstTimeForConfiguration = false, bool clearAnswerPricingCache = true, string TargetDimension = null, LimitationList nomenclatureMessages = null)
        {
            Mouse.OverrideCursor = Cursors.Wait;
            try
            {
                //Do not allow us to use an AWindowGroupClone for prediction answers after we have refreshed!
                m_oCurrentWindowGroupCloneSnapshot = null;

                // Pricing and predictions still running against the previous state are stopped
                // before the window group is changed under them.
                AbortCustomerPricing();
                AbortAnswerPredictions();

	            try
	            {
		            BusinessLogicDEC.ProcessWindowsetRequestRemoval(WindowGroup);
		            ConfigurationHelper.ProcessWindowsetAddWindow(WindowGroup, Configuration, AddFormBusinessLogic, NumericDisplayParameters);
                    BusinessLogicQandA.AttemptLayoutQuestionChangeUpdate(WindowGroup, AddFormBusinessLogic, Configuration.ConfiguratorAppObject, Configuration.ConfiguratorAppConfig);
                    // Start Ys are calculated here only when DrawMe does not already update them,
                    // so they are ready before the mull groups are calculated.
                    if( !WindowGroup.DrawMeUpdatesStartYs )
                        WindowGroup.CalculateStartYs();
                    WindowGroup.CalcMullWindowGroups( false );
		            if (FirstTimeForConfiguration)
		            {
			            OnceSpecialOrderApproved = false;
			            if (SpecialOrderStatus == SpecialOrderStatus.AlwaysOn)
			            {
				            OnceSpecialOrderApproved = true;
			            }
			            else
			            {
                            // This assumes CalcMullWindowGroups has produced at least one mull
                            // window group. The approval is copied onto both the parent group and
                            // the first mull group so that later refreshes read the same value.
                            AMullWindowGroup firstmullwindowgroup = WindowGroup.mullWindowGroups[0];
				            OnceSpecialOrderApproved = firstmullwindowgroup.CommonDLL.CustomProcessApproved && firstmullwindowgroup.CommonDLL.CustomProcessComplete || firstmullwindowgroup.ParentWindowGroup.OnceSpecialOrderApproved || firstmullwindowgroup.OnceSpecialOrderApproved;
                                
			            }
			            if (OnceSpecialOrderApproved)
			            {
				            WindowGroup.mullWindowGroups[0].ParentWindowGroup.OnceSpecialOrderApproved = true;
				            WindowGroup.mullWindowGroups[0].OnceSpecialOrderApproved = true;
			            }
		            }

		            WindowGroup.DrawMe();
                    WindowGroup.GrilleEngine.ApplyGrilles();
		            WindowGroup.LoadGrillesTruncations(ResetGrilleTruncation);

		            // Nomenclature answers are left untouched during incompatibility review.
		            if (_nomenclatureWindowGroup != null && CurrentConfiguratorState != CurrentConfiguratorState.IncompatibilityReview)
		            {
			            int? oldWindowSetID = NomenclatureWindowSetID;
			            int? newWindowSetID = null;

			            // Must reset any answers to questions that are determined by the first
			            // window in the window group.  Since that window may change based upon the following call.
			            if (BusinessLogicNomenclature.UpdateNomenclatureAnswers(WindowGroup, _nomenclatureWindowGroup, AddFormBusinessLogic))
				            m_bNomenclatureResultsAreStale = true;

			            // The nomenclature group always mirrors the quantity of the real group.
			            _nomenclatureWindowGroup.Quantity = WindowGroup.Quantity;

			            if (_nomenclatureWindowGroup.WindowSets.Count > 0)
				            newWindowSetID = _nomenclatureWindowGroup.WindowSets[0].WSID;

			            // The prediction cache answer is reset only when the window set changes
			            // from one known ID to another. A first assignment from null only records
			            // the new ID, and an unchanged ID leaves both as they are.
			            if (oldWindowSetID != newWindowSetID && oldWindowSetID != null)
			            {
				            // We've changed nomenclature parts. Reset the answer used to cache the predictions.
				            _nomenclatureBrandIDFilterAnswer = null;
				            NomenclatureWindowSetID = newWindowSetID;
			            }
			            else if (oldWindowSetID != newWindowSetID && oldWindowSetID == null)
			            {
				            // We haven't started the nomeclature yet, so the next check for predictions 
				            // should only be based upon the current acumen, not the answers.
				            NomenclatureWindowSetID = newWindowSetID;
			            }
		            }
	            }
                catch (Exception e)
                {
                    ParentForm.DisplayErrorHandlerForm(e);
                    // Returning here skips the limitation, drawing and message refresh, but the
                    // finally block still clears the wait cursor and resets the mull buttons.
                    return;
                }

	            AllMessages = null;
                
                try
                {
                    // If limitation calculation throws, the error is shown and the refresh
                    // continues with an empty message list instead of stopping.
                    AllMessages = WindowGroup.CalcAllLimitations(false, false, ForEdit);
                }
                catch (Exception e)
                {
                    ParentForm.DisplayErrorHandlerForm(e);
                }
                if (AllMessages == null)
                {
                    AllMessages = new ArrayList();

                }
                // Nomenclature messages are appended after the window group's own limitations.
                if (nomenclatureMessages != null)
                    AllMessages.AddRange(nomenclatureMessages);

                if (ctrlDrawingContainer.DrawingContainerInitialized)
                {
                    ctrlDrawingContainer.UpdateDrawing(WindowGroup, Context, SubconfiguratorContextInformation, CurrentConfiguratorState);
                }
	            UpdateProductPhotos();

                bool oldIsUnitComplete = IsUnitComplete;

                IsUnitComplete = BusinessLogicDEC.DetermineIfUnitComplete(AllMessages, CurrentConfiguratorState, WindowGroup);

                // AutoAdvance and None are the two modes in which completing the unit may trigger
                // the Unit Is Complete UI.
                NoUnAnsweredIndications autoAdvanceSpeed = Configuration.ConfiguratorAppConfig.NoUnAnsweredIndication;

                bool allowAutoAdvanceOnLocked = autoAdvanceSpeed == NoUnAnsweredIndications.AutoAdvance || autoAdvanceSpeed == NoUnAnsweredIndications.None;

                // With assessment mulling enabled, a complete unit gets the notify-only
                // mulled-addition message instead of the Unit Is Complete message. The two
                // messages are never both added.
                if (IsUnitComplete && EnableAssessmentMulling)
	            {
		            var unitCompleteInMull = new Limitations();
		            unitCompleteInMull.LimitationType = LimitationTypes.Misc;
                    unitCompleteInMull.LimitationLevel = LimitationLevels.NotifyOnly;	// The Unit is complete message sets this to NotifyOnly
		            unitCompleteInMull.Message = Strings.TheMulledAdditionToThisUnitIsNotComplete;
		            unitCompleteInMull.ReferenceToSource = string.Empty;
		            // Index 0 keeps this message ahead of every limitation.
		            AllMessages.Insert(0, unitCompleteInMull);	// Put the Unit Complete message first.
	            }
	            else if (IsUnitComplete && allowAutoAdvanceOnLocked)
	            {
		            // Even though we're adding our unit is complete message, that message doesn't display on the top anywhere for the new UX
		            // We have to update various controls' IsLocked visuals by hand if we're required to move
		            // to the next question.
                    var unitComplete = new Limitations();
		            unitComplete.LimitationType = LimitationTypes.Misc;
		            unitComplete.LimitationLevel = LimitationLevels.UnitIsCompleteCheck;	// The Unit is complete message sets this to light yellow
		            unitComplete.Message = Strings.UnitIsComplete;
		            unitComplete.ReferenceToSource = string.Empty;
		            AllMessages.Insert(0, unitComplete);	// Put the Unit Complete message first.
	            }
	            var AfterDisplayUnitConfiguratorFlag = AfterDisplayUnitConfiguratorContext != null;

	            // Only show the Show Unit is Completed UI if the Unit wasn't complete before during the config session and we have a valid Sub configuraotr context
	            var showUnitIsCompletedUI = IsUnitComplete && (!oldIsUnitComplete || (AfterDisplayUnitConfiguratorContext != null && AfterDisplayUnitConfiguratorContext.DisplayingUnitIsCompleteUI));
                // Both operands are plain bools, so the non-short-circuit & gives the same result
                // as &&.
                bool triggerUnitComplete = showUnitIsCompletedUI & allowAutoAdvanceOnLocked;

                if (CurrentConfiguratorState == CurrentConfiguratorState.IncompatibilityReview && TabsAndMessagesControl != null && TabsAndMessagesControl.IsUsingCustomerPricing)
	            {
		            RefreshCustomerPricing();
	            }

	            // The visual indicator collections are rebuilt from the final message list,
	            // including any inserted Unit Is Complete message.
	            BusinessLogicDEC.CalculateLimitationLocation(AllMessages, WindowGroup, false, ref m_oMullVisualIndicators, ref m_oWindowVisualIndicators, ref m_oWindowsetVisualIndicators);
                txtQuantity.Text = WindowGroup.Quantity.ToString();

                // Do the work to autoAdvance if we still need to do so.
                if (showUnitIsCompletedUI && !triggerUnitComplete)
	            {
		            var researchUnanswered = false;
                    QuestionControlWPF conQuestion;

		            switch (autoAdvanceSpeed)
		            {
		                case NoUnAnsweredIndications.Highlight:
		                    // Do not advance questions at all if we are in highlight mode
		                    // "Refresh" the answer selection to static the result of being able to lock questions.
		                    SetSelectedQuestion(null, QuestionSelectedScrollBehavior.BringIntoView);
		                    AutoAdvance = false;
		                    break;
		                case NoUnAnsweredIndications.AutoAdvance:	// Just take us to the next question
                        case NoUnAnsweredIndications.None:
	                            // First we want to look only in the Dimension options to see if there is a next question
	                            if (DimensionsSection != null)
	                            {
	                                QuestionControlWPF nextUnansweredQuestionInDimensions = null;
	                                // When the section has any question controls, one of them
	                                // always ends up selected, even if every one is locked. The
	                                // loop stops at the first point where the candidate is
	                                // unlocked.
	                                foreach (var quesContorl in DimensionsSection.GetQuestionControls())
	                                {
	                                    if (nextUnansweredQuestionInDimensions == null)
	                                    {
	                                        nextUnansweredQuestionInDimensions = quesContorl;
	                                        researchUnanswered = (!nextUnansweredQuestionInDimensions.QuestionInfo.IsLocked);
	                                    }
	                                    else if (!nextUnansweredQuestionInDimensions.QuestionInfo.IsLocked)
	                                    {
	                                        nextUnansweredQuestionInDimensions = quesContorl;
	                                        researchUnanswered = true;
	                                    }

	                                    // First unanswered question that we find... select it.
	                                    if (researchUnanswered)
	                                        break;
	                                }

	                                if (nextUnansweredQuestionInDimensions != null)
	                                {
	                                    SetSelectedQuestion(nextUnansweredQuestionInDimensions, QuestionSelectedScrollBehavior.ScrollToMiddle);
	                                    // Clearing AutoAdvance stops RefreshLeftHandSideSections
	                                    // from moving the focus away from this selection.
	                                    AutoAdvance = false; // Auto advance taken care of in the Dimension's loop above.
	                                    break;
	                                }
	                            }

	                            // If there is no Dimensions section, or there are no missing Dimension question answers
	                            // then we want to look for the next missing Manufacturing & Options answer.
	                            const QuestionSectionType sectionToLookIn = QuestionSectionType.Manufacturing;
	                            conQuestion = null;
	                            // Only Manufacturing sections are searched, and the search stops
	                            // in the first section where an unlocked question was found.
	                            foreach (QuestionHeaderControlWPF stackPanelItem in stackPanelAccordion.Children)
	                            {
	                                if (stackPanelItem.QuestionSectionInformation.SectionType == sectionToLookIn)
	                                {
	                                    foreach (var conQuestionInLoop in stackPanelItem.GetQuestionControls())
	                                    {
	                                        if (conQuestion == null)
	                                        {
	                                            conQuestion = conQuestionInLoop;
	                                            researchUnanswered = (!conQuestion.QuestionInfo.IsLocked);
	                                        }
	                                        else if (!conQuestion.QuestionInfo.IsLocked)
	                                        {
	                                            conQuestion = conQuestionInLoop;
	                                            researchUnanswered = true;
	                                        }

	                                        // First unanswered question that we find... select it.
	                                        if (researchUnanswered)
	                                            break;
	                                    }
	                                }

	                                // Dont look for the next section if we have found one unanswered.
	                                if (researchUnanswered)
	                                    break;
	                            }

	                            if (conQuestion != null)
	                            {
	                                SetSelectedQuestion(conQuestion, QuestionSelectedScrollBehavior.ScrollToMiddle);
	                                AutoAdvance = false; // Auto advance taken care of in the section's loop above.
	                                break;
	                            }

	                            break;
	                    }
                    }

	             if (triggerUnitComplete)
	             {
		        // This stays true only while the left-hand sections refresh, so they do not pick a
		        // question themselves. It is cleared again before the Unit Is Complete UI is
		        // shown.
		        SkipQuestionSelectionOnRefresh = true;
	                    // Stop auto advance when UnitComplete occurs.
	                    AutoAdvance = false;
	            }


                UpdateAssessmentMismatches();

                // Focus is tried only when AutoAdvance survived the steps above; otherwise the
                // scroll position is left unchanged.
                RefreshLeftHandSideSections(AutoAdvance, AfterDisplayUnitConfiguratorFlag == true, AutoAdvance == true ? QuestionSelectedScrollBehavior.TryAutoFocus : QuestionSelectedScrollBehavior.DoNotMove, TargetDimension);


                if (TabsAndMessagesControl != null)
                {
                    //If there is an Added MyFavorites key on the page, then we are supposed to add it here to the messages which will reach
                    //the UpdateMessages(messages) function. We should remove it from the member variable m_MyFavoritePKUpdateMessage so that
                    // This can only happen once per postback.
                    if (m_MyFavoritePKUpdateMessage != null && m_MyFavoritePKUpdateMessage.Count > 0)
                    {
                        AllMessages.AddRange(m_MyFavoritePKUpdateMessage);
                        // Clearing the list after adding it makes the favorites message appear in
                        // only one refresh.
                        m_MyFavoritePKUpdateMessage = null;
                    }

                    // Sub configurators do not push their messages into the tab control; only the
                    // current tab is refreshed.
                    if (SubconfiguratorContextInformation == null)
	                {
	                    TabsAndMessagesControl.RefreshMessages(AllMessages);
	                }
	                TabsAndMessagesControl.RefreshCurrentTab();
	            }

	            if (triggerUnitComplete)
	            {
		            // Let the auto advance method have one more chance to figure out where it set the focus.
		            SkipQuestionSelectionOnRefresh = false;
		            ShowUnitIsCompleteUI();
	            }

                if (CurrentConfiguratorState == CurrentConfiguratorState.AssessmentReview)
	            {
		            RefreshAdvancedAnswerSection();
	            }				

            }
            finally
            {
                Mouse.OverrideCursor = null;

                // These run in finally so the mull buttons reflect the state even when the refresh
                // returned early or threw.
                SetMullUnitButtonEnabledAndVisibility();
                SetMullUnitCopyButtonEnabledAndVisibility();
                SetCustomMullRegionEnabledAndVisibility();
				
                if (UnitIsCompleteDisplayControl != null)
                {
                    // The display control can offer mulling only when the mull button is both
                    // enabled and visible.
                    UnitIsCompleteDisplayControl.SetMullVisibility(butMullUnit.IsEnabled && butMullUnit.Visibility == Visibility.Visible, EnableAssessmentMulling);
                }
            }
        }

        /// <summary>
        /// Shows or hides the answer preview drawing. Hiding also clears m_oAnswerShowingPreview,
        /// which RedrawDefaultRenderControl uses to tell whether a preview is active.
        /// </summary>
        private void SetShowingPreview(bool showingPreview)
        {
            if (showingPreview)
            {
                brdClickToSelect.Visibility = Visibility.Hidden;

                if (m_oAnswerShowingPreview.CachedPreviewDrawings == null)
                {
                    // A zoom cursor set by the answer control is kept. Otherwise the cursor is
                    // Wait while preview drawings are not cached yet, and Hand once they are.
                    if (!m_oAnswerShowingPreview.Cursor.ToString().EndsWith(AnswerControlWPF.ZoomCursorFilename))
                        m_oAnswerShowingPreview.Cursor = Cursors.Wait;
                }
                else
                {
                    if (!m_oAnswerShowingPreview.Cursor.ToString().EndsWith(AnswerControlWPF.ZoomCursorFilename))
                        m_oAnswerShowingPreview.Cursor = Cursors.Hand;
                }

                ctrlDrawingContainer.ShowPreview(m_oAnswerShowingPreview.CachedPreviewDrawings);
            }
            else
            {
                ctrlDrawingContainer.HidePreview();

                m_oAnswerShowingPreview = null;
                // The click-to-select hint is never shown in the nomenclature filter context.
                brdClickToSelect.Visibility = (Context == ConfigurationSessionContexts.NomenclatureFilter) ? Visibility.Collapsed : Visibility.Visible;
            }
        }

        //
        // This event is the underlying controller for the preview system.  Upon the expiration
        // of the timer, it will check an internal variable to see if we truly should reset the
        // drawing control back to the default archetype, or if we were actually still wanting to
        // hold the drawing control happy with the zoom shot we have added.
        //
        private void RedrawDefaultRenderControl(object source, EventArgs e)
        {
            // The timer is stopped first so it fires once per preview, whichever path triggered
            // it.
            if (m_oPreviewResetTimer != null)
                m_oPreviewResetTimer.Stop();

            if (m_oAnswerShowingPreview != null)// This means we already showed a preview that has not yet timed out.
            {
                // A timer tick (non-null source) keeps the preview while
                // m_bIgnorePreviewResetTimer is true. A direct call with a null source always
                // hides the preview.
                if (!(source != null && m_bIgnorePreviewResetTimer == true))
                    SetShowingPreview(false);
            }
        }

        private void UpdateProductPhotos()
        {
            var productPhotos = BusinessLogicDEC.GetProductPhotos(WindowGroup);

            // The visualization column exists only while there are product photos to show.
            if (SetUpProductPhotos(productPhotos))
            {
                // Show the Visualization grid splitter and visualization column if not showing.
                bool turnedOnSplitter = brdVisualization.Visibility == Visibility.Collapsed;
                brdVisualization.Visibility = Visibility.Visible;
                splVisualization.Visibility = Visibility.Visible;
                // The 3.2:1.8 ratio is applied only when the column was collapsed, so a width the
                // user set with the splitter survives later refreshes.
                if (turnedOnSplitter)
                {
                    colMain.Width = new GridLength(3.2, GridUnitType.Star);
                    colVisualization.Width = new GridLength(1.8, GridUnitType.Star);
                }
            }
            else
            {
                // Hide the Visualization grid splitter and visualization column.
                brdVisualization.Visibility = Visibility.Collapsed;
                splVisualization.Visibility = Visibility.Collapsed;
                // A zero star width leaves all the space to the main column while the photos are
                // hidden.
                colMain.Width = new GridLength(1, GridUnitType.Star);
                colVisualization.Width = new GridLength(0, GridUnitType.Star);
            }
        }
        
        private bool SetUpProductPhotos(DrawingSectionList availableDrawings)
        {
            // Returns false when the helper builds no control, which tells the caller to collapse
            // the photo column.
            var visualizationControl = ConfigurationHelper.SetupProductPhotos(availableDrawings, CurrentConfigurationBrandID, Configuration, SubconfiguratorContextInformation != null, CurrentStyles, this.Resources.MergedDictionaries);

            if (visualizationControl != null)
            {
                brdVisualization.Child = visualizationControl;
                return true;
            }
            return false;
        }

        //
        // The drawing container has changed its enablement, so we need to take small steps
        // to update the miscellaneous controls dependent upon this state.
        //
        private void ctrlDrawingContainer_DrawingEnabledChanged(bool enabled)
        {
            // The large-image button follows the drawing container's enablement.
            butViewImageLarge.IsEnabled = enabled;
        }

        #endregion

        

        #region UI event handlers

        /// <summary>
        /// Keeps the nomenclature section only through the two-argument overload, where that choice
        /// is explicit; this overload removes it.
        /// </summary>
        private void RemoveAllSections(Boolean bKeepProductSelectionSection = false)
        {
            RemoveAllSections(bKeepProductSelectionSection, false);
        }

        private void RemoveAllSections(Boolean KeepProductSelectionSection, Boolean keepNomenclatureSelectionSection)
        {
            SetNomenclatureSectionExpanded();

            var sectionsToRemove = new List<QuestionHeaderControlWPF>();

            foreach (QuestionHeaderControlWPF section in stackPanelAccordion.Children)
            {
                // A section is kept only when its keep flag is set and it is that exact section
                // instance; everything else is removed.
                if (!(KeepProductSelectionSection && section == ProductSelectionSection))
                {
                    if (!(keepNomenclatureSelectionSection && section == NomenclatureSection))
                    {
                        sectionsToRemove.Add(section);
                    }
                }
            }

            // Remove all sections from item control
            foreach (var section in sectionsToRemove)
            {
                // Remove all children activex contorls and all subsections.
                RemoveSectionSubStructure(section);

                stackPanelAccordion.Children.Remove(section); // Remove from item control.
                // Removed headers go back into the pool instead of being discarded.
                QuestionHeaderObjects.Enqueue(section);
            }
        }

        private void RemoveSectionSubStructure(QuestionHeaderControlWPF SectionControl)
        {
            foreach (var question in SectionControl.GetQuestionControls())
            {
                question.MouseLeftButtonDown -= new MouseButtonEventHandler(oQuestionControl_MouseLeftButtonDown);
                QuestionObjects.Enqueue(question);
            }

            foreach (var subSection in SectionControl.GetSubsectionControls())
            {
                subSection.HandleExpandedChanging -= new QuestionHeaderControlWPF.QuestionHeaderExpandedChanging(oSection_HandleExpandedChanging);
                subSection.HandleHeaderButtonClicked -= oSection_HandleHeaderButtonClicked;
                subSection.stackPanelQuestions.Children.Clear();
                QuestionHeaderObjects.Enqueue(subSection);
            }

            SectionControl.HandleExpandedChanging -= new QuestionHeaderControlWPF.QuestionHeaderExpandedChanging(oSection_HandleExpandedChanging);
            SectionControl.HandleHeaderButtonClicked -= oSection_HandleHeaderButtonClicked;
            SectionControl.stackPanelQuestions.Children.Clear();
        }

        /// <summary>
        /// Removes every child after Index and keeps Index itself. For example, with Count=5 and
        /// Index=1, children 4, 3 and 2 are removed. Iterating backwards keeps the lower indices
        /// valid while removing. Index=-1 clears all children.
        /// </summary>
        public void ClearQuestionsAfter(QuestionHeaderControlWPF SectionToClear, int Index)
        {
            for (int x = SectionToClear.stackPanelQuestions.Children.Count - 1; x > Index; x--)
            {
                var q = ((UserControl)SectionToClear.stackPanelQuestions.Children[x]);

                if (q is QuestionControlWPF)
                {
                    var q2 = (QuestionControlWPF)q;
                    q2.MouseLeftButtonDown -= new MouseButtonEventHandler(oQuestionControl_MouseLeftButtonDown);
                    // Question controls are unhooked and returned to the pool; header controls
                    // also have their substructure released first.
                    QuestionObjects.Enqueue(q2);
                }
                else if (q is QuestionHeaderControlWPF)
                {
                    var qh2 = (QuestionHeaderControlWPF)q;
                    RemoveSectionSubStructure(qh2);
                    QuestionHeaderObjects.Enqueue(qh2);
                }
                SectionToClear.stackPanelQuestions.Children.Remove(q);
            }
        }
        #endregion

        #region private methods to add to the question header an icon if needed to launch an InfoLink

        private void AddQuestionHeaderIcons(QuestionHeaderControlWPF QuestionHeaderControl)
        {
	        // The info link source comes from either the question group or the grille question
	        // group, with the question group taking priority. When neither is present, no icon is
	        // added.
	        string infoLinkURL = null;	// If not null then these have been populated
	        string infoLinkIconPath = null;
	        string toolTipMessage = null;
	        if (QuestionHeaderControl.QuestionSectionInformation.QuestionGroup != null)
	        {
		        infoLinkURL = QuestionHeaderControl.QuestionSectionInformation.QuestionGroup.InfoLinkURL;
		        infoLinkIconPath = QuestionHeaderControl.QuestionSectionInformation.QuestionGroup.InfoLinkIconURL;
		        toolTipMessage = QuestionHeaderControl.QuestionSectionInformation.QuestionGroup.InfoLinkToolTipMessage;
	        }
	        else if (QuestionHeaderControl.QuestionSectionInformation.GrilleQuestionGroup != null)
	        {
		        infoLinkURL = QuestionHeaderControl.QuestionSectionInformation.GrilleQuestionGroup.InfoLinkURL;
		        infoLinkIconPath = QuestionHeaderControl.QuestionSectionInformation.GrilleQuestionGroup.InfoLinkIconURL;
		        toolTipMessage = QuestionHeaderControl.QuestionSectionInformation.GrilleQuestionGroup.InfoLinkToolTipMessage;
	        }


	        Boolean placeInfoLinkIconNow = !string.IsNullOrEmpty(infoLinkURL);

	        if (placeInfoLinkIconNow)
	        {
		        try
		        {
			        // First throws when the section has no questions, and the missing brand lookup
			        // would throw too; both are swallowed below, so the header just gets no icon.
			        var brandID = QuestionHeaderControl.QuestionSectionInformation.EnumerateQuestions().First().BrandID;
			        var brandDataAccessInfo = Configuration.AllDataAccess.All[brandID]; // Consider performance implications with large number of questions
			        // The tooltip falls back from the group's own text, to the configured default,
			        // to the built-in string.
			        if (string.IsNullOrEmpty(toolTipMessage))
			            toolTipMessage = Configuration.ConfiguratorAppConfig.InfoLinkDefaultToolTipMessageQuestionGroup;

			        if (string.IsNullOrEmpty(toolTipMessage))
			            toolTipMessage = Strings.DefaultQuestionGroupInfoLinkToolTip;

		            // Handle defauls and garbage information in the icon parameters
		            if (string.IsNullOrEmpty(infoLinkIconPath) || !File.Exists(Path.Combine(brandDataAccessInfo.ConfiguratorImagesPath, infoLinkIconPath.TrimStart("\\/".ToCharArray()))))
			        {
				        infoLinkIconPath = Configuration.ConfiguratorAppConfig.DefaultInfolinkIconURL;
				        if (!File.Exists(Path.Combine(brandDataAccessInfo.ConfiguratorImagesPath, infoLinkIconPath.TrimStart("\\/".ToCharArray()))))
					        infoLinkIconPath = "..\\" + infoLinkIconPath.TrimStart("\\/".ToCharArray());
			        };

			        QuestionHeaderControl.AddInfoLinkIcon(Path.Combine(brandDataAccessInfo.ConfiguratorImagesPath, infoLinkIconPath.TrimStart("\\/".ToCharArray())),
						        new InfoLinkInfo(infoLinkURL, brandID),
                                new MouseButtonEventHandler(QuestionIcon_MouseLeftButtonDown),
						        toolTipMessage,
						        this.QuestionGroupImageStyle);

		        }
		        catch
		        {
			        //Eating errors right here
		        }
	        }
        }

        #endregion

        #region private methods to add to the question an icon if needed to launch an InfoLink
	    
        private void AddQuestionIcons(QuestionControlWPF QuestionControl)
        {
            LegendIcons icon;
            switch (QuestionControl.QuestionInfo.StopType)
            {
                case StopTypeEnum.HardStop:
                    icon = LegendIcons.HardStop;
                    break;
                case StopTypeEnum.SoftStop:
                    icon = LegendIcons.SoftStop;
                    break;
                case StopTypeEnum.DontAllowOrder:
                    icon = LegendIcons.CannotOrder;
                    break;
                case StopTypeEnum.DontAllowCertify:
                    icon = LegendIcons.CannotCertify;
                    break;
                default:
                    icon = LegendIcons.None;
                    break;
            }
            if (icon != LegendIcons.None)
            {
                // UsedLegendIcons accumulates flags across all questions, so the legend can list
                // every icon in use.
                UsedLegendIcons |= icon;
                QuestionControl.AddIcon(icon, new MouseButtonEventHandler(QuestionIcon_MouseLeftButtonDown), this.QuestionImageStyle);
            }

            if (QuestionControl.QuestionInfo.IsLocked)
            {
                UsedLegendIcons |= LegendIcons.Locked;
                QuestionControl.AddIcon(LegendIcons.Locked, new MouseButtonEventHandler(QuestionIcon_MouseLeftButtonDown), this.QuestionImageStyle);
            }

	        // Favorites icons are never shown in the SunRoom configurator.
	        if (((IDataAccess)Configuration.MainDataAccess).InSunRoomConfigurator == false) // Do not show favorites indication in SunRoom.
	        {
		        if (QuestionControl.QuestionInfo.MatchesPreference)
		        {
			        UsedLegendIcons |= LegendIcons.MatchesPreference;
                    QuestionControl.AddIcon(LegendIcons.MatchesPreference, new MouseButtonEventHandler(QuestionIcon_MouseLeftButtonDown), this.QuestionImageStyle);
		        }
		        if (QuestionControl.QuestionInfo.DoesNotMatchPreference)	// This information won't exist in SunRoom Configurator
		        {
			        UsedLegendIcons |= LegendIcons.DoesNotMatchPreference;
                    QuestionControl.AddIcon(LegendIcons.DoesNotMatchPreference, new MouseButtonEventHandler(QuestionIcon_MouseLeftButtonDown), this.QuestionImageStyle);
		        }
	        }
	        if (QuestionControl.QuestionInfo.MatchesAssessment)
	        {
		        UsedLegendIcons |= LegendIcons.MatchesAssessment;
                QuestionControl.AddIcon(LegendIcons.MatchesAssessment, new MouseButtonEventHandler(QuestionIcon_MouseLeftButtonDown), this.QuestionImageStyle);
	        }
            if (BusinessLogicQandA.IsAnswerToQuestionDefaultedWithConfigurationAndSecuritySettingsCheck(QuestionControl.QuestionInfo, Configuration.ConfiguratorAppObject))
	        {
		        UsedLegendIcons |= LegendIcons.QuestionHasDefaultedAnswer;
                // The defaulted-answer icon gets a do-nothing click handler, unlike the other
                // icons.
                QuestionControl.AddIcon(LegendIcons.QuestionHasDefaultedAnswer, new MouseButtonEventHandler((sender, e) => { }), this.QuestionImageStyle);
			}
	        string infoLinkURL = null;	// If not null then these have been populated
	        string infoLinkIconPath = null;
	        string toolTipMessage = null;
			// Only the URL and icon path come from the question. toolTipMessage is still null
			// here, so the configured default or the built-in string is always used.
			QuestionControl.QuestionInfo.GetInfoLinkInformation(out infoLinkURL, out infoLinkIconPath);
            
	        Boolean placeInfoLinkIconNow = !string.IsNullOrEmpty(infoLinkURL);

	        if (placeInfoLinkIconNow)
	        {
		        try
		        {
                    if (string.IsNullOrEmpty(toolTipMessage))
                        toolTipMessage = Configuration.ConfiguratorAppConfig.InfoLinkDefaultToolTipMessageQuestion;
                    
                    if (string.IsNullOrEmpty(toolTipMessage))
		                toolTipMessage = Strings.DefaultQuestionInfoLinkToolTip;
 

                    int brandID = QuestionControl.QuestionInfo.BrandID;
		            var brandDataAccessInfo = Configuration.AllDataAccess.All[brandID]; // Consider performance implications with large number of questions

		            // Handle defauls and garbage information in the icon parameters
		            if (string.IsNullOrEmpty(infoLinkIconPath) || !File.Exists(Path.Combine(brandDataAccessInfo.ConfiguratorImagesPath, infoLinkIconPath.TrimStart("\\/".ToCharArray()))))
		            {
		                infoLinkIconPath = Configuration.ConfiguratorAppConfig.DefaultInfolinkIconURL;
		                if (!File.Exists(Path.Combine(brandDataAccessInfo.ConfiguratorImagesPath, infoLinkIconPath.TrimStart("\\/".ToCharArray()))))
		                    infoLinkIconPath = "..\\" + infoLinkIconPath.TrimStart("\\/".ToCharArray());
		            };

			        QuestionControl.AddInfoLinkIcon(
						        brandDataAccessInfo.ConfiguratorImagesPath + "\\" + infoLinkIconPath,
						        new InfoLinkInfo(infoLinkURL, brandID),
                                new MouseButtonEventHandler(QuestionIcon_MouseLeftButtonDown),
						        toolTipMessage, 
						        this.QuestionImageStyle);    // Use Static Message if that is what is going to be used by the infolink, or else use a Default Message if the InfolinkMessage is null

		        }
		        catch
		        {
			        //Eating errors right here
		        }
	        }
        }
        #endregion

	}
}
