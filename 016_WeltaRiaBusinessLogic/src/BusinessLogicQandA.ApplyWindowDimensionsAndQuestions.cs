/*
 * Builds the question-and-answer structure from the currently selected windows. There are three
 * paths. One adds a dimensions section for a single window. One adds a dimensions section for
 * several windows, with one common entry per dimension. One adds a section per question group with
 * one common entry per question. In the multi-window paths each common entry can carry breakout
 * sub-entries, one per window or one per window set, which are pruned by lock state before they
 * are attached. The Hashtables of used IDs are passed through these calls and grow as identifiers
 * are recorded. Each built section is attached to its parent or list only when it ended up with
 * content.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using WeltaRia.BusinessLogic.Resources;
using WeltaRia.CommonQAManagement;
using System.IO.Compression;

namespace WeltaRia.BusinessLogic
{
    public partial class BusinessLogicQandA
    {
        /// <summary>
        /// Delegates entirely to ItemBusinessLogic.ContextUsesWebCpApi, so the special order notes
        /// question is shown exactly when that check returns true for the context.
        /// </summary>
        internal static bool ContextShowsSpecialOrderNotesQuestion(
            WebConfiguratorContext context)
        {
            return ItemBusinessLogic.ContextUsesWebCpApi(context);
        }

        #region Adding Stuff To Q&A Structure

        /// <summary>
        /// Turns a question group into a section of type Questions, copying its name, order and
        /// expanded state. The unique identifier is the group ID the first time that ID is seen. On
        /// a repeat it is a new Guid derived from the ID, but only when the web context asks for
        /// one; otherwise it is left as the constructor set it.
        /// </summary>
        private static QuestionSectionInformation AddSectionFromQuestionGroup(GenerateDecModeQandAParams generateDECParams,
            QuestionGroup questionGroup, Hashtable usedQuestionGroupIDs)
        {
            QuestionSectionInformation info = new QuestionSectionInformation();
            info.SectionName = questionGroup.Name;
            info.SectionType = QuestionSectionType.Questions;
            info.GroupOrder = questionGroup.GroupOrder;

            info.QuestionGroup = questionGroup;
            // The Hashtable is used as a set of identifiers already handed out, so every value
            // stored is null.
            if (!usedQuestionGroupIDs.ContainsKey(questionGroup.ID))
            {
                info.UniqueIdentifier = questionGroup.ID;
                usedQuestionGroupIDs.Add(questionGroup.ID, null);
            }
            else if (NeedToGenerateUniqueGuidFromSource(generateDECParams.WindowGroup.WebContext))
            {
                // The derived Guid is recorded too, so a third group with the same ID cannot
                // receive the same derived value.
                info.UniqueIdentifier = CreateNewGuidFromSource(questionGroup.ID, usedQuestionGroupIDs);
                usedQuestionGroupIDs.Add(info.UniqueIdentifier, null);
            }

            // Only ExpandedState.Expanded opens the section by default; any other state leaves it
            // collapsed.
            info.ExpandedByDefault = (questionGroup.CurrentState == ExpandedState.Expanded);
            return info;
        }

        /// <summary>
        /// Dimensions path for a single window. It reads only the first selected window, but each
        /// question it creates lists the whole selection as sources and targets. The section is
        /// always returned through the out parameter, yet it is attached to
        /// oDimensionsSectionInformation only if at least one question was added.
        /// </summary>
        private static void ApplySingleWindowDimensions(GenerateDecModeQandAParams generateDECParams,
            String sDimensionsString,
            out QuestionSectionInformation oSectionInformation, Hashtable oUsedDimensionIDs,
            QuestionSectionInformation oDimensionsSectionInformation)
        {
            String sSectionName;
            if (generateDECParams.InSelectedUnitMode == true)
            {
                // The prefix depends on whether the caller is in selected-unit mode; the
                // dimensions text passed in is appended after a space.
                sSectionName = Strings.SelectedUnit + ' ' + sDimensionsString;
            }
            else
            {
                sSectionName = Strings.Unit + ' ' + sDimensionsString;
            }

            // create the question section info and dimension objects.
            oSectionInformation = new QuestionSectionInformation();
            oSectionInformation.SectionName = sSectionName;
            oSectionInformation.SectionType = QuestionSectionType.Dimensions;
            oSectionInformation.ExpandedByDefault = true;
            // The single-window and multi-window paths both use
            // SELECTED_UNITS_DIMENSIONS_SUBSECTION_ID as the identifier.
            oSectionInformation.UniqueIdentifier = SELECTED_UNITS_DIMENSIONS_SUBSECTION_ID;

            // Requires SelectedWindows to hold at least one window; an empty list throws here.
            AWindow window = generateDECParams.SelectedWindows[0];

            WindowList subunits = GetSubunitsForCommon(window);

            // StartX is offered only when the window asks for it, and its answer is the current
            // value rendered as text.
            if (window.ShowStartXInDec == true)
            {
                QuestionInformation startXQuestion = new QuestionInformation();
                startXQuestion.BrandID = generateDECParams.WindowGroup.DataAccess.CurrentBrandID;
                startXQuestion.QuestionText = "StartX";
                startXQuestion.AnswerText = window.StartX.ToString();
                startXQuestion.QuestionClass = QuestionClass.WindowStartX;
                startXQuestion.SourceWindowGuids = generateDECParams.SelectedWindowIDs;
                startXQuestion.TargetWindows = generateDECParams.SelectedWindows;
                startXQuestion.UniqueIdentifier = WINDOW_START_X_ID;

                oSectionInformation.AddSubQuestion(startXQuestion);
            }

            // Facing is skipped when it is hidden or still Unspecified, so an unset facing never
            // appears as an answer.
            if ((window.ShowFacing == true) &&
                (window.Facing != FacingTypes.Unspecified))
            {
                QuestionInformation facingQuestion = new QuestionInformation();
                facingQuestion.BrandID = generateDECParams.WindowGroup.DataAccess.CurrentBrandID;
                facingQuestion.QuestionText = "Facing";
                facingQuestion.AnswerText = window.Facing.ToString();
                facingQuestion.FacingType = window.Facing;
                facingQuestion.QuestionClass = QuestionClass.WindowFacing;
                facingQuestion.SourceWindowGuids = generateDECParams.SelectedWindowIDs;
                facingQuestion.TargetWindows = generateDECParams.SelectedWindows;
                facingQuestion.UniqueIdentifier = WINDOW_FACING_ID;

                oSectionInformation.AddSubQuestion(facingQuestion);
            }

            // Per-window dimensions come first and are filtered by Visible. The common subunit
            // dimensions below are added without that filter.
            DimensionList winDimensions =
                generateDECParams.InterrogatorDimensions.MakeDimensions(window);

            foreach (Dimension dimension in winDimensions)
            {
                if (dimension.Visible == true)
                {
                    // Called with false and no indicator, unlike the breakout calls in
                    // ApplyWindowDimensions, which pass true and a visual indicator. A null result
                    // means no question is produced for this dimension.
                    QuestionInformation dimQuestion = AddWindowDimension(window,
                        generateDECParams.SelectedWindowIDs,
                        generateDECParams.SelectedWindows,
                        dimension,
                        QuestionClass.WindowDimension,
                        subunits, false, null,
						generateDECParams.NumericDisplayParameters, generateDECParams.ConfiguratorConfig,
						generateDECParams.WindowGroup, oUsedDimensionIDs);

                    if (dimQuestion != null)
                    {
                        oSectionInformation.AddSubQuestion(dimQuestion);
                    }
                }
            }

            // add common ones
            DimensionList commonDimensions =
                generateDECParams.InterrogatorDimensions.MakeCommonDimensions(subunits);

            foreach (Dimension dimension in commonDimensions)
            {
                QuestionInformation dimQuestion = AddWindowDimension(window,
                    generateDECParams.SelectedWindowIDs,
                    generateDECParams.SelectedWindows,
                    dimension,
                    QuestionClass.WindowCommonDimension,
                    subunits, false, null,
					generateDECParams.NumericDisplayParameters, generateDECParams.ConfiguratorConfig,
					generateDECParams.WindowGroup, oUsedDimensionIDs);
                if (dimQuestion != null)
                {
                    oSectionInformation.AddSubQuestion(dimQuestion);
                }
            }
            // An empty section is not attached, so a window with no visible dimensions and no
            // StartX or Facing question adds nothing to the parent.
            if (oSectionInformation.HasSubStructure())
            {
                oDimensionsSectionInformation.AddSubSection(oSectionInformation);
            }
        }// end of ApplySingleWindowDimensions

        /// <summary>
        /// Dimensions path for several windows. Each common dimension becomes one question. Beneath
        /// it sit breakout questions, one per window set that requires all its units selected and
        /// one per remaining window. Whether those breakouts are shown depends on lock states and
        /// on whether the common answers differ.
        /// </summary>
        private static void ApplyWindowDimensions(GenerateDecModeQandAParams generateDECParams,
            String sDimensionsString,
            out QuestionSectionInformation oSectionInformation, Hashtable oUsedDimensionIDs,
            QuestionSectionInformation oDimensionsSectionInformation)
        {
            // Filled by MakeCommonDimensions as a side effect, mapping each returned common
            // dimension to the window dimensions it was built from.
            Dictionary<Dimension, AffectedWindowDimensionList> dicDimensionToAffectedDimensions = new Dictionary<Dimension, AffectedWindowDimensionList>();

            DimensionList allCommonDims = generateDECParams.InterrogatorDimensions.MakeCommonDimensions(
                generateDECParams.SelectedWindows, true, dicDimensionToAffectedDimensions);

            // create the question section info and dimension objects.
            String sSectionName;
            if (generateDECParams.InSelectedUnitMode == true)
            {
                sSectionName = Strings.SelectedUnits + ' ' + sDimensionsString;
            }
            else
            {
                sSectionName = Strings.AllUnit + ' ' + sDimensionsString;
            }
            oSectionInformation = new QuestionSectionInformation();
            oSectionInformation.SectionName = sSectionName;
            oSectionInformation.SectionType = QuestionSectionType.Dimensions;
            oSectionInformation.ExpandedByDefault = true;
            oSectionInformation.UniqueIdentifier = SELECTED_UNITS_DIMENSIONS_SUBSECTION_ID;

            foreach (Dimension dimension in allCommonDims)
            {
                Dictionary<Guid, QuestionInformation> winSetIDToBreakoutQuestionLookup =
                    new Dictionary<Guid, QuestionInformation>();
                List<Guid> distinctWindowIDs = new List<Guid>();
                WindowList distinctWindows = new WindowList();
                // The indexer expects MakeCommonDimensions to have added an entry for every
                // dimension it returned; a missing key would throw KeyNotFoundException.
                AffectedWindowDimensionList associatedWindows = dicDimensionToAffectedDimensions[dimension];

                // Gather list of distinct windows and breakout question triggers
                // from associated windows
                foreach (AffectedWindowDimension winDim in associatedWindows)
                {
                    distinctWindows.Add(winDim.Window);
                    distinctWindowIDs.Add(winDim.Window.ID);
                    if (winDim.WindowDimension.RequireAllUnitsInWindowSetSelected == true)
                    {
                        // A null value marks a window set that needs one merged breakout question
                        // which has not been built yet. Repeated windows of the same set just
                        // overwrite the same key.
                        winSetIDToBreakoutQuestionLookup[winDim.Window.ParentWindowset.ID] = null;
                    }
                }

                // The common question covers every window affected by this dimension.
                QuestionInformation dimQuestion = AddCommonWindowDimension(generateDECParams,
                    dimension, oUsedDimensionIDs, distinctWindowIDs, distinctWindows, false, null);
                if (dimQuestion != null)
                {
                    oSectionInformation.AddSubQuestion(dimQuestion);

                    // The answers are treated as differing only when the common question's answer
                    // text equals the localized AnswersDiffer string.
                    bool bDimensionsDiffer = (dimQuestion.AnswerText ==
                        Strings.AnswersDiffer);

                    bool bWindowsSubSetsContainUnlockedDims = false;

                    List<QuestionInformation> lstBreakoutQuestions = new List<QuestionInformation>();
                    foreach (AffectedWindowDimension winDim in associatedWindows)
                    {
                        QuestionInformation windSetDimQuestion = null;
                        // If unit set is required and current unit set question answer text was not created yet
                        // then create and add to list.  Drop other affected units for this unit set, since
                        // they'll be covered in the parent differs question
                        if (winSetIDToBreakoutQuestionLookup.ContainsKey(winDim.Window.ParentWindowset.ID) == true)
                        {
                            // Only the first window met from a marked set builds the merged
                            // breakout. Later windows of that set find a non-null entry and add
                            // nothing, since the merged question already covers them.
                            if (winSetIDToBreakoutQuestionLookup[winDim.Window.ParentWindowset.ID] == null)
                            {
                                // The merged dimension starts from this window's dimension. Every
                                // other affected window in the same set is folded in, and the
                                // reference comparison keeps this window from being merged into
                                // itself.
                                Dimension newDim = generateDECParams.InterrogatorDimensions.CreateCommonDimension(winDim.WindowDimension);
                                List<Guid> winSetWindowIDs = new List<Guid>(new Guid[] { winDim.Window.ID });
                                WindowList winSetWindows = new WindowList() { winDim.Window };
                                foreach (AffectedWindowDimension otherDim in associatedWindows)
                                {
                                    if ((otherDim.Window.ParentWindowset.ID == winDim.Window.ParentWindowset.ID) &&
                                        ((Object)otherDim != (Object)winDim))
                                    {
                                        generateDECParams.InterrogatorDimensions.UpdateCommonDimension(newDim,
                                            otherDim.WindowDimension, otherDim.Window, null);
                                        winSetWindowIDs.Add(otherDim.Window.ID);
                                        winSetWindows.Add(otherDim.Window);
                                    }
                                }
                                // Passes true and the window set's visual indicator, so the merged
                                // breakout is tagged with its set.
                                windSetDimQuestion = AddCommonWindowDimension(generateDECParams,
                                    newDim, oUsedDimensionIDs, winSetWindowIDs, winSetWindows, true,
                                    winDim.Window.ParentWindowset.VisualIndicator);
                                // Storing the result replaces the null marker, which stops the set
                                // from being built twice.
                                winSetIDToBreakoutQuestionLookup[winDim.Window.ParentWindowset.ID] = windSetDimQuestion;
                                lstBreakoutQuestions.Add(windSetDimQuestion);
                                // Breakouts share the parent's identifier rather than taking one
                                // of their own.
                                windSetDimQuestion.UniqueIdentifier = dimQuestion.UniqueIdentifier;
                            }
                        }
                        // If there's no unit set affected break out question
                        // then create the valid question answer
                        else
                        {
                            // Windows outside a marked set each get their own breakout, tagged
                            // with that window's indicator from WindowVisualIndicators. The lookup
                            // expects an entry for every affected window.
                            windSetDimQuestion = AddWindowDimension(winDim.Window,
                                new List<Guid>(new Guid[] { winDim.Window.ID }),
                                new WindowList() { winDim.Window },
                                winDim.WindowDimension,
                                QuestionClass.WindowDimension,
                                null, true, generateDECParams.WindowVisualIndicators[winDim.Window].Indicator,
								generateDECParams.NumericDisplayParameters, generateDECParams.ConfiguratorConfig,
								generateDECParams.WindowGroup, oUsedDimensionIDs);
                            lstBreakoutQuestions.Add(windSetDimQuestion);
                            windSetDimQuestion.UniqueIdentifier = dimQuestion.UniqueIdentifier;
                        }
                    }

                    // With one breakout, it survives only if the common question is locked and the
                    // breakout is not. For example, a locked parent with an unlocked breakout
                    // keeps it, while an unlocked parent drops it either way.
                    if (lstBreakoutQuestions.Count == 1)
                    {
                        // if the common dim wasn't locked, the breakout question should be dropped
                        // because when unlocked the validation renders only one valid answer for it.
                        // Also, if the single breakout question is itself locked, it is dropped as well.
                        if ((dimQuestion.IsLocked == false) || (lstBreakoutQuestions[0].IsLocked == true))
                        {
                            lstBreakoutQuestions.Clear();
                        }
                    }
                    else if (lstBreakoutQuestions.Count > 1)
                    {
                        // With several breakouts, the differs display is turned on if any breakout
                        // is unlocked. For example, three breakouts locked, locked and unlocked
                        // give true at the third.
                        for (int i = 0; i < lstBreakoutQuestions.Count; i++)
                        {
                            if (lstBreakoutQuestions[i].IsLocked == false)
                            {
                                bWindowsSubSetsContainUnlockedDims = true;
                                break;
                            }
                        }
                        // When every breakout is locked, differing answers alone still turn on the
                        // differs display. Locked breakouts with equal answers leave it false.
                        if ((bWindowsSubSetsContainUnlockedDims == true) ||
                            (bDimensionsDiffer == true))
                        {
                            // if there are different kinds of unlocked dims, then  show
                            // the answers differ entry so the user can make a choice 
                            // about the common dim, which may not be able to be applied
                            // to all windows.  The differs selection will have no effect
                            // on windows where the dim is locked because it will just get resorted
                            // to the command value on export, so there is no chance of 
                            // an export exception  due to the differs breakout dim having
                            // to be applied

                            bWindowsSubSetsContainUnlockedDims = true;
                        }
                    }

                    // With zero or one breakout this stays false, even when a single breakout was
                    // kept above.
                    dimQuestion.DisplayAnswersDiffer = bWindowsSubSetsContainUnlockedDims;

                    // Breakouts are attached only when some remain and
                    // ShouldShowDiffersBreakoutQuestions agrees for this question and differ
                    // state.
                    if ((lstBreakoutQuestions.Count > 0) &&
                        ShouldShowDiffersBreakoutQuestions(dimQuestion, bDimensionsDiffer, generateDECParams))
                    {
                        
                        foreach (QuestionInformation winSetDimQuestion in lstBreakoutQuestions)
                            dimQuestion.AddSubQuestion(winSetDimQuestion);
                    }
                }
            }

            // As in the single-window path, an empty section is not attached to the dimensions
            // section.
            if (oSectionInformation.HasSubStructure())
            {
                oDimensionsSectionInformation.AddSubSection(oSectionInformation);
            }
        } // end of ApplyWindowDimensions

        /// <summary>
        /// Questions path for several windows. Each common question group becomes a section. Each
        /// question in it becomes a common question with breakout sub-questions chosen by the same
        /// lock and differ rules as the dimensions path. Sections with content are appended to
        /// sectionsToAddTo in the order MakeCommonQuestions returned them.
        /// </summary>
        private static void ApplyWindowQuestions(GenerateDecModeQandAParams generateDECParams,
            Hashtable usedQuestionGroupIDs, Hashtable usedQuestionIDs,
            List<QuestionSectionInformation> sectionsToAddTo)
        {
            Dictionary<Question, AffectedWindowQuestionList> dicQuestionToAffectedQuestions = new Dictionary<Question, AffectedWindowQuestionList>();

            // The dictionary is filled as a side effect with the per-window questions behind each
            // common question. Whether subunit names are included in question names is passed
            // through from the parameters.
            QuestionGroupList allCommonQuestions = generateDECParams.InterrogatorQuestions.MakeCommonQuestions(
                    generateDECParams.SelectedWindows, true, dicQuestionToAffectedQuestions, generateDECParams.IncludeSubunitNameInQuestionName);

            foreach (QuestionGroup questionGroup in allCommonQuestions)
            {
                // Group identifiers are de-duplicated through usedQuestionGroupIDs across all
                // groups in this call.
                QuestionSectionInformation questionGroupInfo =
                    AddSectionFromQuestionGroup(generateDECParams, questionGroup, usedQuestionGroupIDs);

                foreach (Question question in questionGroup.Questions)
                {
                    // The set lookup is rebuilt for each question, so a merged breakout never
                    // carries over between questions.
                    Dictionary<Guid, QuestionInformation> winSetIDToBreakoutQuestionLookup =
                        new Dictionary<Guid, QuestionInformation>();
                    // The indexer expects MakeCommonQuestions to have recorded affected questions
                    // for every question it returned.
                    QuestionInformation questionInfo =
                        AddCommonQuestion(QuestionClass.CommonQuestion, question, questionGroup, dicQuestionToAffectedQuestions[question],
                            usedQuestionIDs, generateDECParams);
                    if (questionInfo != null)
                    {
                        bool bCreateBreakoutQuestions = false;
                        bool bQuestionsDiffer = (questionInfo.AnswerText ==
                            Strings.AnswersDiffer);

                        // Marks each window set holding a question that requires all its units
                        // selected. Windows in those sets are covered by one merged breakout per
                        // set.
                        foreach (AffectedWindowQuestion affectedWindowQuestion in dicQuestionToAffectedQuestions[question])
                        {
                            if (affectedWindowQuestion.WindowQuestion.RequireAllUnitsInWindowSetSelected == true)
                            {
                                winSetIDToBreakoutQuestionLookup[affectedWindowQuestion.Window.ParentWindowset.ID] = null;
                            }
                        }

                        List<QuestionInformation> lstBreakoutQuestions = new List<QuestionInformation>();
                        foreach (AffectedWindowQuestion winQ in dicQuestionToAffectedQuestions[question])
                        {
                            QuestionInformation winQuestion = null;
                            // If unit set is required and current unit set question answer text was not created yet
                            // then create and add to list.  Drop other affected units for this unit set, since
                            // they'll be covered in the parent differs question
                            if (winSetIDToBreakoutQuestionLookup.ContainsKey(winQ.Window.ParentWindowset.ID) == true)
                            {
                                if (winSetIDToBreakoutQuestionLookup[winQ.Window.ParentWindowset.ID] == null)
                                {
                                    // The merged question starts from this window's question, and
                                    // every other affected question from the same set is folded
                                    // in. All of them are gathered in winSetWindowQ so
                                    // AddCommonQuestion sees the whole set.
                                    Question newQ = generateDECParams.InterrogatorQuestions.CreateCommonQuestion(winQ.WindowQuestion);

                                    AffectedWindowQuestionList winSetWindowQ = new AffectedWindowQuestionList() { winQ };

                                    foreach (AffectedWindowQuestion otherWindowQ in dicQuestionToAffectedQuestions[question])
                                    {
                                        if ((otherWindowQ.Window.ParentWindowset.ID == winQ.Window.ParentWindowset.ID) &&
                                            ((Object)otherWindowQ != (Object)winQ))
                                        {
                                            generateDECParams.InterrogatorQuestions.UpdateCommonQuestion(newQ,
                                                otherWindowQ.WindowQuestion, otherWindowQ.Window, null);
                                            winSetWindowQ.Add(otherWindowQ);
                                        }
                                    }

                                    winQuestion = AddCommonQuestion(QuestionClass.CommonQuestion,
                                        newQ, questionGroup, winSetWindowQ, usedQuestionIDs, generateDECParams);

                                    // Unlike the dimensions path, the question is flagged here as
                                    // a differs breakout. Its text is prefixed with the set's
                                    // indicator, so text T under indicator X reads "X T".
                                    winQuestion.IsDiffersBreakoutQuestion = true;
                                    winQuestion.DiffersVisualIndicator = winQ.Window.ParentWindowset.VisualIndicator;
                                    winQuestion.QuestionText = winQuestion.DiffersVisualIndicator + " " + winQuestion.QuestionText;
                                    // Replacing the null marker keeps later questions from the
                                    // same set from adding a second breakout.
                                    winSetIDToBreakoutQuestionLookup[winQ.Window.ParentWindowset.ID] = winQuestion;
                                    lstBreakoutQuestions.Add(winQuestion);
                                    winQuestion.UniqueIdentifier = questionInfo.UniqueIdentifier;
                                }
                            }
                            // If there's no unit set affected break out question
                            // then create the valid question answer
                            else
                            {
                                // Windows outside a marked set get a per-window breakout built
                                // from their own question, passing null and true.
                                winQuestion = AddWindowQuestion(winQ.Window,
                                    new List<Guid>(new Guid[] { winQ.Window.ID }),
                                    new WindowList() { winQ.Window }, winQ.WindowQuestion,
                                    questionGroup, QuestionClass.WindowQuestion, null, true, usedQuestionIDs,
                                    generateDECParams);
                                lstBreakoutQuestions.Add(winQuestion);
                                winQuestion.UniqueIdentifier = questionInfo.UniqueIdentifier;
                            }
                        }
                        // A single breakout is kept only when the common question is locked and
                        // the breakout is unlocked, matching the dimensions path.
                        if (lstBreakoutQuestions.Count == 1)
                        {
                            // if the common question wasn't locked, the breakout question should be dropped
                            // because when unlocked the validation renders only one valid answer for it.
                            // Also, if the single breakout question is itself locked, it is dropped as well.
                            if ((questionInfo.IsLocked == false) ||
                                (lstBreakoutQuestions[0].IsLocked == true))
                            {
                                lstBreakoutQuestions.Clear();
                            }
                        }
                        else if (lstBreakoutQuestions.Count > 1)
                        {
                            // Any unlocked breakout, or differing answers, turns on the differs
                            // display for the common question.
                            for (int i = 0; i < lstBreakoutQuestions.Count; i++)
                            {
                                if (lstBreakoutQuestions[i].IsLocked == false)
                                {
                                    bCreateBreakoutQuestions = true;
                                    break;
                                }
                            }
                            if ((bCreateBreakoutQuestions == true) ||
                                (bQuestionsDiffer == true))
                            {
                                // if there are different kinds of unlocked dims, then  show
                                // the answers differ entry so the user can make a choice 
                                // about the common dim, which may not be able to be applied
                                // to all windows.  The differs selection will have no effect
                                // on windows where the dim is locked because it will just get resorted
                                // to the command value on export, so there is no chance of 
                                // an export exception  due to the differs breakout dim having
                                // to be applied

                                bCreateBreakoutQuestions = true;
                            }
                        }

                        // Stays false with zero or one breakout.
                        questionInfo.DisplayAnswersDiffer = bCreateBreakoutQuestions;

                        // The common question joins its group section before breakouts are
                        // attached. Sub-questions added afterwards still appear, because they are
                        // added to the same object.
                        questionGroupInfo.AddSubQuestion(questionInfo);
                        if ((lstBreakoutQuestions.Count > 0) &&
                            ShouldShowDiffersBreakoutQuestions(questionInfo, bQuestionsDiffer, generateDECParams))
                        {
                            foreach (QuestionInformation winSetQuestion in lstBreakoutQuestions)
                                questionInfo.AddSubQuestion(winSetQuestion);
                        }
                    }
                }
                // Groups whose questions all returned null add no section.
                if (questionGroupInfo.HasSubStructure())
                {
                    sectionsToAddTo.Add(questionGroupInfo);
                }
            }
        } // End of ApplyWindowQuestions

        #endregion //Adding Stuff To Q&A Structure		
    }
}
