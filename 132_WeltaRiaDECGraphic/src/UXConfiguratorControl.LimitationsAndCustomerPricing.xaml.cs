/*
 * Handles double-clicks on limitation messages by finding the grille, pattern, mull, dimension or
 * question behind a limitation. It gathers the window IDs involved, highlights them in the drawing
 * when a subconfigurator is open, and then either selects the matching question in place or opens
 * a subconfigurator on those windows. It also runs customer pricing and answer predictions on
 * BackgroundWorker threads, which share state through member fields: a pending restart request,
 * the latest pricing output and a stored finish-button handler. A BackgroundWorker cannot start
 * again while busy, so a refresh that arrives during a run cancels it and records what to run
 * next, and the completion handler then starts that run. Answer predictions are not started while
 * pricing is busy; when pricing completes, its result is fed into the prediction parameters and
 * predictions are refreshed.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using System.Windows.Controls;
using System.Windows.Threading;

using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary;
using System.ComponentModel;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.UI;
using System.Windows;

#endregion Using Directives

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Window. This window is displayed when using the Window Configurator in DEC Graphic.
    /// </summary>
    public partial class UXConfiguratorControl: System.Windows.Controls.UserControl, IUnitIsCompleteDisplayHost
    {
        #region CODE TO STAY SIMILAR BETWEEN DEC GRAPHIC AND CONSEWEB - PLEASE NOTIFY IF CHANGES ARE MADE HERE

        #region Embedded Custom Classes
        /// <summary>
        /// Bundles what one pricing run needs. RefreshCustomerPricing passes it to DoWork as
        /// element 0 of the worker argument array or, when a busy run must be replaced, parks it in
        /// m_oCustomerPricingRestartArgs until the completion handler starts it.
        /// </summary>
        private class CustomerPriceWorkerParameters
        {
            public CustomerPriceWorkerParameters()
            {
            }

            /// <summary>
            /// Data access handed to BusinessLogicDEC.CalculateCustomerPrice.
            /// RefreshCustomerPricing fills it with the result of cloning WindowGroup.DataAccess
            /// rather than with that instance itself.
            /// </summary>
            public IAppDataAccess DataAccess { get; set; }
            /// <summary>
            /// Window group snapshot used for pricing. RefreshCustomerPricing fills it from
            /// m_oCurrentWindowGroupCloneSnapshot and builds a new snapshot only when that field is
            /// null.
            /// </summary>
            public WindowGroupCloneSnapshot WindowGroupSnapShot { get; set; }
        }
        #endregion

        /// <summary>
        /// This method performs the operations that would normally be performed if you double clicked on a given limitation. More specifically, it
        /// finds the unit, dimension, or question that is responsible for throwing a given limitation
        /// and selects it so that the user can tab to that given question. For more information about particular
        /// double click operations, always be sure to see the bullet points in the Main help pages about limitations.
        /// </summary>
        /// <param name="MessageSource">A given Limitations object that the user double-clicked on.</param>
        public void HandleLimitationContainerDoubleClick(Limitations MessageSource)
        {
            // Called before any check, so it runs even when MessageSource is null or the
            // limitation leads nowhere.
            this.RevertControlClickMode();

            if (MessageSource != null)
            {
                // Unit-complete warnings and errors are not traced to a source object; they open
                // the unit-is-complete display instead of searching for a question.
                if (MessageSource.LimitationLevel == LimitationLevels.UnitCompleteWarning || MessageSource.LimitationLevel == LimitationLevels.UnitCompleteError)
                {
                    // Called ahead of ShowUnitIsCompleteUI with a null argument, so any pending
                    // text entry is dealt with before the display changes.
                    this.HandleSaveTextEntryWhenTryPerformAction(null);
                    ShowUnitIsCompleteUI();
                }
                else
                {
                    // The branches below key off the object that raised the limitation, and a
                    // limitation with no ReferenceToSource does nothing. The type tests for
                    // AGrilleApp, AGrillePattern and Mull come before the LimitationSource tests,
                    // so a source of one of those types never reaches the Dimensions or Questions
                    // branches.
                    object objSource = MessageSource.ReferenceToSource;

                    if (objSource != null)
                    {
                        #region Limitation by Straight Up ReferenceToSource
                        // Grille-type limitation: find the window using this grille type, gather
                        // the windows of every grille-type limitation in the list, then either
                        // select the grille-type question or open a subconfigurator on those
                        // windows. If no window uses the grille type, nothing happens.
                        if (objSource is AGrilleApp)
                        #region AGrilleApp
                        {
                            AWindow objGrilleWindow = BusinessLogicDEC.GetWindowForGrilleType((AGrilleApp)objSource, WindowGroup);

                            if (objGrilleWindow != null)
                            {
                                // The clicked limitation's window is added first, so it leads the
                                // list passed to SetActiveImageItems and
                                // RunSubconfiguratorForSpecifiedUnits.
                                List<Guid> lstLocateWindows = new List<Guid>();
                                lstLocateWindows.Add(objGrilleWindow.ID);

                                #region This snippet of code grabs the IDs of all the relevant windows for the limitation, starting with the directly relevant window.
                                // Unlike the dimension and question branches, this loop compares
                                // no names or descriptors: every AGrilleApp limitation in
                                // AllMessages adds its window. Contains keeps each ID once; for
                                // example, limitations on windows A, B and A again give [A, B].
                                // Each entry is cast to Limitations, so AllMessages must hold only
                                // that type.
                                foreach (object objLoopLimitation in AllMessages)
                                {
                                    object objLimitationSource = ((Limitations)objLoopLimitation).ReferenceToSource;

                                    if (objLimitationSource != null && objLimitationSource is AGrilleApp)
                                    {
                                        AWindow objGrilleWindow2 = BusinessLogicDEC.GetWindowForGrilleType((AGrilleApp)objLimitationSource, WindowGroup);

                                        if (objGrilleWindow2 != null && lstLocateWindows.Contains(objGrilleWindow2.ID) == false)
                                        {
                                            lstLocateWindows.Add(objGrilleWindow2.ID);
                                        }
                                    }
                                }
                                #endregion

                                // Windows are highlighted in the drawing only inside a
                                // subconfigurator, once the drawing container is initialized, and
                                // outside play mode. Otherwise the drawing is left alone and only
                                // the question handling below runs.
                                if (SubconfiguratorContextInformation != null && ctrlDrawingContainer.DrawingContainerInitialized && Context != ConfigurationSessionContexts.PlayMode)
                                {
                                    SetActiveImageItems(lstLocateWindows, false);
                                    // The left-hand sections are refreshed after the active image
                                    // items change, with BringIntoView; the question selection
                                    // further down uses ScrollToMiddle.
                                    this.RefreshLeftHandSideSections(
                                        scrollBehavior: QuestionSelectedScrollBehavior.BringIntoView // Scrolls into view as little If it's already in view, doesn't scroll as much to prevent an annoying jump.
                                        );
                                }

                                // Looks up the grille-type question by its fixed ID, not by
                                // anything carried on the limitation. If it is not found, nothing
                                // further happens and any highlighting done above stays.
                                QuestionControlWPF objFindQuestion = FindQuestion(BusinessLogicQandA.GRILLE_TYPE_ID, false, QuestionClass.NotSpecified, null);
                                if (objFindQuestion != null)
                                {
                                    // Chooses between selecting the question in place and opening
                                    // a subconfigurator. Selection is instant inside a
                                    // subconfigurator or when the group has a single window.
                                    // Otherwise a locked question never selects instantly, and an
                                    // unlocked one does only if each of its SourceWindowGuids is
                                    // among the gathered windows. Example: gathered [A, B] with
                                    // sources [A, B, C] gives false because C is missing, so a
                                    // subconfigurator opens on A and B; sources [A] gives true.
                                    bool bSelectQuestionInstantly;

                                    if (SubconfiguratorContextInformation != null || !BusinessLogicQandA.HasMultipleWindows(WindowGroup))
                                    {
                                        bSelectQuestionInstantly = true;
                                    }
                                    else if (objFindQuestion.QuestionInfo.IsLocked)
                                    {
                                        // In a multi-window group outside a subconfigurator, a
                                        // locked question always goes to the subconfigurator,
                                        // whatever its source windows are.
                                        bSelectQuestionInstantly = false;
                                    }
                                    else
                                    {
                                        bSelectQuestionInstantly = true;
                                        // A null SourceWindowGuids leaves the flag true. The loop
                                        // stops at the first source window that is missing from
                                        // the gathered list.
                                        if (objFindQuestion.QuestionInfo.SourceWindowGuids != null)
                                        {
                                            foreach (Guid objGuid in objFindQuestion.QuestionInfo.SourceWindowGuids)
                                            {
                                                if (lstLocateWindows.Contains(objGuid) == false)
                                                {
                                                    bSelectQuestionInstantly = false;
                                                    break;
                                                }
                                            }
                                        }
                                    }


                                    if (bSelectQuestionInstantly)
                                    {
                                        // The question is selected and scrolled to the middle of
                                        // the view.
                                        SelectQuestion(objFindQuestion, true, QuestionSelectedScrollBehavior.ScrollToMiddle);
                                    }
                                    else
                                    {
                                        // Opens a subconfigurator limited to the gathered windows
                                        // with the GrilleType context; no dimension or question
                                        // object is passed for this source.
                                        RunSubconfiguratorForSpecifiedUnits(lstLocateWindows, null, null,
                                            DoubleClickLimitationQuestionContext.GrilleType, SubconfiguratorLaunchedFrom.DoubleClickLimitation);
                                    }
                                }
                            }
                        }
                        #endregion
                        else if (objSource is AGrillePattern)
                        #region AGrillePattern
                        {
                            // Grille-pattern limitation: the same flow as the grille-type branch,
                            // except windows come from GetWindowForGrillePattern, the question
                            // looked up is GRILLE_PATTERN_ID, and the subconfigurator context is
                            // GrillePattern.
                            AWindow objGrillePatternWindow = BusinessLogicDEC.GetWindowForGrillePattern((AGrillePattern)objSource, WindowGroup);

                            if (objGrillePatternWindow != null)
                            {
                                List<Guid> lstLocateWindows = new List<Guid>();
                                lstLocateWindows.Add(objGrillePatternWindow.ID);

                                #region This snippet of code grabs the IDs of all the relevant windows for the limitation, starting with the directly relevant window.
                                // Every AGrillePattern limitation in AllMessages adds its window,
                                // with no name or descriptor comparison and no duplicate IDs.
                                foreach (object objLoopLimitation in AllMessages)
                                {
                                    object objLimitationSource = ((Limitations)objLoopLimitation).ReferenceToSource;

                                    if (objLimitationSource != null && objLimitationSource is AGrillePattern)
                                    {
                                        AWindow objGrillePatternWindow2 = BusinessLogicDEC.GetWindowForGrillePattern((AGrillePattern)objLimitationSource, WindowGroup);

                                        if (objGrillePatternWindow2 != null && lstLocateWindows.Contains(objGrillePatternWindow2.ID) == false)
                                        {
                                            lstLocateWindows.Add(objGrillePatternWindow2.ID);
                                        }
                                    }
                                }
                                #endregion

                                // Highlighting happens under the same conditions as in the
                                // grille-type branch: inside a subconfigurator, with an
                                // initialized drawing, outside play mode.
                                if (SubconfiguratorContextInformation != null && ctrlDrawingContainer.DrawingContainerInitialized && Context != ConfigurationSessionContexts.PlayMode)
                                {
                                    SetActiveImageItems(lstLocateWindows, false);
                                    this.RefreshLeftHandSideSections(
                                        scrollBehavior: QuestionSelectedScrollBehavior.BringIntoView // Scrolls into view as little If it's already in view, doesn't scroll as much to prevent an annoying jump.
                                        );
                                }

                                // The pattern question is found by its fixed ID. If it is missing,
                                // nothing more happens.
                                QuestionControlWPF objFindQuestion = FindQuestion(BusinessLogicQandA.GRILLE_PATTERN_ID, false, QuestionClass.NotSpecified, null);
                                if (objFindQuestion != null)
                                {
                                    bool bSelectQuestionInstantly;

                                    // Same selection rule as the grille-type branch: instant
                                    // inside a subconfigurator or in a single-window group, never
                                    // for a locked question otherwise, and else only when all of
                                    // the question's source windows were gathered.
                                    if (SubconfiguratorContextInformation != null || !BusinessLogicQandA.HasMultipleWindows(WindowGroup))
                                    {
                                        bSelectQuestionInstantly = true;
                                    }
                                    else if (objFindQuestion.QuestionInfo.IsLocked)
                                    {
                                        bSelectQuestionInstantly = false;
                                    }
                                    else
                                    {
                                        bSelectQuestionInstantly = true;
                                        if (objFindQuestion.QuestionInfo.SourceWindowGuids != null)
                                        {
                                            foreach (Guid objGuid in objFindQuestion.QuestionInfo.SourceWindowGuids)
                                            {
                                                if (lstLocateWindows.Contains(objGuid) == false)
                                                {
                                                    bSelectQuestionInstantly = false;
                                                    break;
                                                }
                                            }
                                        }
                                    }


                                    if (bSelectQuestionInstantly)
                                    {
                                        SelectQuestion(objFindQuestion, true, QuestionSelectedScrollBehavior.ScrollToMiddle);
                                    }
                                    else
                                    {
                                        // Opens a subconfigurator on the gathered pattern windows
                                        // with the GrillePattern context.
                                        RunSubconfiguratorForSpecifiedUnits(lstLocateWindows, null, null,
                                            DoubleClickLimitationQuestionContext.GrillePattern, SubconfiguratorLaunchedFrom.DoubleClickLimitation);
                                    }
                                }
                            }
                        }
                        #endregion
                        else if (objSource is Mull)
                        #region Mull
                        {
                            // Mull limitation: what happens depends on where the user is. Outside
                            // a subconfigurator, one is opened on the mull's ID. Inside one, the
                            // mull is only highlighted in the drawing and no question is selected.
                            Mull objMull = (Mull)objSource;

                            //The msg source is a mull window.
                            if (objMull != null)
                            {
                                if (SubconfiguratorContextInformation == null)
                                {
                                    // Context None is passed, so no particular question is
                                    // targeted when this subconfigurator opens.
                                    RunSubconfiguratorForSpecifiedUnits(new List<Guid>() { objMull.MullID }, null, null,
                                           DoubleClickLimitationQuestionContext.None, SubconfiguratorLaunchedFrom.DoubleClickLimitation);
                                }
                                else
                                {
                                    // Inside a subconfigurator, the drawing is touched only once
                                    // it is initialized and outside play mode; otherwise the
                                    // double-click has no visible effect.
                                    if (ctrlDrawingContainer.DrawingContainerInitialized && Context != ConfigurationSessionContexts.PlayMode)
                                    {
                                        SetActiveImageItems(new List<Guid>() { objMull.MullID }, false);
                                        // This refresh uses ScrollToMiddle, while the other
                                        // branches refresh with BringIntoView.
                                        this.RefreshLeftHandSideSections(scrollBehavior: QuestionSelectedScrollBehavior.ScrollToMiddle);
                                    }
                                }
                            }
                        }
                        #endregion
                        else if (MessageSource.LimitationSource == LimitationSources.Dimensions)
                        #region LimitationSource == LimitationSources.Dimensions
                        {
                            // Dimension limitation: objSource is cast without a type test, so a
                            // Dimensions limitation must reference a Dimension. A Dimension-type
                            // limitation resolves to its window when one exists and otherwise
                            // falls back to the windowset. A DimensionValue limitation always
                            // resolves to the windowset. Any other type leaves both null.
                            Dimension objDimension = (Dimension)objSource;
                            AWindow objLimitationWindow = null;
                            AWindowset objLimitationWindowset = null;

                            if (MessageSource.LimitationType == LimitationTypes.Dimension)
                            {
                                objLimitationWindow = BusinessLogicDEC.GetWindowForDimension(objDimension, WindowGroup);
                                if (objLimitationWindow == null)
                                {
                                    objLimitationWindowset = BusinessLogicDEC.GetWindowSetForDimension(objDimension, WindowGroup);
                                }
                                else
                                {
                                    // When a window is found, its parent windowset is kept as
                                    // well, although later steps prefer the window.
                                    objLimitationWindowset = objLimitationWindow.ParentWindowset;
                                }
                            }
                            else if (MessageSource.LimitationType == LimitationTypes.DimensionValue)
                            {
                                objLimitationWindowset = BusinessLogicDEC.GetWindowSetForDimension(objDimension, WindowGroup);
                            }

                            // The window list stays null unless a window was found. It is only
                            // read on paths where objLimitationWindow is non-null.
                            List<Guid> lstLimitationWindows = null;
                            if (objLimitationWindow != null)
                            {
                                lstLimitationWindows = new List<Guid>();
                                lstLimitationWindows.Add(objLimitationWindow.ID);

                                #region This snippet of code grabs the IDs of all the relevant windows for the limitation, starting with the directly relevant window.
                                // Another dimension limitation counts only when it has the same
                                // BackendName and its CommonDescriptor matches exactly or both are
                                // null or empty. For example, null and "" match, while "A" and "a"
                                // do not, because string equality here is case-sensitive.
                                foreach (object objLoopLimitation in AllMessages)
                                {
                                    object objLimitationSource = ((Limitations)objLoopLimitation).ReferenceToSource;

                                    if (objLimitationSource != null && objLimitationSource is Dimension)
                                    {
                                        Dimension objLoopDimension = (Dimension)objLimitationSource;

                                        if (objLoopDimension.BackendName == objDimension.BackendName)
                                        {
                                            string strLoopDim = objLoopDimension.CommonDescriptor;
                                            string strOrigDim = objDimension.CommonDescriptor;
                                            if ((string.IsNullOrEmpty(strLoopDim) && string.IsNullOrEmpty(strOrigDim)) || strLoopDim == strOrigDim)
                                            {
                                                AWindow objDimensionWindow2 = BusinessLogicDEC.GetWindowForDimension(objLoopDimension, WindowGroup);

                                                if (objDimensionWindow2 != null && lstLimitationWindows.Contains(objDimensionWindow2.ID) == false)
                                                {
                                                    lstLimitationWindows.Add(objDimensionWindow2.ID);
                                                }
                                            }
                                        }
                                    }
                                }
                                #endregion
                            }

                            // Chooses what to highlight, from most to least specific: the gathered
                            // windows, then every window of the resolved windowset, then, for a
                            // WindowGroup-type limitation, every window in the group. If none
                            // applies, nothing is highlighted.
                            if (SubconfiguratorContextInformation != null && ctrlDrawingContainer.DrawingContainerInitialized && Context != ConfigurationSessionContexts.PlayMode)
                            {
                                List<Guid> lstLocateWindows = null;

                                if (objLimitationWindow != null)
                                {
                                    lstLocateWindows = lstLimitationWindows;
                                }
                                else if (objLimitationWindowset != null)
                                {
                                    lstLocateWindows = BusinessLogicQandA.GetWindowIDsForWindowset(objLimitationWindowset);
                                }
                                else if (MessageSource.LimitationType == LimitationTypes.WindowGroup)
                                {
                                    lstLocateWindows = BusinessLogicQandA.GetWindowIDsForWindowGroup(WindowGroup);
                                }

                                if (lstLocateWindows != null)
                                {
                                    SetActiveImageItems(lstLocateWindows, false);
                                    this.RefreshLeftHandSideSections(
                                        scrollBehavior: QuestionSelectedScrollBehavior.BringIntoView // Scrolls into view as little If it's already in view, doesn't scroll as much to prevent an annoying jump.
                                        );
                                }
                            }
                           
                            // By default the question is searched by the dimension's own ID. For a
                            // windowset-level dimension (no window, but a windowset), the search
                            // is restricted to WindowSet questions, and the ID is replaced by the
                            // entry in WindowSetDimensionCache for that windowset, keyed by the
                            // dimension ID.
                            Guid answerId = objDimension.DimensionID;
                            QuestionClass targetType = QuestionClass.NotSpecified;                         
                            if ((objLimitationWindow == null) && (objLimitationWindowset != null))
                            {
                                targetType = QuestionClass.WindowSet;
                                WindowSetDimensionCache[objLimitationWindowset.ID].TryGetValue(objDimension.DimensionID, out answerId);
                            }

                            // FindQuestion also receives the display name and the windowset, which
                            // is null when no windowset was resolved.
                            QuestionControlWPF objFindQuestion = FindQuestion(answerId, true, targetType, objDimension.DisplayName, null, objLimitationWindowset);
                            if (objFindQuestion != null)
                            {
                                bool bSelectQuestionInstantly;
                                // Only window-level dimensions go through the selection rule;
                                // windowset-level and unresolved ones are always selected in
                                // place. As a result, the subconfigurator call below only runs
                                // with a non-null window list.
                                if (objLimitationWindow != null)
                                {
                                    if (SubconfiguratorContextInformation != null || !BusinessLogicQandA.HasMultipleWindows(WindowGroup))
                                    {
                                        bSelectQuestionInstantly = true;
                                    }
                                    else if (objFindQuestion.QuestionInfo.IsLocked)
                                    {
                                        bSelectQuestionInstantly = false;
                                    }
                                    else
                                    {
                                        bSelectQuestionInstantly = true;
                                        if (objFindQuestion.QuestionInfo.SourceWindowGuids != null)
                                        {
                                            foreach (Guid objGuid in objFindQuestion.QuestionInfo.SourceWindowGuids)
                                            {
                                                if (lstLimitationWindows.Contains(objGuid) == false)
                                                {
                                                    bSelectQuestionInstantly = false;
                                                    break;
                                                }
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    bSelectQuestionInstantly = true;
                                }

                                if (bSelectQuestionInstantly)
                                {
                                    SelectQuestion(objFindQuestion, true, QuestionSelectedScrollBehavior.ScrollToMiddle);
                                }
                                else
                                {
                                    // Unlike the grille branches, the dimension object is passed
                                    // to the subconfigurator together with the Dimension context.
                                    RunSubconfiguratorForSpecifiedUnits(lstLimitationWindows, objDimension, null,
                                        DoubleClickLimitationQuestionContext.Dimension, SubconfiguratorLaunchedFrom.DoubleClickLimitation);
                                }

                            }
                        }
                        #endregion
                        else if (MessageSource.LimitationSource == LimitationSources.Questions)
                        #region LimitationSource == LimitationSources.Questions
                        {
                            // PreferredChoice limitation: objSource is cast to Question. If a
                            // window holds the question, matching question limitations add their
                            // windows and the usual select-or-subconfigurator rule applies. If no
                            // window holds it, the question is simply selected.
                            if (MessageSource.LimitationType == LimitationTypes.PreferredChoice)
                            #region Question
                            {
                                Question objLimitationQuestion = (Question)objSource;
                                AWindow objLimitationWindow = BusinessLogicDEC.GetWindowForQuestion(objLimitationQuestion, WindowGroup);

                                if (objLimitationWindow != null)
                                {
                                    List<Guid> lstLimitationWindows = new List<Guid>();
                                    lstLimitationWindows.Add(objLimitationWindow.ID);

                                    #region This snippet of code grabs the IDs of all the relevant windows for the limitation, starting with the directly relevant window.
                                    // Matching uses BackendName and CommonDescriptor the same way
                                    // as the dimension branch, and each match adds the window that
                                    // GetWindowForQuestion returns for it.
                                    foreach (object objLoopLimitation in AllMessages)
                                    {
                                        object objLimitationSource = ((Limitations)objLoopLimitation).ReferenceToSource;

                                        if (objLimitationSource != null && objLimitationSource is Question)
                                        {
                                            Question objLoopQuestion = (Question)objLimitationSource;

                                            if (objLoopQuestion.BackendName == objLimitationQuestion.BackendName)
                                            {
                                                string strLoopQuestion = objLoopQuestion.CommonDescriptor;
                                                string strOrigQuestion = objLimitationQuestion.CommonDescriptor;
                                                if ((string.IsNullOrEmpty(strLoopQuestion) && string.IsNullOrEmpty(strOrigQuestion)) || strLoopQuestion == strOrigQuestion)
                                                {
                                                    AWindow objLimitationWindow2 = BusinessLogicDEC.GetWindowForQuestion(objLoopQuestion, WindowGroup);

                                                    if (objLimitationWindow2 != null && lstLimitationWindows.Contains(objLimitationWindow2.ID) == false)
                                                    {
                                                        lstLimitationWindows.Add(objLimitationWindow2.ID);
                                                    }
                                                }
                                            }
                                        }
                                    }
                                    #endregion

                                    // Highlighting happens under the same conditions as in the
                                    // other branches.
                                    if (SubconfiguratorContextInformation != null && ctrlDrawingContainer.DrawingContainerInitialized && Context != ConfigurationSessionContexts.PlayMode)
                                    {
                                        SetActiveImageItems(lstLimitationWindows, false);
                                        this.RefreshLeftHandSideSections(
                                            scrollBehavior: QuestionSelectedScrollBehavior.BringIntoView // Scrolls into view as little If it's already in view, doesn't scroll as much to prevent an annoying jump.
                                            );
                                    }

                                    // Found by the question's own ID and display name, with
                                    // string.Empty as the last argument.
                                    QuestionControlWPF objFindQuestion = FindQuestion(objLimitationQuestion.QuestionID, false, QuestionClass.NotSpecified, objLimitationQuestion.DisplayName, string.Empty);
                                    if (objFindQuestion != null)
                                    {
                                        // Same selection rule as the grille and dimension
                                        // branches, checked against the gathered question windows.
                                        bool bSelectQuestionInstantly;
                                        if (SubconfiguratorContextInformation != null || !BusinessLogicQandA.HasMultipleWindows(WindowGroup))
                                        {
                                            bSelectQuestionInstantly = true;
                                        }
                                        else if (objFindQuestion.QuestionInfo.IsLocked)
                                        {
                                            bSelectQuestionInstantly = false;
                                        }
                                        else
                                        {
                                            bSelectQuestionInstantly = true;
                                            if (objFindQuestion.QuestionInfo.SourceWindowGuids != null)
                                            {
                                                foreach (Guid objGuid in objFindQuestion.QuestionInfo.SourceWindowGuids)
                                                {
                                                    if (lstLimitationWindows.Contains(objGuid) == false)
                                                    {
                                                        bSelectQuestionInstantly = false;
                                                        break;
                                                    }
                                                }
                                            }
                                        }


                                        if (bSelectQuestionInstantly)
                                        {
                                            SelectQuestion(objFindQuestion, true, QuestionSelectedScrollBehavior.ScrollToMiddle);
                                        }
                                        else
                                        {
                                            // The question object is passed to the subconfigurator
                                            // together with the Question context.
                                            RunSubconfiguratorForSpecifiedUnits(lstLimitationWindows, null, objLimitationQuestion,
                                                DoubleClickLimitationQuestionContext.Question, SubconfiguratorLaunchedFrom.DoubleClickLimitation);
                                        }

                                    }
                                }
                                else
                                {
                                    // With no window holding the question, there is nothing to
                                    // highlight or open a subconfigurator on, so the question is
                                    // selected directly.
                                    QuestionControlWPF objFindQuestion = FindQuestion(objLimitationQuestion.QuestionID, false, QuestionClass.NotSpecified, objLimitationQuestion.DisplayName, string.Empty);
                                    if (objFindQuestion != null)
                                    {
                                        SelectQuestion(objFindQuestion, true, QuestionSelectedScrollBehavior.ScrollToMiddle);
                                    }
                                }
                            }
                            #endregion
                            else if (MessageSource.LimitationType == LimitationTypes.WindowGroupQuestion)
                            #region WindowGroupQuestion
                            {
                                // Window-group question: the limitation's SourceObjectID
                                // identifies a mull window grouping and is passed as both
                                // arguments to FindWindowGrouping. All windows of that grouping
                                // are gathered, and the question is looked up through
                                // WrappingQuestionCache for the grouping rather than by its own
                                // ID.
                                Question objLimitationQuestion = (Question)objSource;
                                AMullWindowGroup objMullWindow = WindowGroup.FindWindowGrouping(MessageSource.SourceObjectID, MessageSource.SourceObjectID);
                                if (objMullWindow != null)
                                {
									// answerId starts as Guid.Empty and is then set through
									// TryGetValue on this grouping's cache entry, keyed by the
									// question ID.
									Guid answerId = Guid.Empty;
									WrappingQuestionCache[objMullWindow.ID].TryGetValue(objLimitationQuestion.QuestionID, out answerId);

                                    // Unlike the other branches, the starting list holds every
                                    // window of the grouping, not a single window.
                                    List<Guid> lstLimitationWindows = new List<Guid>();
                                    foreach (AWindow objLoopWindow in objMullWindow.Windows)
                                    {
                                        lstLimitationWindows.Add(objLoopWindow.ID);
                                    }

                                    #region This snippet of code grabs the IDs of all the relevant windows for the limitation, starting with the directly relevant window.
                                    // Matching question limitations (same BackendName, matching
                                    // CommonDescriptor) add the windows of their own grouping,
                                    // found from their SourceObjectID; a match whose grouping is
                                    // not found adds nothing. Here foreach casts each entry to
                                    // Limitations directly.
                                    foreach (Limitations objLoopLimitation in AllMessages)
                                    {
                                        object objLimitationSource = objLoopLimitation.ReferenceToSource;

                                        if (objLimitationSource != null && objLimitationSource is Question)
                                        {
                                            Question objLoopQuestion = (Question)objLimitationSource;

                                            if (objLoopQuestion.BackendName == objLimitationQuestion.BackendName)
                                            {
                                                string strLoopQuestion = objLoopQuestion.CommonDescriptor;
                                                string strOrigQuestion = objLimitationQuestion.CommonDescriptor;
                                                if ((string.IsNullOrEmpty(strLoopQuestion) && string.IsNullOrEmpty(strOrigQuestion)) || strLoopQuestion == strOrigQuestion)
                                                {
                                                    AMullWindowGroup objLoopMullWindowGroup = WindowGroup.FindWindowGrouping(objLoopLimitation.SourceObjectID, objLoopLimitation.SourceObjectID);

                                                    if (objLoopMullWindowGroup != null)
                                                    {
                                                        foreach (AWindow objLoopWindow in objLoopMullWindowGroup.Windows)
                                                        {
                                                            if (lstLimitationWindows.Contains(objLoopWindow.ID) == false)
                                                            {
                                                                lstLimitationWindows.Add(objLoopWindow.ID);
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                    #endregion

                                    // Highlighting happens under the same conditions as in the
                                    // other branches.
                                    if (SubconfiguratorContextInformation != null && ctrlDrawingContainer.DrawingContainerInitialized && Context != ConfigurationSessionContexts.PlayMode)
                                    {
                                        SetActiveImageItems(lstLimitationWindows, false);
                                        this.RefreshLeftHandSideSections(
                                            scrollBehavior: QuestionSelectedScrollBehavior.BringIntoView // Scrolls into view as little If it's already in view, doesn't scroll as much to prevent an annoying jump.
                                            );
                                    }

                                    // Searched by the cached answerId, not by the question's
                                    // QuestionID.
                                    QuestionControlWPF objFindQuestion = FindQuestion(answerId, false, QuestionClass.NotSpecified, objLimitationQuestion.DisplayName, string.Empty);
                                    if (objFindQuestion != null)
                                    {
                                        // Same selection rule as the other branches, checked
                                        // against the windows of all matching groupings.
                                        bool bSelectQuestionInstantly;
                                        if (SubconfiguratorContextInformation != null || !BusinessLogicQandA.HasMultipleWindows(WindowGroup))
                                        {
                                            bSelectQuestionInstantly = true;
                                        }
                                        else if (objFindQuestion.QuestionInfo.IsLocked)
                                        {
                                            bSelectQuestionInstantly = false;
                                        }
                                        else
                                        {
                                            bSelectQuestionInstantly = true;
                                            if (objFindQuestion.QuestionInfo.SourceWindowGuids != null)
                                            {
                                                foreach (Guid objGuid in objFindQuestion.QuestionInfo.SourceWindowGuids)
                                                {
                                                    if (lstLimitationWindows.Contains(objGuid) == false)
                                                    {
                                                        bSelectQuestionInstantly = false;
                                                        break;
                                                    }
                                                }
                                            }
                                        }


                                        if (bSelectQuestionInstantly)
                                        {
                                            SelectQuestion(objFindQuestion, true, QuestionSelectedScrollBehavior.ScrollToMiddle);
                                        }
                                        else
                                        {
                                            RunSubconfiguratorForSpecifiedUnits(lstLimitationWindows, null, objLimitationQuestion,
                                                DoubleClickLimitationQuestionContext.Question, SubconfiguratorLaunchedFrom.DoubleClickLimitation);
                                        }
                                    }
                                }
                                else
                                {
                                    // With no grouping found, the code falls back to the
                                    // question's own ID and selects that question directly.
                                    QuestionControlWPF objFindQuestion = FindQuestion(objLimitationQuestion.QuestionID, false, QuestionClass.NotSpecified, objLimitationQuestion.DisplayName, string.Empty);
                                    if (objFindQuestion != null)
                                    {
                                        SelectQuestion(objFindQuestion, true, QuestionSelectedScrollBehavior.ScrollToMiddle);
                                    }
                                }
                            }
                            #endregion
                            else if (MessageSource.LimitationType == LimitationTypes.GrilleType)
                            #region GrilleType
                            {
                                // Grille-type question limitation: the same flow as
                                // PreferredChoice, except that each question's window comes from
                                // GetWindowForGrilleTypeQuestion.
                                Question objLimitationQuestion = (Question)objSource;
                                AWindow objLimitationWindow = BusinessLogicDEC.GetWindowForGrilleTypeQuestion(objLimitationQuestion, WindowGroup);

                                if (objLimitationWindow != null)
                                {
                                    List<Guid> lstLimitationWindows = new List<Guid>();
                                    lstLimitationWindows.Add(objLimitationWindow.ID);

                                    #region This snippet of code grabs the IDs of all the relevant windows for the limitation, starting with the directly relevant window.
                                    // Matching questions are compared by BackendName and
                                    // CommonDescriptor, and each adds its grille-type window once.
                                    foreach (object objLoopLimitation in AllMessages)
                                    {
                                        object objLimitationSource = ((Limitations)objLoopLimitation).ReferenceToSource;

                                        if (objLimitationSource != null && objLimitationSource is Question)
                                        {
                                            Question objLoopQuestion = (Question)objLimitationSource;

                                            if (objLoopQuestion.BackendName == objLimitationQuestion.BackendName)
                                            {
                                                string strLoopQuestion = objLoopQuestion.CommonDescriptor;
                                                string strOrigQuestion = objLimitationQuestion.CommonDescriptor;
                                                if ((string.IsNullOrEmpty(strLoopQuestion) && string.IsNullOrEmpty(strOrigQuestion)) || strLoopQuestion == strOrigQuestion)
                                                {
                                                    AWindow objLimitationWindow2 = BusinessLogicDEC.GetWindowForGrilleTypeQuestion(objLoopQuestion, WindowGroup);

                                                    if (objLimitationWindow2 != null && lstLimitationWindows.Contains(objLimitationWindow2.ID) == false)
                                                    {
                                                        lstLimitationWindows.Add(objLimitationWindow2.ID);
                                                    }
                                                }
                                            }
                                        }
                                    }
                                    #endregion

                                    if (SubconfiguratorContextInformation != null && ctrlDrawingContainer.DrawingContainerInitialized && Context != ConfigurationSessionContexts.PlayMode)
                                    {
                                        SetActiveImageItems(lstLimitationWindows, false);
                                        this.RefreshLeftHandSideSections(
                                            scrollBehavior: QuestionSelectedScrollBehavior.BringIntoView // Scrolls into view as little If it's already in view, doesn't scroll as much to prevent an annoying jump.
                                            );
                                    }

                                    // The grille-type question is found by its own ID and display
                                    // name.
                                    QuestionControlWPF objFindQuestion = FindQuestion(objLimitationQuestion.QuestionID, false, QuestionClass.NotSpecified, objLimitationQuestion.DisplayName, string.Empty);
                                    if (objFindQuestion != null)
                                    {
                                        // Same selection rule as the other branches.
                                        bool bSelectQuestionInstantly;
                                        if (SubconfiguratorContextInformation != null || !BusinessLogicQandA.HasMultipleWindows(WindowGroup))
                                        {
                                            bSelectQuestionInstantly = true;
                                        }
                                        else if (objFindQuestion.QuestionInfo.IsLocked)
                                        {
                                            bSelectQuestionInstantly = false;
                                        }
                                        else
                                        {
                                            bSelectQuestionInstantly = true;
                                            if (objFindQuestion.QuestionInfo.SourceWindowGuids != null)
                                            {
                                                foreach (Guid objGuid in objFindQuestion.QuestionInfo.SourceWindowGuids)
                                                {
                                                    if (lstLimitationWindows.Contains(objGuid) == false)
                                                    {
                                                        bSelectQuestionInstantly = false;
                                                        break;
                                                    }
                                                }
                                            }
                                        }


                                        if (bSelectQuestionInstantly)
                                        {
                                            SelectQuestion(objFindQuestion, true, QuestionSelectedScrollBehavior.ScrollToMiddle);
                                        }
                                        else
                                        {
                                            RunSubconfiguratorForSpecifiedUnits(lstLimitationWindows, null, objLimitationQuestion,
                                                DoubleClickLimitationQuestionContext.Question, SubconfiguratorLaunchedFrom.DoubleClickLimitation);
                                        }
                                    }
                                }
                                else
                                {
                                    // With no window found for the grille-type question, it is
                                    // selected directly.
                                    QuestionControlWPF objFindQuestion = FindQuestion(objLimitationQuestion.QuestionID, false, QuestionClass.NotSpecified, objLimitationQuestion.DisplayName, string.Empty);
                                    if (objFindQuestion != null)
                                    {
                                        SelectQuestion(objFindQuestion, true, QuestionSelectedScrollBehavior.ScrollToMiddle);
                                    }
                                }
                            }
                            #endregion
                        }
                        #endregion
                        #endregion
                    }
                }
            }
        }

        #region MISC UNIT AND CONTROL FUNCTIONS.........................................................................

        #region Customer Pricing
        /// <summary>
        /// Unfortunately, the background worker doesn't natively support restarting. This
        /// is the only way to cancel the current background worker, because you already can't
        /// restart it anyway.
        /// </summary>
        private void AbortCustomerPricing()
        {
            // Clearing the restart request first stops the completion handler of the cancelled run
            // from starting another one.
            m_oCustomerPricingRestartArgs = null;
            m_oCustomerPricingRestartWG = null;

            if (m_oCustomerPriceWorker != null)
            {
                // CancelAsync only sets CancellationPending. DoWork checks that flag before and
                // after calculating and sets e.Cancel when it is set.
                m_oCustomerPriceWorker.CancelAsync();
            }
        }

        /// <summary>
        /// This starts off the process to recalculate customer pricing.
        /// </summary>
        private void RefreshCustomerPricing()
        {
            // The current pricing and the tab output are cleared before recalculating, and any
            // earlier restart request is dropped.
            m_oCurrentCustomerPricing = null;
            m_oCustomerPricingRestartWG = null;
            m_oCustomerPricingRestartArgs = null;
            this.TabsAndMessagesControl.SetCustomerPricingOutput(null);

            // The snapshot is built only when the field is null; otherwise the existing snapshot
            // is reused for this run.
            if (m_oCurrentWindowGroupCloneSnapshot == null)
            {
                m_oCurrentWindowGroupCloneSnapshot = WindowGroup.GetSnapshotForClone();
            }

            CustomerPriceWorkerParameters oWorkerParameters = new CustomerPriceWorkerParameters();
            // The worker gets the result of Clone, not WindowGroup.DataAccess itself.
            // WindowGroup.DataAccess must implement ICloneable, or this cast throws.
            oWorkerParameters.DataAccess = (IAppDataAccess)((ICloneable)WindowGroup.DataAccess).Clone();
            oWorkerParameters.WindowGroupSnapShot = m_oCurrentWindowGroupCloneSnapshot;

            // RunWorkerAsync cannot be called on a busy BackgroundWorker. So a busy run is
            // cancelled, and these parameters are saved with the WindowGroup they belong to for
            // the completion handler to start. A second refresh before then overwrites them, so
            // only the latest request runs.
            if (m_oCustomerPriceWorker != null && m_oCustomerPriceWorker.IsBusy)
            {
                m_oCustomerPricingRestartArgs = oWorkerParameters;
                m_oCustomerPricingRestartWG = WindowGroup;
                m_oCustomerPriceWorker.CancelAsync();
                return;
            }
            else
            {
                // The worker is created and wired once, on first use, and reused for every later
                // run.
                if (m_oCustomerPriceWorker == null)
                {
                    m_oCustomerPriceWorker = new BackgroundWorker();
                    m_oCustomerPriceWorker.WorkerSupportsCancellation = true;
                    m_oCustomerPriceWorker.DoWork += m_oCustomerPriceWorker_DoWork;
                    m_oCustomerPriceWorker.RunWorkerCompleted += m_oCustomerPriceWorker_RunWorkerCompleted;
                }

                // The caller's culture and UI culture are captured here and applied on the worker
                // thread in DoWork, so pricing runs under the same cultures.
                ThreadCultureParameters objThreadCultures = new ThreadCultureParameters();
                objThreadCultures.ThreadCulture = System.Threading.Thread.CurrentThread.CurrentCulture;
                objThreadCultures.ThreadUICulture = System.Threading.Thread.CurrentThread.CurrentUICulture;

                // The argument order is fixed: parameters at index 0 and cultures at index 1, as
                // DoWork unpacks them.
                m_oCustomerPriceWorker.RunWorkerAsync(new object[] { oWorkerParameters, objThreadCultures });
            }
        }

        /// <summary>
        /// If this doWork process for calculating customer pricing successfully
        /// returns a value, we save that to m_oCurrentCustomerPricing. Otherwise, we create
        /// a new CustomerPricingOutput object with PricingValid set to false. If this error
        /// has occurred, we show an error in the GUI. This done for two reasons. First, it
        /// is to inform the user that they will need to either fix a problem, or not use customer
        /// pricing at all, if they can't get pricing to calculate correctly. Second, because
        /// every piece of the configurator expects this pricing to occur, and might throw
        /// exceptions if it runs into an unknown value.
        /// </summary>
        /// <param name="sender">The sender object. The background worker.</param>
        /// <param name="e">The event arguments. Useful is "Result" containing customer pricing output.</param>
        private void m_oCustomerPriceWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            // A pending restart takes priority. The run that just ended was cancelled to make room
            // for it, so its outcome is not published.
            if (m_oCustomerPricingRestartWG != null)
            {
                // The saved parameters are started only if the restart WindowGroup is still the
                // control's WindowGroup; otherwise the request is dropped. In both cases the
                // restart fields are cleared.
                if (m_oCustomerPricingRestartWG == WindowGroup)
                {
                    ThreadCultureParameters objThreadCultures = new ThreadCultureParameters();
                    objThreadCultures.ThreadCulture = System.Threading.Thread.CurrentThread.CurrentCulture;
                    objThreadCultures.ThreadUICulture = System.Threading.Thread.CurrentThread.CurrentUICulture;
                    // Starting again here is allowed because the worker no longer reports busy
                    // once this event is raised.
                    m_oCustomerPriceWorker.RunWorkerAsync(new object[] { m_oCustomerPricingRestartArgs, objThreadCultures });
                }
                m_oCustomerPricingRestartArgs = null;
                m_oCustomerPricingRestartWG = null;
            }
            else if (e.Cancelled == false && m_oCustomerPriceWorker.IsBusy == false)
            {
                // Error is tested before Result because reading Result after a failed run throws.
                // A failure or a null result becomes an output with PricingValid false, so
                // consumers get an object rather than null.
                if (e.Error != null || e.Result == null)
                {
                    m_oCurrentCustomerPricing = new CustomerPricingOutput();
                    m_oCurrentCustomerPricing.PricingValid = false;
                }
                else
                {
                    m_oCurrentCustomerPricing = (CustomerPricingOutput)e.Result;
                }

                // The tabs receive the new pricing output only when TabsAndMessagesControl exists.
                if (TabsAndMessagesControl != null)
                {
                    this.TabsAndMessagesControl.SetCustomerPricingOutput(m_oCurrentCustomerPricing);
                }

                // If predictions are pending for a selected question, they receive the new pricing
                // and are refreshed. This is where predictions that RefreshAnswerPredictions held
                // back while pricing was busy get started.
                if (m_oAnswerPredictionParamsForSelectedQuestion != null)
                {
                    m_oAnswerPredictionParamsForSelectedQuestion.CurrentAnswerPricing = m_oCurrentCustomerPricing;
                    RefreshAnswerPredictions(false);
                }
            }

            // A stored finish-button handler is run once here. The field is cleared before the
            // call so it is not repeated, and the bottom panel is re-enabled first. This happens
            // after every completion, including one that just started a restarted run.
            if (m_oDelayedFinishButtonClick != null)
            {
                System.Windows.RoutedEventHandler temp = m_oDelayedFinishButtonClick;
                m_oDelayedFinishButtonClick = null;
                this.dockPanelBottom.IsEnabled = true;
                temp(null, null);
            }
        }
        /// <summary>
        /// This calls the method in the BusinessLogicDEC layer to calculate customer pricing anew, in light
        /// of any new information that might exist in the WindowGroup object.
        /// </summary>
        /// <param name="sender">The sender object. The background worker.</param>
        /// <param name="e">The event arguments. Useful is "Argument" containing the window group object.</param>
        private void m_oCustomerPriceWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            // DoWork runs on a thread-pool thread, not the UI thread.
            BackgroundWorker worker = (BackgroundWorker)sender;

            // If cancellation was requested before work began, the calculation is skipped.
            if (worker != null && !worker.CancellationPending)
            {
                object[] objParams = (object[])e.Argument;
                CustomerPriceWorkerParameters oData = (CustomerPriceWorkerParameters)objParams[0];
                // The cultures captured on the calling thread are applied before pricing.
                ConfigurationSessionHelper.SetWorkerThreadCultureInfo((ThreadCultureParameters)objParams[1]);

                // The worker is passed along with the cloned data access and the snapshot.
                // m_oCustomerPriceWorkerQuote is passed by ref, so the call can replace that field
                // from this background thread.
                e.Result = BusinessLogicDEC.CalculateCustomerPrice(Configuration, worker, ref m_oCustomerPriceWorkerQuote, oData.DataAccess, oData.WindowGroupSnapShot);
            }

            // Checked again after the calculation: if cancellation arrived in the meantime,
            // e.Cancel makes the completion handler see Cancelled and ignore the result.
            if (worker != null && worker.CancellationPending)
            {
                e.Cancel = true;
            }
        }
        #endregion Customer Pricing

        #region Answer Predictions - Old

        /// <summary>
        /// This cancels the current work taking place in the answer prediction worker.
        /// </summary>
        private void AbortAnswerPredictions()
        {
            // Dropping the parameters stops the pricing completion handler from refreshing
            // predictions. Clearing the restart flag stops the prediction completion handler from
            // starting another run.
            m_oAnswerPredictionParamsForSelectedQuestion = null;
            m_bAnswerPredictionsRestart = false;

            if (m_oAnswerPredictionWorker != null)
            {
                // This only requests cancellation; the worker finishes on its own.
                m_oAnswerPredictionWorker.CancelAsync();
            }
        }

        /// <summary>
        /// This method is called when the WindowGroup has changed. It starts off the
        /// process of re-calculating new answers. If we're busy, we notify the background
        /// worker that it needs to restart after finishing what it's doing. If a customer
        /// pricing worker is busy, nothing is started here; the predictions are refreshed
        /// once the customer pricing has completed.
        /// </summary>
        /// <param name="skipQuestionCheck">This parameter is used so that the AnswerPrediction worker can be called from RefreshAnswerPredictions
        /// The answer prediction worker can run in two situations. One, is if we're doing answer predictions for a selected question (normal operation). The second
        /// is when we're doing min/max preview, and so the question "selected" has lost that status. For that reason, this function normally only runs
        /// if the background worker is restarting or if the question concerning which the answer prediction will be calculated is still selected, but it can
        /// optionally skip this check.</param>
        private void RefreshAnswerPredictions(bool skipQuestionCheck)
        {
            // The restart flag is cleared and any running worker is asked to cancel before the
            // conditions are checked, so a refresh that starts nothing still cancels the previous
            // run.
            m_bAnswerPredictionsRestart = false;

            if (m_oAnswerPredictionWorker != null)
            {
                m_oAnswerPredictionWorker.CancelAsync();
            }

            // A run starts only when parameters exist and one of two cases holds. Either there are
            // answers and (skipQuestionCheck, or a control still exists for the question and its
            // first answer), or min/max preview is on and (skipQuestionCheck, or the selected
            // question is the parameters' question). An empty AnswerList fails the first case, so
            // only min/max preview can start such a run.
            if (m_oAnswerPredictionParamsForSelectedQuestion != null && ((m_oAnswerPredictionParamsForSelectedQuestion.AnswerList.Count > 0 && (skipQuestionCheck
                || this.FindAnswerControl(m_oAnswerPredictionParamsForSelectedQuestion.Question, m_oAnswerPredictionParamsForSelectedQuestion.AnswerList[0]) != null))
                || (m_oAnswerPredictionParamsForSelectedQuestion.DoMinMaxPreview && (skipQuestionCheck || (SelectedQuestion != null && SelectedQuestion.QuestionInfo == m_oAnswerPredictionParamsForSelectedQuestion.Question)))
                ))
            {
                // While the pricing worker is busy nothing starts here; pricing completion
                // refreshes predictions with the new pricing.
                if (m_oCustomerPriceWorker == null || m_oCustomerPriceWorker.IsBusy == false)
                {
                    // The worker was just asked to cancel but is still busy. The restart flag
                    // makes its completion handler call RefreshAnswerPredictions again, which
                    // rechecks the conditions.
                    if (m_oAnswerPredictionWorker != null && m_oAnswerPredictionWorker.IsBusy)
                    {
                        m_bAnswerPredictionsRestart = true;
                        return;
                    }

                    // The prediction worker is created and wired once, on first use.
                    if (m_oAnswerPredictionWorker == null)
                    {
                        m_oAnswerPredictionWorker = new BackgroundWorker();
                        m_oAnswerPredictionWorker.WorkerSupportsCancellation = true;
                        m_oAnswerPredictionWorker.DoWork += m_oAnswerPredictionWorker_DoWork;
                        m_oAnswerPredictionWorker.RunWorkerCompleted += m_oAnswerPredictionWorker_RunWorkerCompleted;
                    }

                    ThreadCultureParameters objThreadCultures = new ThreadCultureParameters();
                    objThreadCultures.ThreadCulture = System.Threading.Thread.CurrentThread.CurrentCulture;
                    objThreadCultures.ThreadUICulture = System.Threading.Thread.CurrentThread.CurrentUICulture;

                    // Same argument layout as the pricing worker: parameters at index 0 and
                    // cultures at index 1.
                    m_oAnswerPredictionWorker.RunWorkerAsync(new object[] { m_oAnswerPredictionParamsForSelectedQuestion, objThreadCultures });
                }
            }
        }

        /// <summary>
        /// If after the background worker has run it finds m_bAnswerPredictionsRestart to be true,
        /// we restart the worker.
        /// </summary>
        /// <param name="sender">The sender object. The background worker.</param>
        /// <param name="e">The event arguments.</param>
        private void m_oAnswerPredictionWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            // The restart calls RefreshAnswerPredictions with the question check on, so nothing
            // starts if the question is no longer selected or pricing is busy.
            if (m_bAnswerPredictionsRestart)
            {
                RefreshAnswerPredictions(false);
            }

            // Same one-time finish-button replay as in the pricing completion handler, so
            // whichever worker finishes first runs it.
            if (m_oDelayedFinishButtonClick != null)
            {
                System.Windows.RoutedEventHandler temp = m_oDelayedFinishButtonClick;
                m_oDelayedFinishButtonClick = null;
                this.dockPanelBottom.IsEnabled = true;
                temp(null, null);
            }
        }
        #endregion

        #endregion MISC UNIT AND CONTROL FUNCTIONS.........................................................................

        #endregion CODE TO STAY SIMILAR BETWEEN DEC GRAPHIC AND CONSEWEB - PLEASE NOTIFY IF CHANGES ARE MADE HERE

    }
}
