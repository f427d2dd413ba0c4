/*
 * Rebuilds the left-hand accordion of question sections and then puts the user back on a suitable
 * question. RefreshLeftHandSideSections first saves the expanded state of every existing header
 * control and takes a QuestionInfoForReselection snapshot of the selected question, because the
 * old controls are discarded afterwards. It then works out the selected windows, mulls and
 * windowsets, regenerates the nomenclature, product-selection and Q&A sections, and appends each
 * through AddTopLevelSectionToUI, which reapplies the saved expanded flags. After that it
 * refreshes the legend, filters limitation messages to the selected objects when a subconfigurator
 * is open, and calls SelectAppropriateQuestion. SelectAppropriateQuestion matches the snapshot to
 * a new control through FindQuestion and PickCorrespondingBreakout, and can then auto-advance.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Media;
using System.Reflection.Emit;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media.Animation;
using ZALDETIA.CommonLibrary;
using WeltaRia.BusinessLogic;
using WeltaRia.DECGraphic.DecGraphicResources;
using System.Windows.Documents;
using System.Windows.Markup;
using System.Runtime.InteropServices;
namespace WeltaRia.DECGraphic
{
    public partial class UXConfiguratorControl : UserControl, IUnitIsCompleteDisplayHost
    {
        /// <summary>
        /// Tears down and rebuilds every top-level section from the current WindowGroup.
        /// AutoAdvance, TargetDimension and scrollBehavior are passed to SelectAppropriateQuestion
        /// at the end. AfterDisplaySubconfigurator skips saving the expanded states, so the
        /// dictionaries keep the values saved before the subconfigurator was shown.
        /// </summary>
        private void RefreshLeftHandSideSections(bool AutoAdvance = false, bool AfterDisplaySubconfigurator = false, QuestionSelectedScrollBehavior scrollBehavior = QuestionSelectedScrollBehavior.BringIntoView, string TargetDimension = null)
        {
            // Clears the legend flags so none carry over from the previous build;
            // UpdateLegendIcons later shows only the flags present in UsedLegendIcons at that
            // point.
            UsedLegendIcons = LegendIcons.None;
            // Stays null when nothing is selected. SelectAppropriateQuestion then has nothing to
            // reselect and, if auto-advancing, falls back to the first auto-advance question.
            QuestionInfoForReselection oQuestionInfoForReselection = null;
            if (SelectedQuestion != null)
            {
                // The snapshot must be taken here, before RemoveAllSections, because the selected
                // control belongs to the old section tree.
                oQuestionInfoForReselection = new QuestionInfoForReselection(SelectedQuestion);
            }
            if (!AfterDisplaySubconfigurator)
            {
                // The foreach casts each child to QuestionHeaderControlWPF, so any other kind of
                // element in the accordion would throw InvalidCastException.
                foreach (QuestionHeaderControlWPF oHeaderControl in stackPanelAccordion.Children)
                {
                    if (oHeaderControl.QuestionSectionInformation.SectionType == QuestionSectionType.Questions)
                    {
                        // Questions sections are keyed by section name, so two sections with the
                        // same name share one entry and the later one's state wins.
                        QuestionsSectionExpanded[oHeaderControl.QuestionSectionInformation.SectionName] = oHeaderControl.IsActuallyExpanded;
                    }
                    else if (oHeaderControl.QuestionSectionInformation.SectionType == QuestionSectionType.Wrapping)
                    {
                        // Wrapping sections are keyed by the wrapping's ID, which keeps them
                        // distinct even when their names match.
                        WrappingSectionExpanded[oHeaderControl.QuestionSectionInformation.Wrapping.ID] = oHeaderControl.IsActuallyExpanded;
                        // Wrapping subsections are saved only in the main configurator.
                        // AddTopLevelSectionToUI still restores them in any mode when a key
                        // exists.
                        if (SubconfiguratorContextInformation == null)
                        {
                            foreach (QuestionHeaderControlWPF oSubsection in oHeaderControl.GetSubsectionControls())
                            {
                                WrappingSectionExpanded[oSubsection.QuestionSectionInformation.UniqueIdentifier] = oSubsection.IsActuallyExpanded;
                            }
                        }
                    }
                    else
                    {
                        // Every other section type is keyed by its type alone, so at most one
                        // expanded state is kept per type.
                        SectionTypeExpanded[oHeaderControl.QuestionSectionInformation.SectionType] = oHeaderControl.IsActuallyExpanded;
                        if (oHeaderControl.QuestionSectionInformation.SectionType == QuestionSectionType.Dimensions)
                        {
                            foreach (QuestionHeaderControlWPF oSubsection in oHeaderControl.GetSubsectionControls())
                            {
                                // Dimensions subsections have their own dictionary keyed by
                                // UniqueIdentifier, so a subsection keeps its state across
                                // rebuilds as long as its identifier is unchanged.
                                DimensionsSubsectionExpanded[oSubsection.QuestionSectionInformation.UniqueIdentifier] = oSubsection.IsActuallyExpanded;
                            }
                        }
                    }
                }
            }

            // Only a positive category ID replaces the preference. A result of 0 or less leaves
            // the previous m_iPreferredProductCategoryID for RefreshProductSelectionSection to
            // use.
            int iProductCategoryID = GetCurrentProductCategoryID();
            if (iProductCategoryID > 0)
            {
                m_iPreferredProductCategoryID = iProductCategoryID;
            }

            // Read while the old ProductSelectionSection still exists; it is set to null further
            // down, and GetCurrentGuidedProductSelectionLeafNodeID returns 0 without it.
            m_iSelectedGuidedProductSelectionNodeID = GetCurrentGuidedProductSelectionLeafNodeID();

            // Runs only after the expanded states and the reselection snapshot have been read from
            // the old controls.
            RemoveAllSections();

            // Every legend image is hidden here; UpdateLegendIcons makes visible again only those
            // it reuses.
            foreach (LegendImage oIcon in panelStopTypeLegend.Children)
                oIcon.Visibility = Visibility.Collapsed;

            // Current image items are passed only inside a subconfigurator whose drawing is
            // initialized and outside ConfiguratorEnd; in every other case null is passed.
            List<Guid> oCurrentImageItems = (SubconfiguratorContextInformation != null &&
                                             ctrlDrawingContainer.DrawingContainerInitialized && Context != ConfigurationSessionContexts.ConfiguratorEnd) ? CurrentImageItems : null;
            List<Guid> lngSelectedWindowIDs;
            List<Guid> lngSelectedWindowsetIDs;
            WindowList oSelectedWindows;
            MullList oSelectedHorizontalMulls;
            MullList oSelectedVerticalMulls;
            List<Guid> lngSelectedHorizontalMullIDs;
            List<Guid> lngSelectedVerticalMullIDs;

            BusinessLogicQandA.DetermineSelectedObjects(SubconfiguratorContextInformation != null, WindowGroup, oCurrentImageItems, out lngSelectedWindowIDs, out lngSelectedWindowsetIDs, out oSelectedWindows,
                                                        out lngSelectedVerticalMullIDs, out oSelectedHorizontalMulls, out lngSelectedHorizontalMullIDs, out oSelectedVerticalMulls);

            // Kept on the control because the limitation filtering below and the delete-button
            // logic read them.
            SelectedWindowIDs = lngSelectedWindowIDs;
            SelectedVerticalMullIDs = lngSelectedVerticalMullIDs;
            SelectedHorizontalMullIDs = lngSelectedHorizontalMullIDs;

            // Fills the three indicator dictionaries that later supply the Location labels of
            // limitation messages.
            BusinessLogicQandA.DetermineVisualIndicators(out m_oMullVisualIndicators, out m_oWindowVisualIndicators, out m_oWindowsetVisualIndicators, oSelectedWindows, oSelectedHorizontalMulls, oSelectedVerticalMulls);
            RefreshDrawingMessage();

            // The return value decides whether a product-selection section is built. The windowset
            // and its index written here are used by RefreshProductSelectionSection and
            // SetDeleteButtonEnabledAndVisibility.
            bool blnLegacySelectedWindowsetSet = BusinessLogicDEC.DetermineSelectedWindowset(WindowGroup, SubconfiguratorContextInformation != null, SelectedWindowIDs, out _selectedWindowset, out _selectedWindowsetIndex);

            // Reset so that no product-selection section from the previous build survives when no
            // windowset is selected now.
            ProductSelectionSection = null;
            butCustom.Visibility = Visibility.Collapsed;
            bool bCanChange;
            bool blnProductSelectionIsForChangeWorkflow;
            // Works out both whether the custom button may be shown and whether product selection
            // runs as a change workflow; the second is stored before
            // RefreshProductSelectionSection reads it.
            BusinessLogicQandA.DetermineIfChangeWorkflowPermitted(WindowGroup, _selectedWindowset, SubconfiguratorContextInformation != null, false, out blnProductSelectionIsForChangeWorkflow, out bCanChange);
            butCustom.Visibility = bCanChange ? Visibility.Visible : Visibility.Collapsed;
            ProductSelectionIsForChangeWorkflow = blnProductSelectionIsForChangeWorkflow;
            ChangeWorkflowProductTree = null;

            // Wrapping sections get the view-detail button text only in the main configurator and
            // only when WindowGroup has more than one mull window group.
            bool blnHaveMultipleWrappings = (SubconfiguratorContextInformation == null && WindowGroup.mullWindowGroups.Count > 1);

            // Sections are appended in build order, so the nomenclature section, when present,
            // always sits above the product-selection and Q&A sections.
            if (_nomenclatureWindowGroup != null && SubconfiguratorContextInformation == null)
            {
                CreateNomenclatureSection();
                if (NomenclatureSection != null)
                {
                    AddTopLevelSectionToUI(NomenclatureSection, blnHaveMultipleWrappings);
                }
            }
            if (blnLegacySelectedWindowsetSet)
            {
                // Refreshes FullProductTree, passed by ref, before it is handed to
                // RefreshProductSelectionSection to build a new section.
                ConfigurationSessionHelper.MakeFullProductTree(Configuration, ItemBusinessLogic, Context, m_iSelectedGuidedProductSelectionNodeID,
                                                               IsSubconfigurator, ref FullProductTree, ref m_iPreviousQuoteAssociatedProductGroupCount);
                RefreshProductSelectionSection(FullProductTree, true);
                bool blnHasProductSelectionQuestions = true;
                // With a product list, the section is shown only if it holds question controls.
                // Without one, it is always added.
                if (Configuration.UsingProductList)
                {
                    blnHasProductSelectionQuestions = ProductSelectionSection.HasQuestionControls();
                }
                if (blnHasProductSelectionQuestions)
                {
                    AddTopLevelSectionToUI(ProductSelectionSection, blnHaveMultipleWrappings);
                }
            }
            // Cleared here; AddTopLevelSectionToUI sets DimensionsSection again if a Dimensions
            // section is added below.
            DimensionsSection = null;
            SpecialOrderQuestion = null;
            // After an aborted custom SDL no Q&A sections are generated, so the accordion holds at
            // most the nomenclature and product-selection sections.
            if (CurrentConfiguratorState != CurrentConfiguratorState.HasAbortedACustomSDL)
            {
                if (Configuration.ConfiguratorAppConfig.ShowConflictNotificationMessages)
                {
                    List<QASnapshot> QuestionsToUse = new List<QASnapshot>();
                    if (SelectedQuestion != null)
                    {
                        // The snapshot list is seeded only from the selected question; with no
                        // selection it stays empty.
                        SelectedQuestion.QuestionInfo.BuildQASnapshotList(WindowGroup, null, string.Empty, ref QuestionsToUse, false, null, false);
                    }

                    List<QASnapshot> NewQASnapshots = BusinessLogicQandA.BuildSnapshots(WindowGroup, QuestionsToUse, WindowGroupTipToTipDimensionIDs,
                        WindowSetStaticPropIDs, NumericDisplayParameters, WindowSetDimensionCache,
                        ForceDiffersBreakoutsForQuestions, HorizontalMullExtensibleQuestionsCache, VerticalMullExtensibleQuestionsCache, WrappingQuestionCache,
                        WrappingCategoryCache);

                    // Differences are reported only when a previous snapshot exists and a question
                    // is selected; they go in front of the existing messages.
                    if (OldQASnapshots != null && SelectedQuestion != null)
                    {
                        //There has been a change in configuration while editing the current question (user is already on the right hand side).
                        //We need to see whether the change should be reported in a conflict message.
                        LimitationList DifferenceMessages = BusinessLogicQandA.GetQADifferenceMessages(WindowGroup, OldQASnapshots, NewQASnapshots, false);
                        AllMessages.InsertRange(0, DifferenceMessages);
                    }
                    // The new snapshots become the baseline for the next refresh, even when no
                    // comparison was made.
                    OldQASnapshots = NewQASnapshots;
                }

                // The wrapping index is passed only in ConfiguratorEnd; in every other context it
                // is -1.
                GenerateDecModeQandAParams GenerateDECModeParams = new GenerateDecModeQandAParams(SelectedWindowIDs, oSelectedWindows,  WindowGroup, DimensionPreferences, NonDimensionPreferences, 
                    WindowGroupTipToTipDimensionIDs, SubconfiguratorContextInformation != null, lngSelectedWindowsetIDs, WindowSetStaticPropIDs, NumericDisplayParameters,
                    WindowSetDimensionCache, ForceDiffersBreakoutsForQuestions, m_oWindowVisualIndicators, m_oMullVisualIndicators, oSelectedHorizontalMulls, oSelectedVerticalMulls, 
                    HorizontalMullExtensibleQuestionsCache, VerticalMullExtensibleQuestionsCache, Context == ConfigurationSessionContexts.ConfiguratorEnd ? SubconfiguratorContextInformation.WrappingIndex : -1, WrappingQuestionCache,
                    WrappingCategoryCache, Configuration.User, OnceSpecialOrderApproved, false, false, false, false, false);
                GenerateDECModeParams.AssessmentWindowGroup = AssessmentWindowGroup;
                oQuestionSectionInformationList = BusinessLogicQandA.GenerateDECModeQandA(GenerateDECModeParams);
                // Sections are flagged against the assessment only when an assessment group exists
                // and the next touch quote's ProductId is below 1.
                if (AssessmentWindowGroup != null && NextLIM != null && NextLIM.TouchQuote != null && NextLIM.TouchQuote.ProductId < 1)
                {
                    BusinessLogicNomenclature.FlagMatchesAssessment(WindowGroup, AssessmentWindowGroup, oQuestionSectionInformationList);
                }
                foreach (QuestionSectionInformation oQuestionSectionInfo in oQuestionSectionInformationList)
                {
                    // Sections for which no header control is created are skipped and never reach
                    // the accordion.
                    QuestionHeaderControlWPF oHeaderControl = CreateQuestionHeaderControlFromSectionInfo(0, oQuestionSectionInfo);
                    if (oHeaderControl != null)
                    {
                        AddTopLevelSectionToUI(oHeaderControl, blnHaveMultipleWrappings);
                    }
                }
            }
            // Runs after all sections are built, so it sees every legend flag set during the
            // rebuild.
            UpdateLegendIcons();


            // The delete button is given the selected windowset and whether any horizontal or
            // vertical mull is selected.
            SetDeleteButtonEnabledAndVisibility(_selectedWindowset, oSelectedVerticalMulls.Count > 0 || oSelectedHorizontalMulls.Count > 0);

            if (ctrlDrawingContainer.DrawingContainerInitialized && Context != ConfigurationSessionContexts.ConfiguratorEnd)
            {
                // The hand cursor appears only when the drawing has primes and there are several
                // windows. Setting null restores the default cursor.
                ctrlDrawingContainer.Cursor = (ctrlDrawingContainer.HasDrawingPrimes() && BusinessLogicQandA.HasMultipleWindows(WindowGroup)) ? Cursors.Hand : null;
            }

            // Messages are filtered only inside a subconfigurator; in the main configurator
            // TabsAndMessagesControl is not refreshed here.
            if (SubconfiguratorContextInformation != null)
            {
                ArrayList lngMessagesToShow = new ArrayList();

                foreach (Limitations oLimitation in AllMessages)
                {
                    // A limitation stays visible unless its source resolves to an object that is
                    // not selected. Sources that are null or of an unhandled type are always
                    // shown.
                    bool bEnabled = true;
                    object oReferencedObject = oLimitation.ReferenceToSource;

                    if (oReferencedObject != null)
                    {
                        LimitationTypes eType = oLimitation.LimitationType;
                        AWindow oWindow = null;
                        AWindowset oWindowset = null;

                        // A mull is checked directly against both selected mull ID lists and sets
                        // neither oWindow nor oWindowset, so the window and windowset checks below
                        // skip it.
                        if (oReferencedObject is Mull)
                        {
                            Guid guiMullId = ((Mull)oReferencedObject).MullID;
                            bEnabled = (SelectedHorizontalMullIDs.Contains(guiMullId) || SelectedVerticalMullIDs.Contains(guiMullId));
                            if (bEnabled && m_oMullVisualIndicators.ContainsKey(((Mull)oReferencedObject).MullID))
                            {
                                // A default indicator is used as the whole label, for example "A:
                                // ". Any other indicator gets the localized mull word in front,
                                // giving that word, a space, the indicator and ": ".
                                if (m_oMullVisualIndicators[((Mull)oReferencedObject).MullID].IsDefault)
                                {
                                    oLimitation.Location = m_oMullVisualIndicators[((Mull)oReferencedObject).MullID] + ": ";
                                }
                                else
                                {
                                    oLimitation.Location = BusinessLogic.Resources.Strings.Mull + " " + m_oMullVisualIndicators[((Mull)oReferencedObject).MullID] + ": ";
                                }
                            }
                        }
                        else if (oReferencedObject is Dimension)
                        {
                            Dimension oDimension = (Dimension)oReferencedObject;
                            // For a plain dimension limitation the owning window is looked up
                            // first and the windowset only if no window owns it. For a windowset
                            // limitation only the windowset is looked up. Other types resolve
                            // nothing, so the message stays enabled.
                            if (eType == LimitationTypes.LimitationDimension)
                            {
                                oWindow = BusinessLogicDEC.GetWindowForDimension(oDimension, WindowGroup);
                                if (oWindow == null)
                                {
                                    oWindowset = BusinessLogicDEC.GetWindowSetForDimension(oDimension, WindowGroup);
                                }
                            }
                            else if (eType == LimitationTypes.WindowSetLimitation)
                            {
                                oWindowset = BusinessLogicDEC.GetWindowSetForDimension(oDimension, WindowGroup);
                            }
                        }
                        else if (oReferencedObject is Question)
                        {
                            // Only question limitations and work-area limitations resolve to a
                            // window; any other type leaves the message enabled.
                            switch (eType)
                            {
                                case LimitationTypes.LimitationQuestion:
                                    oWindow = BusinessLogicDEC.GetWindowForQuestion((Question)oReferencedObject, WindowGroup);
                                    break;
                                case LimitationTypes.WorkAreaLimitation:
                                    oWindow = BusinessLogicDEC.GetWindowForGrilleTypeQuestion((Question)oReferencedObject, WindowGroup);
                                    break;
                            }
                            
                        }
                        else if (oReferencedObject is AGrilleApp)
                        {
                            oWindow = BusinessLogicDEC.GetWindowForGrilleType((AGrilleApp)oReferencedObject, WindowGroup);
                        }
                        else if (oReferencedObject is AGrillePattern)
                        {
                            oWindow = BusinessLogicDEC.GetWindowForGrillePattern((AGrillePattern)oReferencedObject, WindowGroup);
                        }
                        else if (oReferencedObject is AWindow)
                        {
                            oWindow = (AWindow)oReferencedObject;
                        }
                        else if (oReferencedObject is AWindowset)
                        {
                            oWindowset = (AWindowset)oReferencedObject;
                        }
                        else if (oReferencedObject is Glass)
                        {
                            oWindow = BusinessLogicDEC.GetWindowForGlass((Glass)oReferencedObject, WindowGroup);
                        }
                        
                        // A resolved window takes precedence over a windowset. Location is
                        // overwritten only when the object is selected and has an indicator;
                        // otherwise the existing Location is left as it is.
                        if (oWindow != null)
                        {
                            bEnabled = SelectedWindowIDs.Contains(oWindow.ID);
                            if (bEnabled && m_oWindowVisualIndicators.ContainsKey(oWindow))
                            {
                                if (m_oWindowVisualIndicators[oWindow].IsDefault)
                                {
                                    oLimitation.Location = m_oWindowVisualIndicators[oWindow] + ": ";
                                }
                                else
                                {
                                    oLimitation.Location = BusinessLogic.Resources.Strings.Unit + " " + m_oWindowVisualIndicators[oWindow] + ": ";
                                }
                            }
                        }
                        else if (oWindowset != null)
                        {
                            // Checked against the local windowset ID list from
                            // DetermineSelectedObjects, because no windowset ID list is stored on
                            // the control.
                            bEnabled = lngSelectedWindowsetIDs.Contains(oWindowset.ID);
                            if (bEnabled && m_oWindowsetVisualIndicators.ContainsKey(oWindowset))
                            {
                                if (m_oWindowsetVisualIndicators[oWindowset].IsDefault)
                                {
                                    oLimitation.Location = m_oWindowsetVisualIndicators[oWindowset] + ": ";
                                }
                                else
                                {
                                    oLimitation.Location = BusinessLogic.Resources.Strings.Windowset + " " + m_oWindowsetVisualIndicators[oWindowset] + ": ";
                                }
                            }
                        }
                    }

                    if (bEnabled)
                    {
                        lngMessagesToShow.Add(oLimitation);
                    }
                }

                TabsAndMessagesControl.RefreshMessages(lngMessagesToShow);
            }
            // When SkipQuestionSelectionOnRefresh is set the rebuild leaves the selection alone,
            // so the reselection snapshot goes unused.
            if (!SkipQuestionSelectionOnRefresh)
            {
                SelectAppropriateQuestion(oQuestionInfoForReselection, AutoAdvance, TargetDimension, scrollBehavior);
            }
        }

        /// <summary>
        /// Returns the guided product-selection leaf node of the current section, or 0 when there
        /// is no section or it has no section information.
        /// </summary>
        private int GetCurrentGuidedProductSelectionLeafNodeID()
        {
            if (ProductSelectionSection != null && ProductSelectionSection.QuestionSectionInformation != null)
            {
                return ItemBusinessLogic.GetSelectedGuidedProductSelectionLeafNodeID(ProductSelectionSection.QuestionSectionInformation);
            }
            return 0;
        }

        /// <summary>
        /// Restores a section's saved expanded state and appends it to the accordion. A saved value
        /// is applied only when its key exists; otherwise the control keeps its own initial state.
        /// A Dimensions section is also stored in DimensionsSection, and wrapping sections get the
        /// view-detail button when there are several wrappings.
        /// </summary>
        private void AddTopLevelSectionToUI(QuestionHeaderControlWPF SectionControl, bool HaveMultipleWrappings)
        {
            QuestionSectionInformation oSectionInfo = SectionControl.QuestionSectionInformation;
            QuestionSectionType eSectionType = oSectionInfo.SectionType;
            if (eSectionType == QuestionSectionType.Questions)
            {
                if (QuestionsSectionExpanded.ContainsKey(oSectionInfo.SectionName))
                {
                    SectionControl.IsActuallyExpanded = QuestionsSectionExpanded[oSectionInfo.SectionName];
                }
            }
            else if (eSectionType == QuestionSectionType.Wrapping)
            {
                if (WrappingSectionExpanded.ContainsKey(oSectionInfo.Wrapping.ID))
                {
                    SectionControl.IsActuallyExpanded = WrappingSectionExpanded[oSectionInfo.Wrapping.ID];
                }
                // Wrapping subsections are restored here in every mode, although they are only
                // saved in the main configurator.
                foreach (QuestionHeaderControlWPF oSectionInSection in SectionControl.GetSubsectionControls())
                {
                    if (WrappingSectionExpanded.ContainsKey(oSectionInSection.QuestionSectionInformation.UniqueIdentifier))
                    {
                        oSectionInSection.IsActuallyExpanded = WrappingSectionExpanded[oSectionInSection.QuestionSectionInformation.UniqueIdentifier];
                    }
                }
            }
            else
            {
                if (SectionTypeExpanded.ContainsKey(oSectionInfo.SectionType))
                {
                    SectionControl.IsActuallyExpanded = SectionTypeExpanded[oSectionInfo.SectionType];
                }
                if (eSectionType == QuestionSectionType.Dimensions)
                {
                    // FindQuestion and SelectAppropriateQuestion rely on DimensionsSection to find
                    // dimension questions, so it must point at the section just added.
                    DimensionsSection = SectionControl;
                    foreach (QuestionHeaderControlWPF oSubsection in SectionControl.GetSubsectionControls())
                    {
                        if (DimensionsSubsectionExpanded.ContainsKey(oSubsection.QuestionSectionInformation.UniqueIdentifier))
                        {
                            oSubsection.IsActuallyExpanded = DimensionsSubsectionExpanded[oSubsection.QuestionSectionInformation.UniqueIdentifier];
                        }
                    }
                }
            }
            if (HaveMultipleWrappings && oSectionInfo.SectionType == QuestionSectionType.Wrapping)
            {
                SectionControl.SetButtonText(DecGraphicResources.Strings.ViewWrappingSubconfigurator,
                                             string.Format(DecGraphicResources.Strings.ViewMullGroupDetail, Configuration.ConfiguratorAppConfig.MullGroupDisplayText),
                                             UIHelper.GetStyle(StyleTarget.WPF, "ViewWrapping", CurrentStyles));
            }
            // Added last, so each call appends below the sections already present.
            stackPanelAccordion.Children.Add(SectionControl);
        }

        /// <summary>
        /// Picks the control to select after a rebuild. It first matches the reselection snapshot
        /// to a new control. With AutoAdvance, it then tries, in order: the target dimension, the
        /// next unlocked differs breakout, and the next question. When there is no snapshot, it
        /// uses the first auto-advance question instead. controlToSelect may still be null when it
        /// reaches SelectQuestion.
        /// </summary>
        private void SelectAppropriateQuestion(QuestionInfoForReselection oQuestionInfoForReselection, bool AutoAdvance, string TargetDimension, QuestionSelectedScrollBehavior ScrollBehavior)
        {
            QuestionControlWPF controlToSelect = null;
            List<QuestionControlWPF> oDiffersBreakouts = null;
            if (oQuestionInfoForReselection != null)
            {
                QuestionControlWPF oParentControl = FindCorrespondingParentQuestion(oQuestionInfoForReselection);
                // PickCorrespondingBreakout returns the parent control itself when the stored
                // breakout index is out of range.
                controlToSelect = PickCorrespondingBreakout(oQuestionInfoForReselection, oParentControl);
                if (controlToSelect != null && oQuestionInfoForReselection.QuestionInformation.IsDiffersBreakoutQuestion)
                {
                    if (oParentControl.DiffersBreakoutQuestions != null)
                    {
                        // A copy of the breakout list is kept so that auto-advance can walk the
                        // breakouts after the one just answered.
                        oDiffersBreakouts = oParentControl.DiffersBreakoutQuestions.ToList();
                    }
                }
            }
            if (AutoAdvance)
            {
                bool blnDimensionSet = false;
                // A target dimension is searched for only when a Dimensions section exists.
                if (!String.IsNullOrEmpty(TargetDimension) && DimensionsSection != null)
                {
                    // The section holding the reselected control is searched first, so a match
                    // next to the user's last question beats one elsewhere; the first match found
                    // wins.
                    if (controlToSelect != null && oQuestionInfoForReselection.SectionIsDimensions)
                    {
                        foreach (QuestionControlWPF question in controlToSelect.ParentSection.GetQuestionControls())
                        {
                            if (question.QuestionInfo.Dimension != null &&
                                DimensionMatchesTargetDimensionString(question.QuestionInfo.Dimension, TargetDimension))
                            {
                                blnDimensionSet = true;
                                controlToSelect = question;
                                break;
                            }
                        }
                    }
                    // Falls back to the whole Dimensions section, again taking the first matching
                    // control.
                    if (!blnDimensionSet)  //if we couldn't find it, try to find it elsewhere in the dimension section
                    {
                        foreach (QuestionControlWPF question in DimensionsSection.GetQuestionControls())
                        {
                            if (question.QuestionInfo.Dimension != null &&
                                DimensionMatchesTargetDimensionString(question.QuestionInfo.Dimension, TargetDimension))
                            {
                                blnDimensionSet = true;
                                controlToSelect = question;
                                break;
                            }
                        }
                    }
                }
                if (!blnDimensionSet)
                {
                    // With nothing to reselect, the first auto-advance question is used. If it
                    // might still be unanswered, nothing is selected.
                    if (controlToSelect == null)
                    {
                        bool bPossiblyUnanswered;
                        controlToSelect = GetFirstAutoAdvanceQuestion(out bPossiblyUnanswered);
                        if (bPossiblyUnanswered)
                        {
                            controlToSelect = null;
                        }
                    }
                    else
                    {
                        bool bSelectedDiffersBreakouts = false;
                        if (oQuestionInfoForReselection.QuestionInformation.IsDiffersBreakoutQuestion && oDiffersBreakouts != null)
                        {
                            // Starts just after the current breakout. For example, if index 1 of 4
                            // breakouts was answered, indices 2 and 3 are checked and the first
                            // unlocked one is picked.
                            for (int lngDiffersBreakoutIndex = oQuestionInfoForReselection.QuestionInformation.DiffersBreakoutIndex + 1;
                                 lngDiffersBreakoutIndex < oDiffersBreakouts.Count;
                                 lngDiffersBreakoutIndex++)
                            {
                                QuestionControlWPF oDiffersBreakoutQuestion = oDiffersBreakouts[lngDiffersBreakoutIndex];
                                if (!oDiffersBreakoutQuestion.QuestionInfo.IsLocked)
                                {
                                    controlToSelect = oDiffersBreakoutQuestion;
                                    bSelectedDiffersBreakouts = true;
                                    break;
                                }
                            }
                        }
                        if (!bSelectedDiffersBreakouts)  //either it isn't a DiffersBreakout, or it was the last unanswered DiffersBreakout.  Try to find a new control
                        {
                            bool bPossiblyUnanswered;
                            QuestionControlWPF oNextControlToSelect = GetNextQuestion(controlToSelect, true, out bPossiblyUnanswered, false);
                            // Keeps the current control when there is no next question or the next
                            // one might be unanswered.
                            if (oNextControlToSelect != null && !bPossiblyUnanswered)
                            {
                                controlToSelect = oNextControlToSelect;
                            }
                        }
                    }
                }
            }
            SelectQuestion(controlToSelect, true, ScrollBehavior);
        }

        /// <summary>
        /// Matches a dimension against a target of either a bare backend name or a backend name and
        /// a common descriptor joined by the separator token. For example, "W" matches any
        /// dimension whose BackendName is "W". With the separator, the CommonDescriptor must equal
        /// the part after the first separator, and any further parts are ignored.
        /// </summary>
        private bool DimensionMatchesTargetDimensionString(Dimension dimension, string targetDimensionString)
        {
            bool retVal = false;
            bool hasCommonDesc = false;
            string backendName = string.Empty;
            string commonDesc = string.Empty;
            if (targetDimensionString.Contains("~!*!~"))
            {
                string[] arrWSTargets = targetDimensionString.Split(new string[] { "~!*!~" }, StringSplitOptions.None);
                // Splitting a string that contains the separator always yields at least two parts,
                // so this branch runs whenever the token is present.
                if (arrWSTargets.Length >= 2)
                {
                    hasCommonDesc = true;
                    backendName = arrWSTargets[0];
                    commonDesc = arrWSTargets[1];
                }
            }
            else
            {
                backendName = targetDimensionString;
            }

            if (dimension.BackendName == backendName)
            {
                if (!hasCommonDesc || dimension.CommonDescriptor == commonDesc)
                {
                    retVal = true;
                }
            }

            return retVal;
        }

        /// <summary>
        /// Shows one legend image for each flag set in UsedLegendIcons, in increasing flag order.
        /// The loop tests 1, 2, 4 and so on, up to the value of QuestionHasDefaultedAnswer, so
        /// flags above that value are never shown. Existing images are reused by position. For
        /// example, with two flags set, children 0 and 1 are filled and any further children are
        /// collapsed.
        /// </summary>
        private void UpdateLegendIcons()
        {
            int intFui = 0;
            for (int i = 1; i <= Convert.ToInt32(LegendIcons.QuestionHasDefaultedAnswer); i *= 2)
            {
                LegendIcons enmDecimalValue = (LegendIcons)i;
                // A flag counts as used only when all of its bits are set in UsedLegendIcons.
                if ((enmDecimalValue & UsedLegendIcons) == enmDecimalValue)
                {
                    LegendImage oLegendImage;
                    // intFui rises by one per image used, so a new image is only ever needed
                    // exactly at the end of the panel.
                    if (panelStopTypeLegend.Children.Count == intFui)
                    {
                        oLegendImage = new LegendImage(LegendImageStyle);
                        panelStopTypeLegend.Children.Add(oLegendImage);
                    }
                    else
                    {
                        // Reuses the child at this position, so each child's content and text are
                        // overwritten on every refresh.
                        oLegendImage = (LegendImage)panelStopTypeLegend.Children[intFui];
                    }

                    QuestionControlWPF.SetStopType(enmDecimalValue, oLegendImage.ContainedImage, LegendImageStyle, false, LegendIconHelper.GetCustomToolTipForIcon(enmDecimalValue, Configuration.ConfiguratorAppConfig));
                    oLegendImage.Visibility = Visibility.Visible;
                    string strLegendText = null;
                    switch (enmDecimalValue)
                    {
                        case LegendIcons.Locked:
                            strLegendText = Strings.LegendTextLocked;
                            break;
                        case LegendIcons.HardStop:
                            strLegendText = Strings.LegendTextHardStop;
                            break;
                        case LegendIcons.SoftStop:
                            strLegendText = Strings.LegendTextSoftStop;
                            break;
                        case LegendIcons.CannotOrder:
                            strLegendText = Strings.LegendTextCannotOrder;
                            break;
                        case LegendIcons.CannotCertify:
                            strLegendText = Strings.LegendTextCannotCertify;
                            break;
                        case LegendIcons.MatchesPreference:
                            strLegendText = Strings.LegendTextMatchesPreference;
                            break;
                        case LegendIcons.DoesNotMatchPreference:
                            strLegendText = Strings.LegendTextDoesNotMatchPreference;
                            break;
                        case LegendIcons.MatchesAssessment:
                            strLegendText = Strings.LegendTextMatchesAssessment;
                            break;
                        case LegendIcons.Warning:
                            strLegendText = Strings.LegendTextWarning;
                            break;
                        case LegendIcons.AddsPromotion:
                            strLegendText = Strings.LegendTextAddsPromotion;
                            break;
                        case LegendIcons.RemovesPromotion:
                            strLegendText = Strings.LegendTextRemovesPromotion;
                            break;
                        case LegendIcons.QuestionHasDefaultedAnswer:
                            strLegendText = Strings.LegendTextQuestionHasDefaultedAnswer;
                            break;
                    }

                    string strCustomText = LegendIconHelper.GetCustomLegendTextForIcon(enmDecimalValue, Configuration.ConfiguratorAppConfig);
                    // Custom text from the app configuration overrides the built-in legend text
                    // whenever it is non-empty.
                    oLegendImage.LegendText = String.IsNullOrEmpty(strCustomText)
                                                  ? strLegendText
                                                  : strCustomText;


                    intFui++;
                }
            }
            // Hides images left over from an earlier refresh that used more flags than this one.
            for (int j = intFui; j < panelStopTypeLegend.Children.Count; j++)
            {
                ((LegendImage)panelStopTypeLegend.Children[j]).Visibility = Visibility.Collapsed;
            }
        }
        /// <summary>
        /// Picks the click-to-select hint in priority order: an initialized drawing with no primes
        /// (outside ConfiguratorEnd), then control-click mode, then main configurator, then
        /// subconfigurator.
        /// </summary>
        private void RefreshDrawingMessage()
        {
            string strMessage;
            bool blnNoPrimes = false;
            if (ctrlDrawingContainer.DrawingContainerInitialized &&
                Context != ConfigurationSessionContexts.ConfiguratorEnd && !ctrlDrawingContainer.HasDrawingPrimes())
            {
                strMessage = Strings.ClickOnTheDrawingNoDrawing;
                blnNoPrimes = true;
            }
            else if (InControlClickMode)
            {
                strMessage = Strings.ClickOnTheDrawingControlClickMode;
            }
            else if (SubconfiguratorContextInformation == null)
            {
                strMessage = Strings.ClickOnTheDrawingMainConfigurator;
            }
            else
            {
                strMessage = Strings.ClickOnTheDrawingSubConfigurator;
            }

            // The hint is shown when the drawing has no primes, or when WindowGroup has several
            // windows to choose between.
            textBlockClickToSelect.Visibility = (blnNoPrimes || BusinessLogicQandA.HasMultipleWindows(WindowGroup)) ? Visibility.Visible : Visibility.Collapsed;
            textBlockClickToSelect.Text = strMessage;
        }

        /// <summary>
        /// Rebuilds the product-selection questions from the given tree. With
        /// createNewProductSelectionSection true, null is passed for the existing section
        /// information, so the questions are built fresh and a new header control is created. With
        /// false, the existing section's information is reused and its controls are rebuilt in
        /// place, which needs ProductSelectionSection to be non-null.
        /// </summary>
        private void RefreshProductSelectionSection(ProductTreeInfo productTreeToUse, bool createNewProductSelectionSection)
        {
            CurrentProductTree = productTreeToUse;
            QuestionSectionInformation oProductSelectionQuestionSectionInfo =
                BusinessLogicQandA.RefreshProductSelectionQuestions(createNewProductSelectionSection ? null : ProductSelectionSection.QuestionSectionInformation,
                                                                    productTreeToUse.ProductTree, ProductSelectionIsForChangeWorkflow,
                                                                    SubconfiguratorContextInformation != null, _selectedWindowset, _selectedWindowsetIndex, WindowGroup, Configuration.AllDataAccess,
                                                                    IsSubconfigurator, m_iPreferredProductCategoryID, m_iSelectedGuidedProductSelectionNodeID);
            // Converted to nomenclature only for a new section of a nomenclature brand, and only
            // when no separate nomenclature section exists.
            if (createNewProductSelectionSection && ConfigurationSessionHelper.IsNomenclatureBrand(Configuration, CurrentConfigurationBrandID) &&
                NomenclatureSection == null)
            {
                BusinessLogicNomenclature.ChangeProductSelectionToNomenclature(oProductSelectionQuestionSectionInfo, WindowGroup, NumericDisplayParameters, WindowSetDimensionCache, Configuration.AllDataAccess, _nomenclatureBrandIDFilterAnswer);
            }
            // Filtering happens before any controls are created, so filtered-out questions never
            // get controls.
            FilterProductSelectionSection(oProductSelectionQuestionSectionInfo);
            if (createNewProductSelectionSection)
            {
                ProductSelectionSection = CreateQuestionHeaderControlFromSectionInfo(0, oProductSelectionQuestionSectionInfo);
            }
            else
            {
                RemoveSectionSubStructure(ProductSelectionSection);
                CreateQuestionHeaderControlSubstructure(oProductSelectionQuestionSectionInfo, ProductSelectionSection, 0);
            }
        }

        /// <summary>
        /// Searches every question control in three passes of decreasing strictness. The first pass
        /// needs both the identifier and the display text to match. The second needs only the
        /// identifier. The third matches by display text, limited to the section header when one is
        /// given and to the Dimensions section for dimensions. The first two passes are skipped for
        /// Guid.Empty.
        /// </summary>
        private QuestionControlWPF FindQuestion(Guid GuidIdentifier, bool IsDimension, QuestionClass QuestionClass, string QuestionDisplayName, string SectionHeader = null,
            AWindowset Windowset = null)
        {
            QuestionControlWPF oRetVal = null;

            if (GuidIdentifier != Guid.Empty)
            {
                foreach (QuestionControlWPF oQuestionControl in EnumerateQuestionsAfter(null))
                {
                    if (oQuestionControl.QuestionInfo.UniqueIdentifier == GuidIdentifier && oQuestionControl.QuestionInfo.QuestionText == QuestionDisplayName)
                    {
                        oRetVal = oQuestionControl;
                        break;
                    }
                }
            }
            if (GuidIdentifier != Guid.Empty && oRetVal == null)
            {
                foreach (QuestionControlWPF oQuestionControl in EnumerateQuestionsAfter(null))
                {
                    if (oQuestionControl.QuestionInfo.UniqueIdentifier == GuidIdentifier)
                    {
                        oRetVal = oQuestionControl;
                        break;
                    }
                }
            }
            if (oRetVal == null)
            {
                // Unlike the first two passes this one does not break, so when several controls
                // match, the last one enumerated is returned.
                foreach (QuestionControlWPF oQuestionControl in EnumerateQuestionsAfter(null))
                {
                    if (IsDimension)
                    {
                        if (oQuestionControl.GetTopLevelParentSection() == DimensionsSection)
                        {
                            // Windowset-dimension questions are matched by class, text and
                            // windowset name instead of by section header.
                            if (QuestionClassStatic.IsWindowSetDimensionType(oQuestionControl.QuestionInfo.QuestionClass))
                            {
                                if (oQuestionControl.QuestionInfo.QuestionClass == QuestionClass
                                    && QuestionDisplayName == oQuestionControl.QuestionInfo.QuestionText
                                    && Windowset.Name == oQuestionControl.QuestionInfo.Windowset.Name)
                                {
                                    oRetVal = oQuestionControl;
                                }
                            }
                            else if ((String.IsNullOrEmpty(SectionHeader) || SectionHeader == oQuestionControl.ParentSection.QuestionSectionInformation.SectionName)
                                     && QuestionDisplayName == oQuestionControl.QuestionInfo.QuestionText)
                            {
                                oRetVal = oQuestionControl;
                            }
                        }
                    }
                    else if (String.IsNullOrEmpty(SectionHeader) || SectionHeader == oQuestionControl.ParentSection.QuestionSectionInformation.SectionName)
                    {
                        if (QuestionDisplayName == oQuestionControl.QuestionInfo.QuestionText)
                        {
                            oRetVal = oQuestionControl;
                        }
                    }
                }
            }
            return oRetVal;
        }

        /// <summary>
        /// Finds the control of the stored question; for a differs breakout, the control of its
        /// parent differs question.
        /// </summary>
        private QuestionControlWPF FindCorrespondingParentQuestion(QuestionInfoForReselection QuestionInfoForReselection)
        {
            // Starts from the stored question's own text; the text is replaced below for
            // breakouts.
            string QuestionText = QuestionInfoForReselection.QuestionInformation.QuestionText;

            //For differs breakout questions, the question text of the new control must match the question text of the parent differs control.
            if (QuestionInfoForReselection.QuestionInformation.IsDiffersBreakoutQuestion && QuestionInfoForReselection.ParentQuestionInformation != null)
            {
                QuestionText = QuestionInfoForReselection.ParentQuestionInformation.QuestionText;
            }

            // Passes the stored question's own identifier together with the chosen text, so the
            // text-based passes in FindQuestion decide when the identifier pass finds nothing.
            return FindQuestion(QuestionInfoForReselection.QuestionInformation.UniqueIdentifier, QuestionInfoForReselection.SectionIsDimensions,
                                QuestionInfoForReselection.QuestionInformation.QuestionClass,
                                QuestionText,
                                QuestionInfoForReselection.SectionHeaderText, QuestionInfoForReselection.QuestionInformation.Windowset);
        }

        /// <summary>
        /// Returns null when there is no snapshot; otherwise returns the parent match narrowed to
        /// its breakout.
        /// </summary>
        private QuestionControlWPF FindCorrespondingQuestion(QuestionInfoForReselection QuestionInfoForReselection)
        {
            QuestionControlWPF oRetVal = null;
            if (QuestionInfoForReselection != null)
            {
                // A breakout is found through its parent differs question, and then the
                // breakout at the same index is picked.
                oRetVal = PickCorrespondingBreakout(QuestionInfoForReselection, FindCorrespondingParentQuestion(QuestionInfoForReselection));
            }
            return oRetVal;
        }

        /// <summary>
        /// For a differs breakout, picks the breakout at the stored index under the parent control
        /// already found; otherwise returns the found control as it is.
        /// </summary>
        private QuestionControlWPF PickCorrespondingBreakout(QuestionInfoForReselection QuestionInfoForReselection, QuestionControlWPF oRetVal)
        {
            // For example, a stored index of 2 with three breakouts picks the third breakout. With
            // only two breakouts, the parent control is returned unchanged.
            if (QuestionInfoForReselection.QuestionInformation.IsDiffersBreakoutQuestion && oRetVal != null && oRetVal.DiffersBreakoutQuestions != null)
            {
                int lngDiffersBreakoutIndex = QuestionInfoForReselection.QuestionInformation.DiffersBreakoutIndex;
                if (oRetVal.DiffersBreakoutQuestions.Count > lngDiffersBreakoutIndex)
                {
                    oRetVal = oRetVal.DiffersBreakoutQuestions[lngDiffersBreakoutIndex];
                }
            }
            return oRetVal;
        }
    } // class
} // namespace
