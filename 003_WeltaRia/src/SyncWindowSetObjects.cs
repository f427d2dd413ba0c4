/*
 * Copies the configuration of a source window set onto a target window set: layout questions,
 * dimensions, mulls, per-window questions, grille apps and patterns, glass questions, callout
 * dimensions and wrapping questions. At each level the window group's library object is asked
 * first for override mappings. These can pair a source item with a differently named target,
 * supply a replacement answer, or cancel the copy by clearing PerformSynchronization. Items with
 * no mapping are paired by backend name, in most places only when the target question has
 * SyncOnSeriesChange set. SyncWindowSetData runs the pass in a fixed order: set-level values, a
 * redraw and grille pass, then windows, callouts and wrapping, then a second redraw and grille
 * pass. The two CanSyncByCall checks decide beforehand whether width and height callouts may be
 * carried over.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    /// <summary>
    /// Every member is static and the class keeps no fields, so each call works only on the objects
    /// passed in and the window group they belong to.
    /// </summary>
    public class SyncWindowSetObjects
    {
        /// <summary>
        /// Answers true only when callout widths can be carried from window set to window set. The
        /// group must have no custom mull units and, unless ForSeriesChange is set, at most one
        /// window set. No set may be center-stacked or a dual mull with one window, and the first
        /// set must allow GrowSize. Each set must either have a width callout on every window or be
        /// a later one-window set as wide as the first. With no window sets the loop never runs and
        /// the result is true.
        /// </summary>
        public static bool CanSyncByCallWidth(AWindowGroup oWG, string CustomDimensionNameWidth, bool ForSeriesChange = false)
        {
            if (oWG.HasCustomMullUnits())
            {
                return false;
            }
            // With ForSeriesChange set, a group with several window sets is not rejected here and
            // goes on to the per-set checks below.
            if (!ForSeriesChange && oWG.WindowSets.Count > 1)
            {   //can't sync call widths if more than one WS
                return false;
            }

            // Holds the width of the first window set. Later sets with no callout pass only when
            // they have one window and exactly this width.
            float sourceWidth = 0;
            for (int i = 0; i < oWG.WindowSets.Count; i++)
            {
                AWindowset oWS = oWG.WindowSets[i];
                if (oWS.StackingType == StackingTypes.CenterDualMullWithOneWindow)
                {   //no such thing as width callouts on single windows on dual mulls.
                    return false;
                }
                // Any center-stacked set in the group rules out width callouts, whatever its
                // position.
                if (oWS.CenterStacked)
                {
                    return false;
                }
                // The width is captured before the GrowSize test, but only the first set's
                // GrowSize is checked; later sets are not tested for it.
                if (i == 0)
                {
                    sourceWidth = oWS.Width;
                    if (!oWS.GrowSize)
                    {
                        return false;
                    }
                }
                // Starts false, so a set with no windows counts as having no call. It then fails
                // the test below, either because it is the first set or because its window count
                // is not one.
                bool hasWidthCall = false;
                foreach (AWindow oAW in oWS.Windows)
                {
                    // Reset for each window. Every branch of the inner if ends in break, so only
                    // the first visible width dimension of a window is judged, and later width
                    // dimensions on the same window are never looked at.
                    hasWidthCall = false;
                    foreach (Dimension oDim in oAW.Dimensions)
                    {
                        if (oDim.Visible && oDim.MeasurementKind == MeasurementTypes.Width)
                        {
                            // A visible width dimension with no answer means this window has no
                            // usable callout.
                            if (oDim.CurrentAnswer == null)
                            {
                                break;
                            }
                            if (oDim.CurrentAnswer.FloatValue <= 0)
                            {   //0= no width call is the same as no call
                                break;
                            }
                            // The answer that stands for a custom width is not a callout, so it
                            // counts as no call. The comparison lowercases both names, so case
                            // differences do not matter.
                            if (oDim.CurrentAnswer.BackendName.ToLower() == CustomDimensionNameWidth.ToLower())
                            {
                                break;
                            }
                            hasWidthCall = true;
                            break;
                        }
                    }
                    // One window without a callout is enough for the whole set to count as having
                    // none, so the remaining windows are not checked.
                    if (!hasWidthCall)
                    {
                        break;
                    }
                }
                if (!hasWidthCall)
                {   //if windows set does not have call, only allow if it is not the 1st one and is only 1 window wide and and is the same size as the 1st one
                    if (i == 0 || oWS.Windows.Count != 1 || oWS.Width != sourceWidth)
                    {
                        return false;
                    }
                }
            }
            // Reached only when every window set passed all the checks above.
            return true;
        }

        /// <summary>
        /// Answers true only when the set allows GrowSize and every window has a visible height
        /// dimension with a positive answer that is not the custom height. The first visible height
        /// dimension of each window decides for that window. Unlike the width check, any failure
        /// returns false at once, with no fallback for same-sized sets. A set with GrowSize and no
        /// windows returns true.
        /// </summary>
        public static bool CanSyncByCallHeight(AWindowset oWS, string CustomDimensionNameHeight)
        {
            if (!oWS.GrowSize)
            {
                return false;
            }
            foreach (AWindow oAW in oWS.Windows)
            {
                // Reset per window, so a window with no visible height dimension at all leaves it
                // false and fails the whole set.
                bool bHasOKHeightCall = false;
                foreach (Dimension oDim in oAW.Dimensions)
                {
                    if (oDim.Visible && oDim.MeasurementKind == MeasurementTypes.Height)
                    {
                        // A visible height dimension without an answer rules out height callouts
                        // for the entire set, not only for this window.
                        if (oDim.CurrentAnswer == null)
                        {
                            return false;
                        }
                        if (oDim.CurrentAnswer.FloatValue <= 0)
                        {   //0= no height call is the same as no call
                            return false;
                        }
                        if (oDim.CurrentAnswer.BackendName.ToLower() == CustomDimensionNameHeight.ToLower())
                        {
                            return false; //if custom width has value, cannot sync these types of call outs
                        }
                        bHasOKHeightCall = true;
                        break;
                    }
                }
                // Covers windows whose dimensions contain no visible height dimension at all.
                if (!bHasOKHeightCall)
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Convenience overload: callout width and height syncing are turned off and CopyingWindow
        /// is false.
        /// </summary>
        public static void SyncWindowSetData(AWindowGroup oWG, AWindowset ASource, ref AWindowset ATarget, bool AllSync, string CustomDimensionNameWidth, string CustomDimensionNameHeight, SynchronizationContext Context)
        {
            SyncWindowSetData(oWG, ASource, ref ATarget, AllSync, CustomDimensionNameWidth, CustomDimensionNameHeight, false, false, Context);
        }

        /// <summary>
        /// Overload that passes the callout flags through and treats the call as not copying a
        /// window.
        /// </summary>
        public static void SyncWindowSetData(AWindowGroup oWG, AWindowset ASource, ref AWindowset ATarget, bool AllSync, string CustomDimensionNameWidth, string CustomDimensionNameHeight, bool CanSyncByCallWidth, bool CanSyncByCallHeight, SynchronizationContext Context)
        {
            SyncWindowSetData(oWG, ASource, ref ATarget, AllSync, CustomDimensionNameWidth, CustomDimensionNameHeight, CanSyncByCallWidth, CanSyncByCallHeight, Context, false);
        }

        /// <summary>
        /// Main synchronization pass. ATarget is passed by ref, but neither this method nor the
        /// SyncWindowData it calls assigns a new reference to it; they only change the object.
        /// Steps run in this order: the library's before-sync hook, stacking and position, layout
        /// questions, layout and grow settings, facing, set dimensions, mulls, redraw and grilles,
        /// window data, callouts, wrapping, the after-sync hook, then a final redraw and grille
        /// pass. Context is handed to every library call, so the library can respond differently to
        /// each kind of sync.
        /// </summary>
        public static void SyncWindowSetData(AWindowGroup oWG, AWindowset ASource, ref AWindowset ATarget, bool AllSync, string CustomDimensionNameWidth, string CustomDimensionNameHeight, bool CanSyncByCallWidth, bool CanSyncByCallHeight, SynchronizationContext Context, bool CopyingWindow)
        {
            // Built before anything changes, so BeforeSyncWindowSetData sees the untouched target.
            // The callout flags later passed to SyncCalloutDimensions are read back from this
            // object, so the hook can switch callout syncing on or off.
            SyncWindowSetDataParameters oSyncWindowsetParameters = new SyncWindowSetDataParameters(ASource, ATarget, AllSync, CanSyncByCallWidth, CanSyncByCallHeight);
            oWG.LibraryObject.BeforeSyncWindowSetData(oSyncWindowsetParameters);
            // Stacking settings are copied only on a full sync. Otherwise the target keeps its own
            // center-stack and mull-mirroring choices.
            if (AllSync)
            {
                ATarget.AllowCenterStack = ASource.AllowCenterStack;
                ATarget.AlwaysMirrorMulls = ASource.AlwaysMirrorMulls;
                ATarget.CenterStacked = ASource.CenterStacked;
                ATarget.StackingType = ASource.StackingType;
            }

            // When a window is being copied, the target keeps its own start position; otherwise it
            // moves to the source's StartX and StartY.
            if (!CopyingWindow)
            {
                ATarget.StartX = ASource.StartX;
                ATarget.StartY = ASource.StartY;
            }

            // Layout questions are synced only on a full sync. Each source question goes either
            // through the library's mapping or, when unmapped, through a match by backend name.
            if (AllSync)
            {
            
                // The library fills OverrideMappings with each source layout question and the list
                // of target questions it should feed. One source question may therefore drive
                // several targets with different names.
                OverrideMappingQuestionParameters oOverrideMappingQuestionParameters = new OverrideMappingQuestionParameters();
                oOverrideMappingQuestionParameters.QuestionOrDimensionLevel = QuestionOrDimensionLevel.LayoutQuestion;
                oOverrideMappingQuestionParameters.SourceQuestions = ASource.LayoutQuestions;
                oOverrideMappingQuestionParameters.SourceWindowSet = ASource;
                oOverrideMappingQuestionParameters.SynchronizationContext = Context;
                oOverrideMappingQuestionParameters.TargetQuestions = ATarget.LayoutQuestions;
                oOverrideMappingQuestionParameters.TargetWindowSet = ATarget;
                oWG.LibraryObject.GetOverrideQuestionsMapping(oOverrideMappingQuestionParameters);

                Dictionary<Question, List<Question>> questionMatches = oOverrideMappingQuestionParameters.OverrideMappings;

                // Each source layout question takes exactly one of two routes: the mapped route
                // when the library listed it, or the name-matching route otherwise.
                foreach (Question oSourceLQ in ASource.LayoutQuestions)
                {       //to match actual question names on target
                    if (questionMatches.ContainsKey(oSourceLQ))
                    {
                        foreach (Question oTargetQuestion in questionMatches[oSourceLQ])
                        {
                            // Each mapped target is looked up again by backend name in the
                            // target's own layout questions. A name that is not found there gives
                            // null and is skipped.
                            Question oTargetLQ = ATarget.LayoutQuestions[oTargetQuestion.BackendName];
                            if (oTargetLQ != null)
                            {
                                // PerformSynchronization starts true, so the library must clear it
                                // to veto this pair. It may also set Answer to force a specific
                                // target answer.
                                OverrideMappingQuestionAnswerParameters oOverrideMappingQuestionAnswerParameters = new OverrideMappingQuestionAnswerParameters();
                                oOverrideMappingQuestionAnswerParameters.PerformSynchronization = true;
                                oOverrideMappingQuestionAnswerParameters.QuestionOrDimensionLevel = QuestionOrDimensionLevel.LayoutQuestion;
                                oOverrideMappingQuestionAnswerParameters.SynchronizationContext = Context;
                                oOverrideMappingQuestionAnswerParameters.SourceWindowSet = ASource;
                                oOverrideMappingQuestionAnswerParameters.TargetWindowSet = ATarget;
                                oOverrideMappingQuestionAnswerParameters.SourceQuestion = oSourceLQ;
                                oOverrideMappingQuestionAnswerParameters.TargetQuestion = oTargetLQ;
                                oWG.LibraryObject.GetOverrideQuestionAnswerMapping(oOverrideMappingQuestionAnswerParameters);
                                // On the mapped route the source and target must have the same
                                // question type. When the types differ, or the library vetoed the
                                // pair, the target is left untouched. Question types other than
                                // the four handled below are also left untouched.
                                if (oTargetLQ.QuestionType == oSourceLQ.QuestionType && oOverrideMappingQuestionAnswerParameters.PerformSynchronization)
                                {
                                    switch (oTargetLQ.QuestionType)
                                    {
                                        case QuestionTypes.MultiChoiceNumeric:
                                            // Inside the switch, continue moves on to the next
                                            // mapped target question, so a source with no answer
                                            // leaves the target's answer and AnsweredBy as they
                                            // were.
                                            if (oSourceLQ.CurrentAnswer == null)
                                            {
                                                continue;
                                            }
                                            // An answer supplied by the library wins. Otherwise
                                            // the target answer with the same backend name as the
                                            // source answer is chosen. If no target answer
                                            // matches, the current answer stays, but AnsweredBy is
                                            // still copied.
                                            if (oOverrideMappingQuestionAnswerParameters.Answer != null)
                                            {
                                                oTargetLQ.CurrentAnswer = oOverrideMappingQuestionAnswerParameters.Answer;
                                                oTargetLQ.CurrentFloatValue = oOverrideMappingQuestionAnswerParameters.Answer.FloatValue;
                                            }
                                            else
                                            {
                                                foreach (Answer oTargetLQAnswer in oTargetLQ.Answers)
                                                {
                                                    if (oTargetLQAnswer.BackendName == oSourceLQ.CurrentAnswer.BackendName)
                                                    {
                                                        oTargetLQ.CurrentAnswer = oTargetLQAnswer;
                                                        oTargetLQ.CurrentFloatValue = oTargetLQAnswer.FloatValue;
                                                        break;
                                                    }
                                                }
                                            }
                                            oTargetLQ.AnsweredBy = oSourceLQ.AnsweredBy;
                                            break;
                                        // Same flow as the numeric case, but the name-matched
                                        // branch copies the string value of the chosen answer
                                        // instead of its float value.
                                        case QuestionTypes.MultiChoiceText:
                                            if (oSourceLQ.CurrentAnswer == null)
                                            {
                                                continue;
                                            }
                                            if (oOverrideMappingQuestionAnswerParameters.Answer != null)
                                            {
                                                oTargetLQ.CurrentAnswer = oOverrideMappingQuestionAnswerParameters.Answer;
                                                oTargetLQ.CurrentFloatValue = oOverrideMappingQuestionAnswerParameters.Answer.FloatValue;
                                            }
                                            else
                                            {
                                                foreach (Answer oTargetLQAnswer in oTargetLQ.Answers)
                                                {
                                                    if (oTargetLQAnswer.BackendName == oSourceLQ.CurrentAnswer.BackendName)
                                                    {
                                                        oTargetLQ.CurrentAnswer = oTargetLQAnswer;
                                                        oTargetLQ.CurrentStringValue = oTargetLQAnswer.StringValue;
                                                        break;
                                                    }
                                                }
                                            }
                                            oTargetLQ.AnsweredBy = oSourceLQ.AnsweredBy;
                                            break;
                                        // Free-entry questions copy the raw value directly. Any
                                        // answer the library supplied is not used for these types.
                                        case QuestionTypes.FreeNumeric:
                                            oTargetLQ.CurrentFloatValue = oSourceLQ.CurrentFloatValue;
                                            oTargetLQ.AnsweredBy = oSourceLQ.AnsweredBy;
                                            break;
                                        case QuestionTypes.FreeText:
                                            oTargetLQ.CurrentStringValue = oSourceLQ.CurrentStringValue;
                                            oTargetLQ.AnsweredBy = oSourceLQ.AnsweredBy;
                                            break;
                                    }
                                }
                            }
                        }
                    }
                    else
                    {
                        // Unmapped source questions go to the first target layout question with
                        // the same backend name and SyncOnSeriesChange set. The name comparison
                        // here is case-sensitive. The final break means only that first match is
                        // handled.
                        foreach (Question oTargetLQ in ATarget.LayoutQuestions)
                        {
                            if (oTargetLQ.BackendName == oSourceLQ.BackendName && oTargetLQ.SyncOnSeriesChange)
                            {
                                OverrideMappingQuestionAnswerParameters oOverrideMappingQuestionAnswerParameters = new OverrideMappingQuestionAnswerParameters();
                                oOverrideMappingQuestionAnswerParameters.QuestionOrDimensionLevel = QuestionOrDimensionLevel.LayoutQuestion;
                                oOverrideMappingQuestionAnswerParameters.SourceQuestion = oSourceLQ;
                                oOverrideMappingQuestionAnswerParameters.TargetQuestion = oTargetLQ;
                                oOverrideMappingQuestionAnswerParameters.SourceWindowSet = ASource;
                                oOverrideMappingQuestionAnswerParameters.SynchronizationContext = Context;
                                oOverrideMappingQuestionAnswerParameters.TargetWindowSet = ATarget;
                                oOverrideMappingQuestionAnswerParameters.PerformSynchronization = true;
                                oWG.LibraryObject.GetOverrideQuestionAnswerMapping(oOverrideMappingQuestionAnswerParameters);
                                // A type mismatch or a library veto ends the search for this
                                // source question; later targets with the same name are not tried.
                                if (oTargetLQ.QuestionType != oSourceLQ.QuestionType || !oOverrideMappingQuestionAnswerParameters.PerformSynchronization)
                                {
                                    break;
                                }
                                switch (oTargetLQ.QuestionType)
                                {
                                    case QuestionTypes.MultiChoiceNumeric:
                                        // Here break leaves only the switch, and the outer break
                                        // then ends the target loop. A source with no answer
                                        // therefore leaves the target's answer and AnsweredBy
                                        // unchanged.
                                        if (oSourceLQ.CurrentAnswer == null)
                                        {
                                            break;
                                        }
                                        if (oOverrideMappingQuestionAnswerParameters.Answer != null)
                                        {
                                            oTargetLQ.CurrentAnswer = oOverrideMappingQuestionAnswerParameters.Answer;
                                            oTargetLQ.CurrentFloatValue = oOverrideMappingQuestionAnswerParameters.Answer.FloatValue;
                                        }
                                        else
                                        {
                                            foreach (Answer oTargetLQAnswer in oTargetLQ.Answers)
                                            {
                                                if (oTargetLQAnswer.BackendName == oSourceLQ.CurrentAnswer.BackendName)
                                                {
                                                    oTargetLQ.CurrentAnswer = oTargetLQAnswer;
                                                    oTargetLQ.CurrentFloatValue = oTargetLQAnswer.FloatValue;
                                                    break;
                                                }
                                            }
                                        }
                                        oTargetLQ.AnsweredBy = oSourceLQ.AnsweredBy;
                                        break;
                                    case QuestionTypes.MultiChoiceText:
                                        if (oSourceLQ.CurrentAnswer == null)
                                        {
                                            break;
                                        }
                                        if (oOverrideMappingQuestionAnswerParameters.Answer != null)
                                        {
                                            oTargetLQ.CurrentAnswer = oOverrideMappingQuestionAnswerParameters.Answer;
                                            oTargetLQ.CurrentFloatValue = oOverrideMappingQuestionAnswerParameters.Answer.FloatValue;
                                        }
                                        else
                                        {
                                            foreach (Answer oTargetLQAnswer in oTargetLQ.Answers)
                                            {
                                                if (oTargetLQAnswer.BackendName == oSourceLQ.CurrentAnswer.BackendName)
                                                {
                                                    oTargetLQ.CurrentAnswer = oTargetLQAnswer;
                                                    oTargetLQ.CurrentStringValue = oTargetLQAnswer.StringValue;
                                                    break;
                                                }
                                            }
                                        }
                                        oTargetLQ.AnsweredBy = oSourceLQ.AnsweredBy;
                                        break;
                                    case QuestionTypes.FreeNumeric:
                                        // Free-entry values go through the combined setter methods
                                        // on this route, while the mapped route above assigns the
                                        // properties one at a time.
                                        oTargetLQ.SetCurrentFloatValueAndAnsweredBy(oSourceLQ.CurrentFloatValue, oSourceLQ.AnsweredBy);
                                        break;
                                    case QuestionTypes.FreeText:
                                        oTargetLQ.SetCurrentStringValueAndAnsweredBy(oSourceLQ.CurrentStringValue, oSourceLQ.AnsweredBy);
                                        break;
                                }
                                break;
                            }
                        }
                    }
                }        
            }

            // The layout is rebuilt from the new layout answers only on a full sync. When a window
            // is being copied, this happens only if the target has a Look.
            if (AllSync && (!CopyingWindow || ATarget.Look != null))
            {
                ATarget.ApplyLayoutChangesWrap();
            }

            // GrowSize follows the source on a full sync, or whenever the target keeps its grow
            // setting visible.
            if ((ATarget.KeepGrowVisible) || AllSync)
            {
                ATarget.GrowSize = ASource.GrowSize;
            }

            // Facing is copied only when neither set is marked DoNotChange, so either side can opt
            // out.
            if (ATarget.Facing != FacingTypes.DoNotChange && ASource.Facing != FacingTypes.DoNotChange)
            {
                ATarget.Facing = ASource.Facing;
            }

            // OverrideMappings is given an empty dictionary before the call, so the library adds
            // pairs to it. Each source dimension can map to a single target dimension.
            OverrideMappingDimensionParameters oOverrideMappingDimensionParameters = new OverrideMappingDimensionParameters();
            oOverrideMappingDimensionParameters.QuestionOrDimensionLevel = QuestionOrDimensionLevel.WindowDimension;
            oOverrideMappingDimensionParameters.SourceDimensions = ASource.Dimensions;
            oOverrideMappingDimensionParameters.TargetDimensions = ATarget.Dimensions;
            oOverrideMappingDimensionParameters.SourceWindowSet = ASource;
            oOverrideMappingDimensionParameters.TargetWindowSet = ATarget;
            oOverrideMappingDimensionParameters.SynchronizationContext = Context;
            oOverrideMappingDimensionParameters.OverrideMappings = new Dictionary<Dimension, Dimension>();
            oWG.LibraryObject.GetOverrideDimensionsMapping(oOverrideMappingDimensionParameters);

            Dictionary<Dimension, Dimension> dimensionMatches = oOverrideMappingDimensionParameters.OverrideMappings;

            // Every target and source pair is tested. A pair is synced when the backend names are
            // equal or the library mapped the source to this target. If several sources reach one
            // target, each is applied in source order and the last one wins.
            foreach (Dimension oTargetDimension in ATarget.Dimensions)
            {
                foreach (Dimension oSourceDimension in ASource.Dimensions)
                {
                    bool bMatched = false;
                    if (dimensionMatches.ContainsKey(oSourceDimension) && dimensionMatches[oSourceDimension] == oTargetDimension)
                    {
                        bMatched = true;
                    }
                    if (oTargetDimension.BackendName == oSourceDimension.BackendName || bMatched)
                    {
                        OverrideMappingDimensionAnswerParameters oOverrideMappingDimensionAnswerParameters = new OverrideMappingDimensionAnswerParameters();
                        oOverrideMappingDimensionAnswerParameters.QuestionOrDimensionLevel = QuestionOrDimensionLevel.WindowDimension;
                        oOverrideMappingDimensionAnswerParameters.SourceDimension = oSourceDimension;
                        oOverrideMappingDimensionAnswerParameters.TargetDimension = oTargetDimension;
                        oOverrideMappingDimensionAnswerParameters.SourceWindowSet = ASource;
                        oOverrideMappingDimensionAnswerParameters.TargetWindowSet = ATarget;
                        oOverrideMappingDimensionAnswerParameters.PerformSynchronization = true;
                        oOverrideMappingDimensionAnswerParameters.SynchronizationContext = Context;
                        oWG.LibraryObject.GetOverrideDimensionAnswerMapping(oOverrideMappingDimensionAnswerParameters);

                        if (oOverrideMappingDimensionAnswerParameters.PerformSynchronization)
                        {
                            // Only MultiChoiceNumeric and FreeNumeric dimensions are copied; other
                            // types are skipped even after a match.
                            switch (oTargetDimension.QuestionType)
                            {
                                case QuestionTypes.MultiChoiceNumeric:
                                    {
                                        bool bFoundMatch = false;

                                        // A library-supplied answer is recorded through
                                        // TrackDimensionChange with the source's AnsweredBy, and
                                        // the value-based search below is skipped.
                                        if (oOverrideMappingDimensionAnswerParameters.Answer != null)
                                        {
                                            ATarget.TrackDimensionChange(oTargetDimension, oOverrideMappingDimensionAnswerParameters.Answer, oSourceDimension.AnsweredBy);
                                        }
                                        else
                                        {
                                            if (oSourceDimension.CurrentAnswer != null)
                                            {
                                                // Candidates are target answers whose float value
                                                // lies within the target's CompareValueTolerance of
                                                // the source value. For example, a source value of
                                                // 36 with a tolerance of 0.01 accepts target answers
                                                // valued 35.995 and 36.005.
                                                AnswerList all = oTargetDimension.Answers.FindAllByFloatValue(oSourceDimension.CurrentAnswer.FloatValue, oTargetDimension.CompareValueTolerance);
                                                if (all.Count > 0)
                                                {
                                                    AnswerList visible = all.GetVisibleAnswers();  //find visible copies in collection first
                                                    if (visible.Count > 0)
                                                    {
                                                        all = visible;
                                                    }
                                                    // Preference order: among visible candidates when
                                                    // any exist, the one with the source answer's
                                                    // backend name, otherwise the first with the same
                                                    // display name, otherwise the first candidate.
                                                    Answer oFoundAnswer = all[0];
                                                    Answer oExactAnswer = all[oSourceDimension.CurrentAnswer.BackendName];  //1st match by backend
                                                    if (oExactAnswer != null)
                                                    {
                                                        oFoundAnswer = oExactAnswer;
                                                    }
                                                    else
                                                    {
                                                        foreach (Answer item in all)  //else match by displayname
                                                        {
                                                            if (item.DisplayName == oSourceDimension.CurrentAnswer.DisplayName)
                                                            {
                                                                oFoundAnswer = item;
                                                                break;
                                                            }
                                                        }
                                                    }
                                                    bFoundMatch = true;
                                                    ATarget.TrackDimensionChange(oTargetDimension, oFoundAnswer, oSourceDimension.AnsweredBy);
                                                }
                                            }

                                            // With no value match, the target's own current
                                            // answer, or failing that its first answer, is fed
                                            // back through TrackDimensionChange with the target's
                                            // AnsweredBy. The dimension is still recorded as
                                            // changed but keeps a valid answer.
                                            if (!bFoundMatch)
                                            {
                                                if (oTargetDimension.CurrentAnswer != null)
                                                {
                                                    ATarget.TrackDimensionChange(oTargetDimension, oTargetDimension.CurrentAnswer, oTargetDimension.AnsweredBy);
                                                }
                                                else if (oTargetDimension.Answers.Count > 0)
                                                {
                                                    ATarget.TrackDimensionChange(oTargetDimension, oTargetDimension.Answers[0], oTargetDimension.AnsweredBy);
                                                }
                                            }
                                        }
                                        // AnsweredBy is forced to the source's only for the same
                                        // window set or when the source Value is not -1. Otherwise
                                        // this line leaves it as TrackDimensionChange left it.
                                        if (ATarget.WSID == ASource.WSID || oSourceDimension.Value != -1)
                                        {
                                            oTargetDimension.AnsweredBy = oSourceDimension.AnsweredBy;
                                        }
                                    }
                                    break;
                                case QuestionTypes.FreeNumeric:
                                    {
                                        // Free numeric dimensions take the source Value directly,
                                        // with the same AnsweredBy rule as the choice case.
                                        ATarget.TrackDimensionChange(oTargetDimension, oSourceDimension.Value, oSourceDimension.AnsweredBy);
                                        if (ATarget.WSID == ASource.WSID || oSourceDimension.Value != -1)
                                        {
                                            oTargetDimension.AnsweredBy = oSourceDimension.AnsweredBy;
                                        }
                                    }
                                    break;
                            }
                        }
                    }
                }
            }

            // Windows are refilled before and after the mull copy, so each mull step and the
            // redraw that follows work on a window layout rebuilt from the latest changes.
            ATarget.FillWindowsWrap();

            // Horizontal mulls are synced first, then vertical ones, each paired by position
            // within its orientation.
            SyncMullData(ASource, ATarget, oWG, MullOrientations.Horizontal);
            SyncMullData(ASource, ATarget, oWG, MullOrientations.Vertical);

            ATarget.FillWindowsWrap();

            // Only needed when DrawMe does not already update StartYs itself.
            if (!oWG.DrawMeUpdatesStartYs)
            {   //set target windowset startY values before applying grilles because the gg calc depends on it
                oWG.CalculateStartYs();
            }

            // Redraw, then the grille engine sets up its steps, applies grilles and loads
            // truncations, and the mull window groups are recalculated. All of this runs before
            // the window, callout and wrapping syncs below, so those read the rebuilt group.
            oWG.DrawMe();

            oWG.GrilleEngine.SetupSteps();
            oWG.GrilleEngine.ApplyGrilles();
            oWG.LoadGrillesTruncations(false);
            oWG.CalcMullWindowGroups(false);

            // Syncs window dimensions first and then each window's questions, grilles and glass,
            // pairing windows by position.
            SyncWindowData(ref ATarget, ASource, AllSync, CustomDimensionNameWidth, CustomDimensionNameHeight, Context);

            // The callout flags come from the parameters object, so any change made by
            // BeforeSyncWindowSetData takes effect here.
            SyncCalloutDimensions(ASource, ATarget, oSyncWindowsetParameters.CanSyncByCallWidth, oSyncWindowsetParameters.CanSyncByCallHeight, CustomDimensionNameWidth, CustomDimensionNameHeight);

            // Wrapping questions are matched across all mull window groups of the two parent
            // groups.
            SyncWrappingData(ASource, ATarget, Context);

            ATarget.FillWindowsWrap();
            // A fresh parameters object is built for AfterSyncWindowSetData, carrying the callout
            // flags as they stood after the before-sync hook.
            oSyncWindowsetParameters = new SyncWindowSetDataParameters(ASource, ATarget, AllSync, oSyncWindowsetParameters.CanSyncByCallWidth, oSyncWindowsetParameters.CanSyncByCallHeight);
            oWG.LibraryObject.AfterSyncWindowSetData(oSyncWindowsetParameters);

            // The second redraw and grille pass picks up everything changed by the window, callout
            // and wrapping steps and by the after-sync hook.
            if (!oWG.DrawMeUpdatesStartYs)
            {   //set target windowset startY values before applying grilles because the gg calc depends on it
                oWG.CalculateStartYs();
            }

            oWG.DrawMe();
   
            oWG.GrilleEngine.SetupSteps();
            oWG.GrilleEngine.ApplyGrilles();
            oWG.LoadGrillesTruncations(false);
            oWG.DrawMe();      //when gg's show up, must call drawme again (it won't be called by setsteps and applygrilles)
        }

        /// <summary>
        /// Copies mulls of one orientation by position: the first source mull goes to the first
        /// target mull, and so on. For example, with three source mulls and two target mulls, the
        /// first two are copied and the third is skipped because the counter still advances. Extra
        /// target mulls are left untouched. Each updated mull is then passed to
        /// MullHelper.EnsureValid.
        /// </summary>
        private static void SyncMullData(AWindowset sourceWindowSet, AWindowset targetWindowSet, AWindowGroup windowGroup, MullOrientations mullOrientation)
        {

            int iMullValueCounter = 0;
            MullList oATargetMulls = targetWindowSet.mulls.FilterByOrientation(mullOrientation);

            foreach (Mull oASourceMo in sourceWindowSet.mulls.FilterByOrientation(mullOrientation))
            {
                // Bounds check against the target's filtered list; the counter advances for every
                // source mull even when no target exists.
                if (iMullValueCounter <= oATargetMulls.Count - 1)
                {
                    Mull oATm = oATargetMulls[iMullValueCounter];
                    // The mull type is set first because the answer lookup below searches the
                    // target's answers by this type together with the backend name.
                    oATm.MullType = oASourceMo.MullType;

                    // AnsweredBy for the mull value is copied only when the source has an answer;
                    // a source without one clears the target's answer.
                    if (oASourceMo.CurrentAnswer != null)
                    {
                        oATm.CurrentAnswer = (Answer)oATm.Answers.FindByMullTypeBackendName(oATm.MullType, oASourceMo.CurrentAnswer.BackendName);
                        oATm.MullValueAnsweredBy = oASourceMo.MullValueAnsweredBy;
                    }
                    else
                    {
                        oATm.CurrentAnswer = null;
                    }

                    // Value and Width are copied as they are, whatever answer was found.
                    oATm.Value = oASourceMo.Value;
                    oATm.Width = oASourceMo.Width;

                    // The mull option is matched by backend name among the target's own options. A
                    // source with no selected option leaves the target's option as it was.
                    if (oASourceMo.SelectedMullOption != null)
                    {
                        oATm.SelectedMullOption = oATm.FindOptionByBackendName(oASourceMo.SelectedMullOption.BackendName);
                        oATm.MullOptionAnsweredBy = oASourceMo.MullOptionAnsweredBy;
                    }

                    // The questions of the source's selected option are applied to the target
                    // mull's questions by backend name.
                    oATm.Questions.ApplyAnswersByBackendname(oASourceMo.QuestionsForSelectedOption);

                    // Runs after every property is copied, so the helper checks the finished mull
                    // against the target window set and group.
                    MullHelper mullHelper = new MullHelper(oATm, windowGroup, targetWindowSet);
                    mullHelper.EnsureValid(false);
                }
                iMullValueCounter++;
            }
        }

        /// <summary>
        /// Copies custom mulling, a clone of the grid positions and the X and Y offset overrides
        /// from one set to another. Per the note below, the offsets must be assigned after the grid
        /// positions.
        /// </summary>
        public static void SyncWindowsetPropertiesForTransformation(AWindowset AWSource, AWindowset AWTarget)
        {
            AWTarget.CustomMulling = AWSource.CustomMulling;
            // The target gets a clone of the source's grid position list rather than the same list
            // object.
            AWTarget.GridPositions = (GridPositionList)AWSource.GridPositions.Clone();

            //work around. set grid positions before setting these properties. otherwise the new gridpositions get set back to the window level positions
            AWTarget.XOffSetOverRide = AWSource.XOffSetOverRide;
            AWTarget.YOffSetOverRide = AWSource.YOffSetOverRide;
        }

        /// <summary>
        /// Window-to-window sync. On a full sync it copies facing and the width and height free
        /// values; other free numeric dimensions are copied always. It then syncs choice dimensions
        /// by exact float value, question groups by name, and the grille app and grille pattern
        /// when the target offers the same one. Unlike SyncWindowObject, it asks the library for no
        /// mappings.
        /// </summary>
        public static void SyncWindowData(ref AWindow AWTarget, AWindow aw, bool AllSync)
        {
            if (AllSync)
            {
                AWTarget.Facing = aw.Facing;
            }

            foreach (Dimension oWDim in AWTarget.Dimensions)
            {
                foreach (Dimension oAWDim in aw.Dimensions)
                {
                    // Dimensions are paired by backend name across every target and source
                    // combination, so a name that appears more than once is applied for each pair.
                    if (oWDim.BackendName == oAWDim.BackendName)
                    {
                        switch (oWDim.QuestionType)
                        {
                            case QuestionTypes.FreeNumeric:
                                {
                                    // Width and height free values are copied only on a full sync;
                                    // any other free numeric dimension is always copied.
                                    if (oWDim.MeasurementKind == MeasurementTypes.Width || oWDim.MeasurementKind == MeasurementTypes.Height)
                                    {
                                        if (AllSync)
                                        {
                                            AWTarget.TrackDimensionChange(oWDim, oAWDim.Value, oAWDim.AnsweredBy);
                                        }
                                    }
                                    else
                                    {
                                        AWTarget.TrackDimensionChange(oWDim, oAWDim.Value, oAWDim.AnsweredBy);
                                    }
                                }
                                break;
                            case QuestionTypes.MultiChoiceNumeric:
                                {
                                    bool bFoundMatch = false;

                                    if (oAWDim.CurrentAnswer != null)
                                    {
                                        foreach (Answer oWAnswer in oWDim.Answers)
                                        {
                                            // Exact float equality is used here, with no
                                            // tolerance, and the first target answer with that
                                            // value wins regardless of name or visibility.
                                            if (oWAnswer.FloatValue == oAWDim.CurrentAnswer.FloatValue)
                                            {
                                                bFoundMatch = true;
                                                AWTarget.TrackDimensionChange(oWDim, oWAnswer, oAWDim.AnsweredBy);
                                                break;
                                            }
                                        }
                                    }

                                    // Without a value match, the target's current answer or its
                                    // first answer is reapplied, but with the source's AnsweredBy.
                                    if (!bFoundMatch)
                                    {
                                        if (oWDim.CurrentAnswer != null)
                                        {
                                            AWTarget.TrackDimensionChange(oWDim, oWDim.CurrentAnswer, oAWDim.AnsweredBy);
                                        }
                                        else if (oWDim.Answers.Count > 0)
                                        {
                                            AWTarget.TrackDimensionChange(oWDim, oWDim.Answers[0], oAWDim.AnsweredBy);
                                        }
                                    }
                                }
                                break;
                        }
                    }
                }
            }

            // Question groups are paired by exact backend name. The break after a matching target
            // group means each source group feeds at most one target group.
            foreach (QuestionGroup oAWQG in aw.QuestionGroups)
            {
                foreach (QuestionGroup oWQG in AWTarget.QuestionGroups)
                {
                    if (oAWQG.BackendName == oWQG.BackendName)
                    {
                        foreach (Question oAWQ in oAWQG.Questions)
                        {
                            foreach (Question oWQ in oWQG.Questions)
                            {
                                // Question names are compared ignoring case, and the target must
                                // have SyncOnSeriesChange set. The break after the switch limits
                                // each source question to its first match.
                                if (oWQ.BackendName.ToLower() == oAWQ.BackendName.ToLower() && oWQ.SyncOnSeriesChange)
                                {
                                    switch (oAWQ.QuestionType)
                                    {
                                        case QuestionTypes.MultiChoiceNumeric:
                                        case QuestionTypes.MultiChoiceText:
                                            if (oAWQ.CurrentAnswer == null)
                                            {
                                                break;
                                            }
                                            foreach (Answer oWAnswer in oWQ.Answers)
                                            {
                                                // Only visible target answers can be chosen; a
                                                // source answer whose match is hidden leaves the
                                                // target unchanged.
                                                if (oWAnswer.BackendName == oAWQ.CurrentAnswer.BackendName && oWAnswer.Visible)
                                                {
                                                    oWQ.SetCurrentAnswerAndAnsweredBy(oWAnswer, oAWQ.AnsweredBy);
                                                    break;
                                                }
                                            }
                                            break;
                                        case QuestionTypes.FreeNumeric:
                                            // Free questions clear any chosen answer and take both
                                            // the float and string value from the source, whatever
                                            // the free type.
                                            oWQ.CurrentAnswer = null;
                                            oWQ.CurrentFloatValue = oAWQ.CurrentFloatValue;
                                            oWQ.CurrentStringValue = oAWQ.CurrentStringValue;
                                            oWQ.AnsweredBy = oAWQ.AnsweredBy;
                                            break;
                                        case QuestionTypes.FreeText:
                                            oWQ.CurrentAnswer = null;
                                            oWQ.CurrentFloatValue = oAWQ.CurrentFloatValue;
                                            oWQ.CurrentStringValue = oAWQ.CurrentStringValue;
                                            oWQ.AnsweredBy = oAWQ.AnsweredBy;
                                            break;
                                    }
                                    break;
                                }
                            }
                        }
                        break;
                    }
                }
            }

            // Question changes are recorded and the window redrawn before grilles are handled, so
            // the grille steps below run on the updated window.
            AWTarget.TrackQuestionChange();
            AWTarget.DrawMe();

            // The grille app is carried over only when one of the target's available grille apps
            // has the same GAI as the source's.
            if (aw.Grilleapp != null)
            {
                bool gaMatched = false;
                foreach (AGrilleApp oGA in AWTarget.AllGrilleApps)
                {
                    if (oGA.GAI == aw.Grilleapp.GAI)
                    {
                        gaMatched = true;
                        break;
                    }
                }
                if (gaMatched)
                {
                    // The app is selected and applied to the window before its questions are
                    // copied, so the copied answers land on the app now in use.
                    AWTarget.Grilleapp = AWTarget.GetGrilleApp(aw.Grilleapp.GAI);
                    if (AWTarget.Grilleapp != null)
                    {
                        AWTarget.GrilleEngine.ApplyGrilleAppToWindow(AWTarget, AWTarget.Grilleapp);
                        foreach (Question oWQ1 in AWTarget.Grilleapp.Questions)
                        {
                            foreach (Question oAWQ1 in aw.Grilleapp.Questions)
                            {
                                if (oWQ1.BackendName == oAWQ1.BackendName && oWQ1.SyncOnSeriesChange)
                                {
                                    // A type mismatch ends the search for this source question;
                                    // later target questions with the same name are not tried.
                                    if (oWQ1.QuestionType != oAWQ1.QuestionType)
                                    {
                                        break;
                                    }
                                    switch (oWQ1.QuestionType)
                                    {
                                        case QuestionTypes.MultiChoiceNumeric:
                                            if (oAWQ1.CurrentAnswer == null)
                                            {
                                                // This break leaves only the switch, so AnsweredBy
                                                // below is still copied even though the answer is
                                                // left as it was.
                                                break;
                                            }
                                            foreach (Answer oAnswer in oWQ1.Answers)
                                            {
                                                if (oAnswer.BackendName == oAWQ1.CurrentAnswer.BackendName)
                                                {
                                                    oWQ1.CurrentAnswer = oAnswer;
                                                    break;
                                                }
                                            }
                                            break;
                                        case QuestionTypes.MultiChoiceText:
                                            if (oAWQ1.CurrentAnswer == null)
                                            {
                                                break;
                                            }
                                            foreach (Answer oAnswer in oWQ1.Answers)
                                            {
                                                if (oAnswer.BackendName == oAWQ1.CurrentAnswer.BackendName)
                                                {
                                                    oWQ1.CurrentAnswer = oAnswer;
                                                    break;
                                                }
                                            }
                                            break;
                                        case QuestionTypes.FreeNumeric:
                                            oWQ1.CurrentFloatValue = oAWQ1.CurrentFloatValue;
                                            break;
                                        case QuestionTypes.FreeText:
                                            oWQ1.CurrentStringValue = oAWQ1.CurrentStringValue;
                                            break;
                                    }
                                    // AnsweredBy is copied for every matched question that reaches
                                    // this point, whether or not an answer was found.
                                    oWQ1.AnsweredBy = oAWQ1.AnsweredBy;
                                    break;
                                }
                            }
                        }
                        // Called once after all app questions are set.
                        AWTarget.GrilleAppChange();
                    }
                }
            }

            if (aw.Grillepattern != null)
            {   //after setting the steps for each grille (SetupSteps()), there may be grid positions set by questions you set in GainAttrs in your library, which will not be sync.
                // The grille pattern follows the same rule as the app: it is carried over only
                // when the target offers a pattern with the same GPI.
                bool gpMatched = false;
                foreach (AGrillePattern oGP in AWTarget.AllGrillePatterns)
                {
                    if (oGP.GPI == aw.Grillepattern.GPI)
                    {
                        gpMatched = true;
                        break;
                    }
                }

                if (gpMatched)
                {
                    AWTarget.Grillepattern = AWTarget.GetGrillePattern(aw.Grillepattern.GPI);
                    if (AWTarget.Grillepattern != null)
                    {
                        AWTarget.GrilleEngine.ApplyGrillePatternToWindow(AWTarget, AWTarget.Grillepattern);
                        foreach (Question oWQ2 in AWTarget.Grillepattern.Questions)
                        {
                            foreach (Question oAWQ2 in aw.Grillepattern.Questions)
                            {
                                if (oWQ2.BackendName == oAWQ2.BackendName && oWQ2.SyncOnSeriesChange)
                                {
                                    if (oWQ2.QuestionType != oAWQ2.QuestionType)
                                    {
                                        break;
                                    }
                                    switch (oWQ2.QuestionType)
                                    {
                                        case QuestionTypes.MultiChoiceNumeric:
                                            if (oAWQ2.CurrentAnswer == null)
                                            {
                                                break;
                                            }
                                            foreach (Answer oAnswer in oWQ2.Answers)
                                            {
                                                if (oAnswer.BackendName == oAWQ2.CurrentAnswer.BackendName)
                                                {
                                                    // Pattern questions are changed through the
                                                    // pattern's TrackQuestionChange. In this case the
                                                    // target question's own AnsweredBy is passed, while
                                                    // the other cases pass the source's.
                                                    AWTarget.Grillepattern.TrackQuestionChange(oWQ2, oAnswer, ((AnsweredBy)oWQ2.AnsweredBy));
                                                    break;
                                                }
                                            }
                                            break;
                                        case QuestionTypes.MultiChoiceText:
                                            if (oAWQ2.CurrentAnswer == null)
                                            {
                                                break;
                                            }
                                            foreach (Answer oAnswer in oWQ2.Answers)
                                            {
                                                if (oAnswer.BackendName == oAWQ2.CurrentAnswer.BackendName)
                                                {
                                                    AWTarget.Grillepattern.TrackQuestionChange(oWQ2, oAnswer, ((AnsweredBy)oAWQ2.AnsweredBy));
                                                    break;
                                                }
                                            }
                                            break;
                                        case QuestionTypes.FreeNumeric:
                                            AWTarget.Grillepattern.TrackQuestionChange(oWQ2, oAWQ2.CurrentFloatValue, ((AnsweredBy)oAWQ2.AnsweredBy));
                                            break;
                                        case QuestionTypes.FreeText:
                                            AWTarget.Grillepattern.TrackQuestionChange(oWQ2, oAWQ2.CurrentStringValue, ((AnsweredBy)oAWQ2.AnsweredBy));
                                            break;
                                    }
                                    break;
                                }
                            }
                        }
                        // After the pattern changes, the grille engine, when present, rebuilds its
                        // steps and reapplies grilles.
                        AWTarget.GrillePatternChange();
                        if (AWTarget.GrilleEngine != null)
                        {
                            AWTarget.GrilleEngine.SetupSteps();
                            AWTarget.GrilleEngine.ApplyGrilles();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Syncs window dimensions across the whole set first, then each window's questions,
        /// grilles and glass. Windows are paired by position. When the target has more windows than
        /// the source, every extra target window copies from the last source window; for example,
        /// with two source windows and three target windows the third target window copies from the
        /// second source window.
        /// </summary>
        public static void SyncWindowData(ref AWindowset AWindowSetTarget, AWindowset AWindowSetSource, bool AllSync, string CustomDimensionNameWidth, string CustomDimensionNameHeight, SynchronizationContext Context)
        {
            SyncWindowDimensions(AWindowSetSource, AWindowSetTarget, AllSync, CustomDimensionNameWidth, CustomDimensionNameHeight);

            int iWindowCounter = 0;
            foreach (AWindow AWTarget in AWindowSetTarget.Windows)
            {
                AWindow aw;

                if (iWindowCounter <= AWindowSetSource.Windows.Count - 1)
                {
                    aw = AWindowSetSource.Windows[iWindowCounter];
                }
                else
                {
                    aw = AWindowSetSource.Windows[AWindowSetSource.Windows.Count - 1];
                }

                SyncWindowObject(aw, AWTarget, AWindowSetTarget, Context);
                iWindowCounter++;
            }
        }

        /// <summary>
        /// Syncs one window's questions, grille app, grille pattern and glass from a source window,
        /// then recurses into sub-units paired by SubUnitName. Questions from all groups are
        /// flattened into one list for each side so the library can map across groups. Sub-units
        /// get their questions synced, but the grille, glass and redraw steps are skipped for them.
        /// </summary>
        public static void SyncWindowObject(AWindow SourceWindow, AWindow TargetWindow, AWindowset TargetWindowSet, SynchronizationContext Context)
        {
            QuestionList sourceQuestions = new QuestionList();
            foreach (QuestionGroup oAQG in SourceWindow.QuestionGroups)
            {
                sourceQuestions.AddRange(oAQG.Questions);
            }

            QuestionList targetQuestions = new QuestionList();

            foreach (QuestionGroup oWQG in TargetWindow.QuestionGroups)
            {
                targetQuestions.AddRange(oWQG.Questions);
            }

            OverrideMappingQuestionParameters oOverrideMappingQuestionParameters = new OverrideMappingQuestionParameters();
            oOverrideMappingQuestionParameters.QuestionOrDimensionLevel = QuestionOrDimensionLevel.WindowQuestion;
            oOverrideMappingQuestionParameters.SynchronizationContext = Context;
            oOverrideMappingQuestionParameters.SourceQuestions = sourceQuestions;
            oOverrideMappingQuestionParameters.TargetQuestions = targetQuestions;
            oOverrideMappingQuestionParameters.SourceWindow = SourceWindow;
            oOverrideMappingQuestionParameters.TargetWindow = TargetWindow;
            // The library object is reached through the source window's own set and group, so the
            // source group's library decides the mapping.
            SourceWindow.ParentWindowset.ParentWindowGroup.LibraryObject.GetOverrideQuestionsMapping(oOverrideMappingQuestionParameters);

            Dictionary<Question, List<Question>> questionMatches = oOverrideMappingQuestionParameters.OverrideMappings;

            // Group mappings pair a source group's backend name with a target group's backend
            // name, letting a renamed group still receive its questions.
            Dictionary<string, string> questionGroupMatches = oOverrideMappingQuestionParameters.OverrideGroupMappings;

            foreach (QuestionGroup oAQG in SourceWindow.QuestionGroups)
            {
                foreach (QuestionGroup oWQG in TargetWindow.QuestionGroups)
                {
                    // There is no break after a match, so a source group feeds every target group
                    // that either shares its name or is its mapped target.
                    if (oAQG.BackendName == oWQG.BackendName || (questionGroupMatches.ContainsKey(oAQG.BackendName) && questionGroupMatches[oAQG.BackendName] == oWQG.BackendName))
                    {
                        foreach (Question oAWQ in oAQG.Questions)
                        {
                            if (questionMatches.ContainsKey(oAWQ))
                            {
                                foreach (Question oTargetQuestion in questionMatches[oAWQ])
                                {
                                    // A mapped target is used only if it lives in the target group
                                    // currently paired with this source group; mapped questions in
                                    // other groups are skipped here.
                                    Question oWQ = oWQG.Questions[oTargetQuestion.BackendName];
                                    if (oWQ != null)
                                    {
                                        OverrideMappingQuestionAnswerParameters oOverrideMappingQuestionAnswerParameters = new OverrideMappingQuestionAnswerParameters();
                                        oOverrideMappingQuestionAnswerParameters.PerformSynchronization = true;
                                        oOverrideMappingQuestionAnswerParameters.QuestionOrDimensionLevel = QuestionOrDimensionLevel.WindowQuestion;
                                        oOverrideMappingQuestionAnswerParameters.SynchronizationContext = Context;
                                        oOverrideMappingQuestionAnswerParameters.SourceWindow = SourceWindow;
                                        oOverrideMappingQuestionAnswerParameters.TargetWindow = TargetWindow;
                                        oOverrideMappingQuestionAnswerParameters.SourceQuestion = oAWQ;
                                        oOverrideMappingQuestionAnswerParameters.TargetQuestion = oWQ;
                                        SourceWindow.ParentWindowset.ParentWindowGroup.LibraryObject.GetOverrideQuestionAnswerMapping(oOverrideMappingQuestionAnswerParameters);
                                        if (oOverrideMappingQuestionAnswerParameters.PerformSynchronization)
                                        {
                                            // This route switches on the source question's type
                                            // and does not compare it with the target's type.
                                            switch (oAWQ.QuestionType)
                                            {
                                                case QuestionTypes.MultiChoiceNumeric:
                                                case QuestionTypes.MultiChoiceText:
                                                    if (oOverrideMappingQuestionAnswerParameters.Answer != null)
                                                    {
                                                        oWQ.CurrentAnswer = oOverrideMappingQuestionAnswerParameters.Answer;
                                                        oWQ.CurrentFloatValue = oOverrideMappingQuestionAnswerParameters.Answer.FloatValue;
                                                    }
                                                    else if (oAWQ.CurrentAnswer != null)
                                                    {
                                                        foreach (Answer oWQAnswer in oWQ.Answers)
                                                        {
                                                            if (oWQAnswer.BackendName == oAWQ.CurrentAnswer.BackendName)
                                                            {
                                                                // Hidden target answers are accepted only during a
                                                                // global series change; otherwise a matching but
                                                                // hidden answer is passed over and the search
                                                                // continues.
                                                                if (oWQAnswer.Visible || Context == SynchronizationContext.GlobalSeriesChange)
                                                                {
                                                                    oWQ.CurrentAnswer = oWQAnswer;
                                                                    break;
                                                                }
                                                            }
                                                        }
                                                    }
                                                    break;
                                                case QuestionTypes.FreeNumeric:
                                                    // Free questions clear any chosen answer and take
                                                    // both the float and string values.
                                                    oWQ.CurrentAnswer = null;
                                                    oWQ.CurrentFloatValue = oAWQ.CurrentFloatValue;
                                                    oWQ.CurrentStringValue = oAWQ.CurrentStringValue;
                                                    break;
                                                case QuestionTypes.FreeText:
                                                    oWQ.CurrentAnswer = null;
                                                    oWQ.CurrentFloatValue = oAWQ.CurrentFloatValue;
                                                    oWQ.CurrentStringValue = oAWQ.CurrentStringValue;
                                                    break;
                                            }
                                            // Copied whenever the library did not veto, even if no
                                            // answer could be matched.
                                            oWQ.AnsweredBy = oAWQ.AnsweredBy;
                                        }
                                    }
                                }
                            }
                            else
                            {
                                // Unmapped questions match the first target in the group with the
                                // same name, ignoring case, and SyncOnSeriesChange set.
                                foreach (Question oWQ in oWQG.Questions)
                                {
                                    if (oWQ.BackendName.ToLower() == oAWQ.BackendName.ToLower() && oWQ.SyncOnSeriesChange)
                                    {
                                        OverrideMappingQuestionAnswerParameters oOverrideMappingQuestionAnswerParameters = new OverrideMappingQuestionAnswerParameters();
                                        oOverrideMappingQuestionAnswerParameters.QuestionOrDimensionLevel = QuestionOrDimensionLevel.WindowQuestion;
                                        oOverrideMappingQuestionAnswerParameters.SynchronizationContext = Context;
                                        oOverrideMappingQuestionAnswerParameters.PerformSynchronization = true;
                                        oOverrideMappingQuestionAnswerParameters.SourceWindow = SourceWindow;
                                        oOverrideMappingQuestionAnswerParameters.TargetWindow = TargetWindow;
                                        oOverrideMappingQuestionAnswerParameters.SourceQuestion = oAWQ;
                                        oOverrideMappingQuestionAnswerParameters.TargetQuestion = oWQ;
                                        SourceWindow.ParentWindowset.ParentWindowGroup.LibraryObject.GetOverrideQuestionAnswerMapping(oOverrideMappingQuestionAnswerParameters);
                                        // A veto ends the search for this source question without
                                        // trying other targets.
                                        if (!oOverrideMappingQuestionAnswerParameters.PerformSynchronization)
                                        {
                                            break;
                                        }
                                        switch (oAWQ.QuestionType)
                                        {
                                            case QuestionTypes.MultiChoiceNumeric:
                                            case QuestionTypes.MultiChoiceText:
                                                if (oOverrideMappingQuestionAnswerParameters.Answer != null)
                                                {
                                                    oWQ.CurrentAnswer = oOverrideMappingQuestionAnswerParameters.Answer;
                                                    oWQ.CurrentFloatValue = oOverrideMappingQuestionAnswerParameters.Answer.FloatValue;
                                                }
                                                else if (oAWQ.CurrentAnswer != null)
                                                {
                                                    foreach (Answer oWQAnswer in oWQ.Answers)
                                                    {
                                                        if (oWQAnswer.BackendName == oAWQ.CurrentAnswer.BackendName)
                                                        {
                                                            if (oWQAnswer.Visible || Context == SynchronizationContext.GlobalSeriesChange)
                                                            {
                                                                oWQ.CurrentAnswer = oWQAnswer;
                                                                break;
                                                            }
                                                        }
                                                    }
                                                }
                                                break;
                                            case QuestionTypes.FreeNumeric:
                                                oWQ.CurrentAnswer = null;
                                                oWQ.CurrentFloatValue = oAWQ.CurrentFloatValue;
                                                oWQ.CurrentStringValue = oAWQ.CurrentStringValue;
                                                break;
                                            case QuestionTypes.FreeText:
                                                oWQ.CurrentAnswer = null;
                                                oWQ.CurrentFloatValue = oAWQ.CurrentFloatValue;
                                                oWQ.CurrentStringValue = oAWQ.CurrentStringValue;
                                                break;
                                        }
                                        oWQ.AnsweredBy = oAWQ.AnsweredBy;
                                        break;
                                    }
                                }
                            }
                        }
                    }
                }
            }

            // Changes are recorded and the whole target set is refilled before the redraw.
            // Sub-units are not redrawn on their own.
            TargetWindow.TrackQuestionChange();
            TargetWindowSet.FillWindows();
            if (!TargetWindow.IsSubUnit)
            {
                TargetWindow.DrawMe();
            }

            // Every pair of sub-units with equal names is synced recursively, so duplicate names
            // lead to more than one sync.
            foreach (AWindow oAW in SourceWindow.SubUnits)
            {
                foreach (AWindow oWin in TargetWindow.SubUnits)
                {
                    if (oAW.SubUnitName == oWin.SubUnitName)
                    {
                        SyncWindowObject(oAW, oWin, TargetWindowSet, Context);
                    }
                }
            }

            // Grille apps are synced only on top-level windows, and only when the target offers an
            // app with the same GAI.
            if (SourceWindow.Grilleapp != null && !TargetWindow.IsSubUnit)
            {
                //after setting the steps for each grille (SetupSteps()), there may be grid positions set by questions you set in GainAttrs in your library, which will not be sync.
                bool gaMatched = false;
                foreach (AGrilleApp oGA in TargetWindow.AllGrilleApps)
                {
                    if (oGA.GAI == SourceWindow.Grilleapp.GAI)
                    {
                        gaMatched = true;
                        break;
                    }
                }

                if (gaMatched)
                {
                    TargetWindow.Grilleapp = TargetWindow.GetGrilleApp(SourceWindow.Grilleapp.GAI);
                    if (TargetWindow.Grilleapp != null)
                    {
                        TargetWindow.GrilleEngine.ApplyGrilleAppToWindow(TargetWindow, TargetWindow.Grilleapp);

                        // A separate mapping request is made for grille app questions, tagged with
                        // the grille type level.
                        OverrideMappingQuestionParameters oOverrideMappingQuestionParameters1 = new OverrideMappingQuestionParameters();
                        oOverrideMappingQuestionParameters1.QuestionOrDimensionLevel = QuestionOrDimensionLevel.GrilleTypeQuestion;
                        oOverrideMappingQuestionParameters1.SynchronizationContext = Context;
                        oOverrideMappingQuestionParameters1.SourceWindow = SourceWindow;
                        oOverrideMappingQuestionParameters1.TargetWindow = TargetWindow;
                        oOverrideMappingQuestionParameters1.SourceQuestions = SourceWindow.Grilleapp.Questions;
                        oOverrideMappingQuestionParameters1.TargetQuestions = TargetWindow.Grilleapp.Questions;
                        SourceWindow.ParentWindowset.ParentWindowGroup.LibraryObject.GetOverrideQuestionsMapping(oOverrideMappingQuestionParameters1);

                        // The question map for window questions is no longer needed past this
                        // point, so the variable is reused for the grille app's map.
                        questionMatches = oOverrideMappingQuestionParameters1.OverrideMappings;

                        foreach (Question oAWQ in SourceWindow.Grilleapp.Questions)
                        {
                            if (questionMatches.ContainsKey(oAWQ))
                            {
                                foreach (Question oTargetQuestion in questionMatches[oAWQ])
                                {
                                    Question oWQ = TargetWindow.Grilleapp.Questions[oTargetQuestion.BackendName];
                                    if (oWQ != null)
                                    {
                                        OverrideMappingQuestionAnswerParameters oOverrideMappingQuestionAnswerParameters = new OverrideMappingQuestionAnswerParameters();
                                        oOverrideMappingQuestionAnswerParameters.PerformSynchronization = true;
                                        oOverrideMappingQuestionAnswerParameters.QuestionOrDimensionLevel = QuestionOrDimensionLevel.GrilleTypeQuestion;
                                        oOverrideMappingQuestionAnswerParameters.SynchronizationContext = Context;
                                        oOverrideMappingQuestionAnswerParameters.SourceWindow = SourceWindow;
                                        oOverrideMappingQuestionAnswerParameters.TargetWindow = TargetWindow;
                                        oOverrideMappingQuestionAnswerParameters.SourceQuestion = oAWQ;
                                        oOverrideMappingQuestionAnswerParameters.TargetQuestion = oWQ;
                                        SourceWindow.ParentWindowset.ParentWindowGroup.LibraryObject.GetOverrideQuestionAnswerMapping(oOverrideMappingQuestionAnswerParameters);
                                        // On the mapped route the types must match. When the
                                        // library supplies an answer, it is applied for any
                                        // question type before the per-type copy is considered.
                                        if (oWQ.QuestionType == oAWQ.QuestionType && oOverrideMappingQuestionAnswerParameters.PerformSynchronization)
                                        {
                                            if (oOverrideMappingQuestionAnswerParameters.Answer != null)
                                            {
                                                oWQ.CurrentAnswer = oOverrideMappingQuestionAnswerParameters.Answer;
                                                oWQ.CurrentFloatValue = oOverrideMappingQuestionAnswerParameters.Answer.FloatValue;
                                            }
                                            else
                                            {
                                                switch (oWQ.QuestionType)
                                                {
                                                    case QuestionTypes.MultiChoiceNumeric:
                                                        if (oAWQ.CurrentAnswer != null)
                                                        {
                                                            foreach (Answer oAnswer in oWQ.Answers)
                                                            {
                                                                if (oAnswer.BackendName == oAWQ.CurrentAnswer.BackendName)
                                                                {
                                                                    oWQ.CurrentAnswer = oAnswer;
                                                                    break;
                                                                }
                                                            }
                                                        }
                                                        break;
                                                    case QuestionTypes.MultiChoiceText:
                                                        if (oAWQ.CurrentAnswer != null)
                                                        {
                                                            foreach (Answer oAnswer in oWQ.Answers)
                                                            {
                                                                if (oAnswer.BackendName == oAWQ.CurrentAnswer.BackendName)
                                                                {
                                                                    oWQ.CurrentAnswer = oAnswer;
                                                                    break;
                                                                }
                                                            }
                                                        }
                                                        break;
                                                    case QuestionTypes.FreeNumeric:
                                                        oWQ.CurrentFloatValue = oAWQ.CurrentFloatValue;
                                                        break;
                                                    case QuestionTypes.FreeText:
                                                        oWQ.CurrentStringValue = oAWQ.CurrentStringValue;
                                                        break;
                                                }
                                            }
                                            // AnsweredBy follows the source for every mapped pair
                                            // that was not vetoed and has matching types.
                                            oWQ.AnsweredBy = oAWQ.AnsweredBy;
                                        }
                                    }
                                }
                            }
                            else
                            {
                                // Unmapped app questions match the first target with the same
                                // case-sensitive name and SyncOnSeriesChange set.
                                foreach (Question oWQ in TargetWindow.Grilleapp.Questions)
                                {
                                    if (oWQ.BackendName == oAWQ.BackendName && oWQ.SyncOnSeriesChange)
                                    {
                                        OverrideMappingQuestionAnswerParameters oOverrideMappingQuestionAnswerParameters = new OverrideMappingQuestionAnswerParameters();
                                        oOverrideMappingQuestionAnswerParameters.QuestionOrDimensionLevel = QuestionOrDimensionLevel.GrilleTypeQuestion;
                                        oOverrideMappingQuestionAnswerParameters.SynchronizationContext = Context;
                                        oOverrideMappingQuestionAnswerParameters.PerformSynchronization = true;
                                        oOverrideMappingQuestionAnswerParameters.SourceWindow = SourceWindow;
                                        oOverrideMappingQuestionAnswerParameters.TargetWindow = TargetWindow;
                                        oOverrideMappingQuestionAnswerParameters.SourceQuestion = oAWQ;
                                        oOverrideMappingQuestionAnswerParameters.TargetQuestion = oWQ;
                                        SourceWindow.ParentWindowset.ParentWindowGroup.LibraryObject.GetOverrideQuestionAnswerMapping(oOverrideMappingQuestionAnswerParameters);
                                        if (oWQ.QuestionType != oAWQ.QuestionType || !oOverrideMappingQuestionAnswerParameters.PerformSynchronization)
                                        {
                                            break;
                                        }
                                        if (oOverrideMappingQuestionAnswerParameters.Answer != null)
                                        {
                                            oWQ.CurrentAnswer = oOverrideMappingQuestionAnswerParameters.Answer;
                                            oWQ.CurrentFloatValue = oOverrideMappingQuestionAnswerParameters.Answer.FloatValue;
                                        }
                                        else
                                        {
                                            switch (oWQ.QuestionType)
                                            {
                                                case QuestionTypes.MultiChoiceNumeric:
                                                    if (oAWQ.CurrentAnswer == null)
                                                    {
                                                        break;
                                                    }
                                                    foreach (Answer oAnswer in oWQ.Answers)
                                                    {
                                                        if (oAnswer.BackendName == oAWQ.CurrentAnswer.BackendName)
                                                        {
                                                            oWQ.CurrentAnswer = oAnswer;
                                                            break;
                                                        }
                                                    }
                                                    break;
                                                case QuestionTypes.MultiChoiceText:
                                                    if (oAWQ.CurrentAnswer == null)
                                                    {
                                                        break;
                                                    }
                                                    foreach (Answer oAnswer in oWQ.Answers)
                                                    {
                                                        if (oAnswer.BackendName == oAWQ.CurrentAnswer.BackendName)
                                                        {
                                                            oWQ.CurrentAnswer = oAnswer;
                                                            break;
                                                        }
                                                    }
                                                    break;
                                                case QuestionTypes.FreeNumeric:
                                                    oWQ.CurrentFloatValue = oAWQ.CurrentFloatValue;
                                                    break;
                                                case QuestionTypes.FreeText:
                                                    oWQ.CurrentStringValue = oAWQ.CurrentStringValue;
                                                    break;
                                            }
                                        }
                                        oWQ.AnsweredBy = oAWQ.AnsweredBy;
                                        break;
                                    }
                                }
                            }
                        }
                        // Called once after all app questions are set.
                        TargetWindow.GrilleAppChange();
                    }
                }
            }

            // Grille patterns are synced on top-level windows only and only when the target offers
            // a pattern with the same GPI.
            if (SourceWindow.Grillepattern != null && !TargetWindow.IsSubUnit)
            {
                //after setting the steps for each grille (SetupSteps()), there may be grid positions set by questions you set in GainAttrs in your library, which will not be sync.
                bool gpMatched = false;
                foreach (AGrillePattern oGP in TargetWindow.AllGrillePatterns)
                {
                    if (oGP.GPI == SourceWindow.Grillepattern.GPI)
                    {
                        gpMatched = true;
                        break;
                    }
                }

                if (gpMatched)
                {
                    TargetWindow.Grillepattern = TargetWindow.GetGrillePattern(SourceWindow.Grillepattern.GPI);
                    if (TargetWindow.Grillepattern != null)
                    {
                        TargetWindow.GrilleEngine.ApplyGrillePatternToWindow(TargetWindow, TargetWindow.Grillepattern);
                        // A mapping request at the grille pattern level. Pattern answers are then
                        // recorded through the pattern's TrackQuestionChange instead of by direct
                        // assignment.
                        OverrideMappingQuestionParameters oOverrideMappingQuestionParameters1 = new OverrideMappingQuestionParameters();
                        oOverrideMappingQuestionParameters1.QuestionOrDimensionLevel = QuestionOrDimensionLevel.GrillePatternQuestion;
                        oOverrideMappingQuestionParameters1.SynchronizationContext = Context;
                        oOverrideMappingQuestionParameters1.SourceWindow = SourceWindow;
                        oOverrideMappingQuestionParameters1.TargetWindow = TargetWindow;
                        oOverrideMappingQuestionParameters1.SourceQuestions = SourceWindow.Grillepattern.Questions;
                        oOverrideMappingQuestionParameters1.TargetQuestions = TargetWindow.Grillepattern.Questions;
                        SourceWindow.ParentWindowset.ParentWindowGroup.LibraryObject.GetOverrideQuestionsMapping(oOverrideMappingQuestionParameters1);

                        questionMatches = oOverrideMappingQuestionParameters1.OverrideMappings;
                        foreach (Question oAWQ in SourceWindow.Grillepattern.Questions)
                        {
                            if (questionMatches.ContainsKey(oAWQ))
                            {
                                foreach (Question oTargetQuestion in questionMatches[oAWQ])
                                {
                                    Question oWQ = TargetWindow.Grillepattern.Questions[oTargetQuestion.BackendName];
                                    if (oWQ != null)
                                    {
                                        OverrideMappingQuestionAnswerParameters oOverrideMappingQuestionAnswerParameters = new OverrideMappingQuestionAnswerParameters();
                                        oOverrideMappingQuestionAnswerParameters.PerformSynchronization = true;
                                        oOverrideMappingQuestionAnswerParameters.QuestionOrDimensionLevel = QuestionOrDimensionLevel.GrillePatternQuestion;
                                        oOverrideMappingQuestionAnswerParameters.SynchronizationContext = Context;
                                        oOverrideMappingQuestionAnswerParameters.SourceWindow = SourceWindow;
                                        oOverrideMappingQuestionAnswerParameters.TargetWindow = TargetWindow;
                                        oOverrideMappingQuestionAnswerParameters.SourceQuestion = oAWQ;
                                        oOverrideMappingQuestionAnswerParameters.TargetQuestion = oWQ;
                                        SourceWindow.ParentWindowset.ParentWindowGroup.LibraryObject.GetOverrideQuestionAnswerMapping(oOverrideMappingQuestionAnswerParameters);
                                        if (oWQ.QuestionType == oAWQ.QuestionType && oOverrideMappingQuestionAnswerParameters.PerformSynchronization)
                                        {
                                            if (oOverrideMappingQuestionAnswerParameters.Answer != null)
                                            {
                                                // A library-supplied answer is recorded with the
                                                // source's AnsweredBy, whatever the question type.
                                                TargetWindow.Grillepattern.TrackQuestionChange(oWQ, oOverrideMappingQuestionAnswerParameters.Answer, ((AnsweredBy)oAWQ.AnsweredBy));
                                            }
                                            else
                                            {
                                                switch (oWQ.QuestionType)
                                                {
                                                    case QuestionTypes.MultiChoiceNumeric:
                                                        if (oAWQ.CurrentAnswer == null)
                                                        {
                                                            break;
                                                        }
                                                        foreach (Answer oAnswer in oWQ.Answers)
                                                        {
                                                            if (oAnswer.BackendName == oAWQ.CurrentAnswer.BackendName)
                                                            {
                                                                TargetWindow.Grillepattern.TrackQuestionChange(oWQ, oAnswer, ((AnsweredBy)oAWQ.AnsweredBy));
                                                                break;
                                                            }
                                                        }
                                                        break;
                                                    case QuestionTypes.MultiChoiceText:
                                                        if (oAWQ.CurrentAnswer == null)
                                                        {
                                                            break;
                                                        }
                                                        foreach (Answer oAnswer in oWQ.Answers)
                                                        {
                                                            if (oAnswer.BackendName == oAWQ.CurrentAnswer.BackendName)
                                                            {
                                                                TargetWindow.Grillepattern.TrackQuestionChange(oWQ, oAnswer, ((AnsweredBy)oAWQ.AnsweredBy));
                                                                break;
                                                            }
                                                        }
                                                        break;
                                                    case QuestionTypes.FreeNumeric:
                                                        TargetWindow.Grillepattern.TrackQuestionChange(oWQ, oAWQ.CurrentFloatValue, ((AnsweredBy)oAWQ.AnsweredBy));
                                                        break;
                                                    case QuestionTypes.FreeText:
                                                        TargetWindow.Grillepattern.TrackQuestionChange(oWQ, oAWQ.CurrentStringValue, ((AnsweredBy)oAWQ.AnsweredBy));
                                                        break;
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                            else
                            {
                                // Unmapped pattern questions match the first target with the same
                                // case-sensitive name and SyncOnSeriesChange set; the break ends
                                // the search after it.
                                foreach (Question oWQ in TargetWindow.Grillepattern.Questions)
                                {
                                    if (oWQ.BackendName == oAWQ.BackendName && oWQ.SyncOnSeriesChange)
                                    {
                                        OverrideMappingQuestionAnswerParameters oOverrideMappingQuestionAnswerParameters = new OverrideMappingQuestionAnswerParameters();
                                        oOverrideMappingQuestionAnswerParameters.PerformSynchronization = true;
                                        oOverrideMappingQuestionAnswerParameters.QuestionOrDimensionLevel = QuestionOrDimensionLevel.GrillePatternQuestion;
                                        oOverrideMappingQuestionAnswerParameters.SynchronizationContext = Context;
                                        oOverrideMappingQuestionAnswerParameters.SourceWindow = SourceWindow;
                                        oOverrideMappingQuestionAnswerParameters.TargetWindow = TargetWindow;
                                        oOverrideMappingQuestionAnswerParameters.SourceQuestion = oAWQ;
                                        oOverrideMappingQuestionAnswerParameters.TargetQuestion = oWQ;
                                        SourceWindow.ParentWindowset.ParentWindowGroup.LibraryObject.GetOverrideQuestionAnswerMapping(oOverrideMappingQuestionAnswerParameters);
                                        if (oWQ.QuestionType != oAWQ.QuestionType || !oOverrideMappingQuestionAnswerParameters.PerformSynchronization)
                                        {
                                            break;
                                        }
                                        if (oOverrideMappingQuestionAnswerParameters.Answer != null)
                                        {
                                            TargetWindow.Grillepattern.TrackQuestionChange(oWQ, oOverrideMappingQuestionAnswerParameters.Answer, ((AnsweredBy)oAWQ.AnsweredBy));
                                        }
                                        else
                                        {
                                            switch (oWQ.QuestionType)
                                            {
                                                case QuestionTypes.MultiChoiceNumeric:
                                                    if (oAWQ.CurrentAnswer == null)
                                                    {
                                                        break;
                                                    }
                                                    foreach (Answer oAnswer in oWQ.Answers)
                                                    {
                                                        if (oAnswer.BackendName == oAWQ.CurrentAnswer.BackendName)
                                                        {
                                                            TargetWindow.Grillepattern.TrackQuestionChange(oWQ, oAnswer, ((AnsweredBy)oAWQ.AnsweredBy));
                                                            break;
                                                        }
                                                    }
                                                    break;
                                                case QuestionTypes.MultiChoiceText:
                                                    if (oAWQ.CurrentAnswer == null)
                                                    {
                                                        break;
                                                    }
                                                    foreach (Answer oAnswer in oWQ.Answers)
                                                    {
                                                        if (oAnswer.BackendName == oAWQ.CurrentAnswer.BackendName)
                                                        {
                                                            TargetWindow.Grillepattern.TrackQuestionChange(oWQ, oAnswer, ((AnsweredBy)oAWQ.AnsweredBy));
                                                            break;
                                                        }
                                                    }
                                                    break;
                                                case QuestionTypes.FreeNumeric:
                                                    TargetWindow.Grillepattern.TrackQuestionChange(oWQ, oAWQ.CurrentFloatValue, ((AnsweredBy)oAWQ.AnsweredBy));
                                                    break;
                                                case QuestionTypes.FreeText:
                                                    TargetWindow.Grillepattern.TrackQuestionChange(oWQ, oAWQ.CurrentStringValue, ((AnsweredBy)oAWQ.AnsweredBy));
                                                    break;
                                            }
                                        }
                                        break;
                                    }
                                }
                            }
                        }
                        // After pattern questions are set, the grille engine, when present,
                        // rebuilds its steps and reapplies grilles.
                        TargetWindow.GrillePatternChange();
                        if (TargetWindow.GrilleEngine != null)
                        {
                            TargetWindow.GrilleEngine.SetupSteps();
                            TargetWindow.GrilleEngine.ApplyGrilles();
                        }
                    }
                }
            }
            // Glass entries are paired by position for top-level windows. Extra source entries
            // beyond the target's count are skipped, and extra target entries are left untouched.
            int iGlassCounter = 0;
            if (!TargetWindow.IsSubUnit)
            {
                foreach (Glass AWGs in SourceWindow.glass)
                {
                    if (iGlassCounter < TargetWindow.glass.Count)
                    {
                        Glass oWGs = TargetWindow.glass[iGlassCounter];
                        // Each glass pair gets its own mapping request at the glass question
                        // level.
                        OverrideMappingQuestionParameters oOverrideMappingQuestionParameters1 = new OverrideMappingQuestionParameters();
                        oOverrideMappingQuestionParameters1.QuestionOrDimensionLevel = QuestionOrDimensionLevel.GlassQuestion;
                        oOverrideMappingQuestionParameters1.SynchronizationContext = Context;
                        oOverrideMappingQuestionParameters1.SourceWindow = SourceWindow;
                        oOverrideMappingQuestionParameters1.TargetWindow = TargetWindow;
                        oOverrideMappingQuestionParameters1.SourceQuestions = AWGs.Questions;
                        oOverrideMappingQuestionParameters1.TargetQuestions = oWGs.Questions;
                        SourceWindow.ParentWindowset.ParentWindowGroup.LibraryObject.GetOverrideQuestionsMapping(oOverrideMappingQuestionParameters1);

                        questionMatches = oOverrideMappingQuestionParameters1.OverrideMappings;

                        foreach (Question oAWQ in AWGs.Questions)
                        {
                            if (questionMatches.ContainsKey(oAWQ))
                            {
                                foreach (Question oTargetQuestion in questionMatches[oAWQ])
                                {
                                    Question oWQ = oWGs.Questions[oTargetQuestion.BackendName];
                                    if (oWQ != null)
                                    {
                                        OverrideMappingQuestionAnswerParameters oOverrideMappingQuestionAnswerParameters = new OverrideMappingQuestionAnswerParameters();
                                        oOverrideMappingQuestionAnswerParameters.PerformSynchronization = true;
                                        oOverrideMappingQuestionAnswerParameters.QuestionOrDimensionLevel = QuestionOrDimensionLevel.GlassQuestion;
                                        oOverrideMappingQuestionAnswerParameters.SynchronizationContext = Context;
                                        oOverrideMappingQuestionAnswerParameters.SourceWindow = SourceWindow;
                                        oOverrideMappingQuestionAnswerParameters.TargetWindow = TargetWindow;
                                        oOverrideMappingQuestionAnswerParameters.SourceQuestion = oAWQ;
                                        oOverrideMappingQuestionAnswerParameters.TargetQuestion = oWQ;
                                        SourceWindow.ParentWindowset.ParentWindowGroup.LibraryObject.GetOverrideQuestionAnswerMapping(oOverrideMappingQuestionAnswerParameters);
                                        if (oOverrideMappingQuestionAnswerParameters.PerformSynchronization)
                                        {
                                            if (oOverrideMappingQuestionAnswerParameters.Answer != null)
                                            {
                                                oWQ.CurrentAnswer = oOverrideMappingQuestionAnswerParameters.Answer;
                                                oWQ.CurrentFloatValue = oOverrideMappingQuestionAnswerParameters.Answer.FloatValue;
                                            }
                                            else
                                            {
                                                switch (oAWQ.QuestionType)
                                                {
                                                    case QuestionTypes.MultiChoiceNumeric:
                                                    case QuestionTypes.MultiChoiceText:
                                                        if (oAWQ.CurrentAnswer != null)
                                                        {
                                                            foreach (Answer oWQAnswer in oWQ.Answers)
                                                            {
                                                                // Only visible target answers are chosen for glass
                                                                // questions; there is no exception for a global
                                                                // series change here.
                                                                if (oWQAnswer.BackendName == oAWQ.CurrentAnswer.BackendName && oWQAnswer.Visible)
                                                                {
                                                                    oWQ.CurrentAnswer = oWQAnswer;
                                                                    break;
                                                                }
                                                            }
                                                        }
                                                        break;
                                                    case QuestionTypes.FreeNumeric:
                                                        oWQ.CurrentAnswer = null;
                                                        oWQ.CurrentFloatValue = oAWQ.CurrentFloatValue;
                                                        oWQ.CurrentStringValue = oAWQ.CurrentStringValue;
                                                        break;
                                                    case QuestionTypes.FreeText:
                                                        oWQ.CurrentAnswer = null;
                                                        oWQ.CurrentFloatValue = oAWQ.CurrentFloatValue;
                                                        oWQ.CurrentStringValue = oAWQ.CurrentStringValue;
                                                        break;
                                                }
                                            }
                                            oWQ.AnsweredBy = oAWQ.AnsweredBy;
                                        }
                                    }
                                }
                            }
                            else
                            {
                                // Unmapped glass questions match the first target with the same
                                // name, ignoring case, and SyncOnSeriesChange set.
                                foreach (Question oWQ in oWGs.Questions)
                                {
                                    if (oWQ.BackendName.ToLower() == oAWQ.BackendName.ToLower() && oWQ.SyncOnSeriesChange)
                                    {
                                        OverrideMappingQuestionAnswerParameters oOverrideMappingQuestionAnswerParameters = new OverrideMappingQuestionAnswerParameters();
                                        oOverrideMappingQuestionAnswerParameters.QuestionOrDimensionLevel = QuestionOrDimensionLevel.GlassQuestion;
                                        oOverrideMappingQuestionAnswerParameters.SynchronizationContext = Context;
                                        oOverrideMappingQuestionAnswerParameters.PerformSynchronization = true;
                                        oOverrideMappingQuestionAnswerParameters.SourceWindow = SourceWindow;
                                        oOverrideMappingQuestionAnswerParameters.TargetWindow = TargetWindow;
                                        oOverrideMappingQuestionAnswerParameters.SourceQuestion = oAWQ;
                                        oOverrideMappingQuestionAnswerParameters.TargetQuestion = oWQ;
                                        SourceWindow.ParentWindowset.ParentWindowGroup.LibraryObject.GetOverrideQuestionAnswerMapping(oOverrideMappingQuestionAnswerParameters);
                                        if (!oOverrideMappingQuestionAnswerParameters.PerformSynchronization)
                                        {
                                            break;
                                        }
                                        if (oOverrideMappingQuestionAnswerParameters.Answer != null)
                                        {
                                            oWQ.CurrentAnswer = oOverrideMappingQuestionAnswerParameters.Answer;
                                            oWQ.CurrentFloatValue = oOverrideMappingQuestionAnswerParameters.Answer.FloatValue;
                                        }
                                        else
                                        {
                                            switch (oAWQ.QuestionType)
                                            {
                                                case QuestionTypes.MultiChoiceNumeric:
                                                case QuestionTypes.MultiChoiceText:
                                                    if (oAWQ.CurrentAnswer == null)
                                                    {
                                                        break;
                                                    }
                                                    foreach (Answer oWQAnswer in oWQ.Answers)
                                                    {
                                                        if (oWQAnswer.BackendName == oAWQ.CurrentAnswer.BackendName && oWQAnswer.Visible)
                                                        {
                                                            oWQ.CurrentAnswer = oWQAnswer;
                                                            break;
                                                        }
                                                    }
                                                    break;
                                                case QuestionTypes.FreeNumeric:
                                                    oWQ.CurrentAnswer = null;
                                                    oWQ.CurrentFloatValue = oAWQ.CurrentFloatValue;
                                                    oWQ.CurrentStringValue = oAWQ.CurrentStringValue;
                                                    break;
                                                case QuestionTypes.FreeText:
                                                    oWQ.CurrentAnswer = null;
                                                    oWQ.CurrentFloatValue = oAWQ.CurrentFloatValue;
                                                    oWQ.CurrentStringValue = oAWQ.CurrentStringValue;
                                                    break;
                                            }
                                        }
                                        oWQ.AnsweredBy = oAWQ.AnsweredBy;
                                        break;
                                    }
                                }
                            }
                        }
                    }
                    iGlassCounter++;
                }
            }
            // Records the question changes made by the grille and glass steps.
            TargetWindow.TrackQuestionChange();
        }

        /// <summary>
        /// Copies window dimensions position by position, but only when both sets have the same
        /// number of windows; otherwise nothing happens. Free width and height values are also
        /// pushed through SetWindowWidth or SetWindowHeight on the set. Choice dimensions are
        /// matched by value within tolerance, then by backend name for non-size dimensions, then by
        /// the custom size answer. Each window also takes the source window's StickyWidth.
        /// </summary>
        private static void SyncWindowDimensions(AWindowset AWindowSetSource, AWindowset AWindowSetTarget, bool AllSync, string CustomDimensionNameWidth, string CustomDimensionNameHeight)
        {
            if (AWindowSetTarget.Windows.Count != AWindowSetSource.Windows.Count)
            {
                return;
            }

            //Check for dimension values to SYNC
            for (int iWindowCounter = 0; iWindowCounter < AWindowSetTarget.Windows.Count; iWindowCounter++)
            {
                AWindow AWTarget = AWindowSetTarget.Windows[iWindowCounter];
                AWindow aw;
                if (iWindowCounter < AWindowSetSource.Windows.Count)
                {
                    aw = AWindowSetSource.Windows[iWindowCounter];
                }
                else
                {
                    aw = AWindowSetSource.Windows[AWindowSetSource.Windows.Count - 1];
                }

                // Each window's facing is copied only when neither set is marked DoNotChange.
                if (AWindowSetTarget.Facing != FacingTypes.DoNotChange && AWindowSetSource.Facing != FacingTypes.DoNotChange)
                {
                    AWTarget.Facing = aw.Facing;
                }

                // True when the two windows share a window type. Windows of different types still
                // sync their width dimensions.
                bool bSameType = !(AWTarget.WindowType != aw.WindowType);
                foreach (Dimension oDimTarget in AWTarget.Dimensions)
                {
                    if (bSameType || oDimTarget.MeasurementKind == MeasurementTypes.Width || oDimTarget.MeasurementKind == MeasurementTypes.Width)
                    {
                        if (oDimTarget.Visible)
                        {
                            // The source dimension is found by the target's backend name. Both
                            // must be visible, so a hidden dimension on either side is not synced.
                            Dimension oDimSource = aw.Dimensions[oDimTarget.BackendName];
                            if (oDimSource != null && oDimSource.Visible)
                            {
                                switch (oDimTarget.QuestionType)
                                {
                                    case QuestionTypes.FreeNumeric:
                                        {
                                            if (oDimTarget.MeasurementKind == MeasurementTypes.Width || oDimTarget.MeasurementKind == MeasurementTypes.Height)
                                            {
                                                AWTarget.TrackDimensionChange(oDimTarget, oDimSource.Value, oDimSource.AnsweredBy);

                                                if (oDimTarget.MeasurementKind == MeasurementTypes.Width)
                                                {
                                                    // Windows in the first half of the set count as
                                                    // left. Count / 2 uses integer division: with 4
                                                    // windows the first two are left, and with 3 windows
                                                    // only the first is.
                                                    bool isLeft = (iWindowCounter + 1 <= AWindowSetTarget.Windows.Count / 2);
                                                    // Besides recording the dimension, the set applies
                                                    // the new width to this window so neighbouring
                                                    // windows can adjust.
                                                    AWindowSetTarget.SetWindowWidth(AWTarget.ID, oDimSource.Value, isLeft, false, oDimSource.AnsweredBy);
                                                }
                                                else
                                                {
                                                    AWindowSetTarget.SetWindowHeight(AWTarget.ID, oDimSource.Value, oDimSource.AnsweredBy);
                                                }
                                            }
                                            else
                                            {
                                                AWTarget.TrackDimensionChange(oDimTarget, oDimSource.Value, oDimSource.AnsweredBy);
                                            }
                                            // AnsweredBy is forced to the source's only for the
                                            // same window set or when the source Value is not -1.
                                            if (AWindowSetTarget.WSID == AWindowSetSource.WSID || oDimSource.Value != -1)
                                            {
                                                oDimTarget.AnsweredBy = oDimSource.AnsweredBy;
                                            }
                                        }
                                        break;
                                    case QuestionTypes.MultiChoiceNumeric:
                                        {
                                            bool bFoundMatch = false;

                                            if (oDimSource.CurrentAnswer != null)
                                            {
                                                // Candidates are target answers within the target's
                                                // CompareValueTolerance of the source's float value.
                                                // Visible candidates are preferred, then the one
                                                // with the same backend name, then the first with
                                                // the same display name, then the first candidate.
                                                AnswerList all = oDimTarget.Answers.FindAllByFloatValue(oDimSource.CurrentAnswer.FloatValue, oDimTarget.CompareValueTolerance);
                                                if (all.Count > 0)
                                                {
                                                    AnswerList visible = all.GetVisibleAnswers();  //find visible copies in collection first
                                                    if (visible.Count > 0)
                                                    {
                                                        all = visible;
                                                    }

                                                    Answer oFoundAnswer = all[0];
                                                    Answer oExactAnswer = all[oDimSource.CurrentAnswer.BackendName];  //1st match by backend
                                                    if (oExactAnswer != null)
                                                    {
                                                        oFoundAnswer = oExactAnswer;
                                                    }
                                                    else
                                                    {
                                                        foreach (Answer item in all)  //else match by displayname
                                                        {
                                                            if (item.DisplayName == oDimSource.CurrentAnswer.DisplayName)
                                                            {
                                                                oFoundAnswer = item;
                                                                break;
                                                            }
                                                        }
                                                    }

                                                    bFoundMatch = true;
                                                    AWTarget.TrackDimensionChange(oDimTarget, oFoundAnswer, oDimSource.AnsweredBy);
                                                }
                                            }

                                            if (!bFoundMatch)
                                            {
                                                // When no value matches, non-size dimensions fall
                                                // back to matching the source answer's backend name.
                                                if (oDimSource.CurrentAnswer != null && oDimSource.MeasurementKind != MeasurementTypes.Width && oDimSource.MeasurementKind != MeasurementTypes.Height)
                                                {
                                                    //match on answers, not on value
                                                    foreach (Answer oDimAnswer in oDimTarget.Answers)
                                                    {
                                                        if (oDimAnswer.BackendName == oDimSource.CurrentAnswer.BackendName)
                                                        {
                                                            bFoundMatch = true;
                                                            AWTarget.TrackDimensionChange(oDimTarget, oDimAnswer, oDimSource.AnsweredBy);
                                                            break;
                                                        }
                                                    }
                                                }

                                                // When the dimension is neither a width nor a
                                                // height, this loop finds nothing and the target
                                                // answer stays as it was.
                                                if (!bFoundMatch)
                                                {   //apply custom answer
                                                    foreach (Answer oDimAnswer in oDimTarget.Answers)
                                                    {
                                                        if (oDimTarget.MeasurementKind == MeasurementTypes.Width && oDimAnswer.BackendName.ToLower() == CustomDimensionNameWidth.ToLower() ||
                                                            oDimTarget.MeasurementKind == MeasurementTypes.Height && oDimAnswer.BackendName.ToLower() == CustomDimensionNameHeight.ToLower())
                                                        {   //for width/heights, only match on custom dims, don't match on 1st answer
                                                            bFoundMatch = true;
                                                            AWTarget.TrackDimensionChange(oDimTarget, oDimAnswer, oDimSource.AnsweredBy);
                                                            break;
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                        break;
                                }
                            }
                        }
                    }
                }
                // Copied for every window pair, even when no dimension matched.
                AWTarget.StickyWidth = aw.StickyWidth;
            }
        }

        /// <summary>
        /// Carries callout widths and heights across, but only when at least one is allowed and
        /// both sets have the same number of windows. GrowSize is forced on during the copy and
        /// restored to its old value afterwards. Windows are refilled after each kind of callout
        /// that actually applied.
        /// </summary>
        private static void SyncCalloutDimensions(AWindowset AWindowSetSource, AWindowset AWindowSetTarget, bool CanSyncCallWidth, bool CanSyncCallHeight, string CustomDimensionNameWidth, string CustomDimensionNameHeight)
        {
            if (!CanSyncCallWidth && !CanSyncCallHeight)
            {
                return;
            }

            if (AWindowSetTarget.Windows.Count != AWindowSetSource.Windows.Count)
            {
                return;
            }

            bool growSize = AWindowSetTarget.GrowSize;
            AWindowSetTarget.GrowSize = true; //turn on grow size so set method is not short circuited

            if (CanSyncCallWidth && SyncCalloutDimensions(AWindowSetSource, AWindowSetTarget, MeasurementTypes.Width, CustomDimensionNameWidth))
            {
                AWindowSetTarget.FillWindowsWrap();
            }

            if (CanSyncCallHeight && SyncCalloutDimensions(AWindowSetSource, AWindowSetTarget, MeasurementTypes.Height, CustomDimensionNameHeight))
            {
                AWindowSetTarget.FillWindowsWrap();
            }

            AWindowSetTarget.GrowSize = growSize;
        }

        /// <summary>
        /// Applies one callout of the given kind per window: the first visible multi-choice
        /// dimension of that kind whose source counterpart has an answer with the same display
        /// name, compared ignoring case. Height callouts are skipped for windows whose type differs
        /// from the source's. Returns true if any window changed, or if the single-window fallback
        /// below set a width.
        /// </summary>
        private static bool SyncCalloutDimensions(AWindowset AWindowSetSource, AWindowset AWindowSetTarget, MeasurementTypes CallType, string CustomDimensionName)
        {
            bool applied = false;

            //Check for dimension values to SYNC
            for (int iWindowCounter = 0; iWindowCounter < AWindowSetTarget.Windows.Count; iWindowCounter++)
            {
                AWindow AWTarget = AWindowSetTarget.Windows[iWindowCounter];
                // Safe to index by position because the caller already ensured both sets have the
                // same number of windows.
                AWindow aw = AWindowSetSource.Windows[iWindowCounter];
                if (CallType == MeasurementTypes.Height && AWTarget.WindowType != aw.WindowType)
                {
                    continue;
                }
                bool bApplied = false;
                foreach (Dimension oDimTarget in AWTarget.Dimensions)
                {
                    if (oDimTarget.Visible && oDimTarget.QuestionType == QuestionTypes.MultiChoiceNumeric && oDimTarget.MeasurementKind == CallType)
                    {
                        Dimension oDimSource = aw.Dimensions[oDimTarget.BackendName];
                        // A hidden source dimension is still usable when the source set has no
                        // Look. Missing dimensions, dimensions with no answer, and pairs whose
                        // type or measurement kind differ are skipped.
                        if (oDimSource == null || (!oDimSource.Visible && AWindowSetSource.Look == null) || oDimSource.CurrentAnswer == null || oDimSource.QuestionType != oDimTarget.QuestionType || oDimSource.MeasurementKind != oDimTarget.MeasurementKind)
                        {
                            continue;
                        }

                        //dimensions can have the same measurementtypes (e.g. transom height and mull height)
                        //only match on actual names if the question has same name on each window.  target shape may have different name than source shape
                        foreach (Answer oDimTargetAnswer in oDimTarget.Answers)
                        {
                            // string.Compare with ignoreCase true matches display names regardless
                            // of case. A target answer whose display name equals the custom name
                            // is never chosen.
                            if (oDimTargetAnswer.Visible && string.Compare(oDimTargetAnswer.DisplayName, oDimSource.CurrentAnswer.DisplayName, true) == 0
                                && string.Compare(oDimTargetAnswer.DisplayName, CustomDimensionName, true) != 0) //don't do anything about custom widths / heights. don't match call names as custom values
                            {
                                if (CallType == MeasurementTypes.Width)
                                {
                                    // For width callouts, the window's first width dimension is
                                    // also set to the callout answer's float value, so the actual
                                    // size follows the chosen callout.
                                    foreach (Dimension oDimension in AWTarget.Dimensions)
                                    {
                                        if (oDimension.MeasurementKind == MeasurementTypes.Width)
                                        {
                                            AWTarget.TrackDimensionChange(oDimension, oDimTargetAnswer.FloatValue, oDimTarget.AnsweredBy);
                                            break;
                                        }
                                    }
                                }

                                AWTarget.TrackDimensionChange(oDimTarget, oDimTargetAnswer, oDimTarget.AnsweredBy);
                                bApplied = true;
                                applied = true;
                                break;
                            }
                        }
                    }
                    // Once one callout applied on this window, its remaining dimensions are not
                    // checked.
                    if (bApplied)
                    {
                        break;
                    }
                }
            }

            //for unit definitions (spec width), agg spec only has callout increment in 1st window set and overall won't match with "1" thru "5" agg specs
            //exception: if this is the 2nd window set and the first one is the same size, sync the overall width as well
            if (!applied && CallType == MeasurementTypes.Width)
            {
                // The fallback uses the target's position in its own group. When the target is a
                // later one-window set and the source group's set at that position is as wide as
                // the one before it, the target's window is set to the width of the preceding set
                // in the target group, recorded as answered by the user.
                int index = AWindowSetTarget.ParentWindowGroup.WindowSets.IndexOf(AWindowSetTarget);
                if ((index > 0 || AWindowSetSource.ParentWindowGroup.WindowSets.Count < index + 1) && AWindowSetSource.ParentWindowGroup.WindowSets[index].Width == AWindowSetSource.ParentWindowGroup.WindowSets[index - 1].Width
                    && AWindowSetTarget.Windows.Count == 1)
                {
                    //now we need to update a construction dim and set the ws width
                    AWindowSetTarget.SetWindowWidth(AWindowSetTarget.Windows[0].ID, AWindowSetTarget.ParentWindowGroup.WindowSets[index - 1].Width, false, false, false, AnsweredBy.User);
                    applied = true;
                }
            }

            return applied;
        }

        /// <summary>
        /// Syncs wrapping questions between every source mull window group and every target mull
        /// window group of the two parent groups; each combination gets its own mapping request.
        /// Groups are paired by backend name, translated through the group mapping when present.
        /// Questions take the mapped route or an exact name lookup; neither route checks
        /// SyncOnSeriesChange.
        /// </summary>
        private static void SyncWrappingData(AWindowset sourceWindowSet, AWindowset targetWindowSet, SynchronizationContext context)
        {
            foreach (AMullWindowGroup sourceMullWindowGroup in sourceWindowSet.ParentWindowGroup.mullWindowGroups)
            {
                foreach (AMullWindowGroup targetMullWindowGroup in targetWindowSet.ParentWindowGroup.mullWindowGroups)
                {
                    // Questions from all wrapping groups are flattened into one list for each side
                    // so the library can map across groups.
                    QuestionList sourceQuestions = new QuestionList();
                    foreach (QuestionGroup oAQG in sourceMullWindowGroup.WrappingDLL.QuestionGroups)
                    {
                        sourceQuestions.AddRange(oAQG.Questions);
                    }

                    QuestionList targetQuestions = new QuestionList();

                    foreach (QuestionGroup oWQG in targetMullWindowGroup.WrappingDLL.QuestionGroups)
                    {
                        targetQuestions.AddRange(oWQG.Questions);
                    }

                    OverrideMappingQuestionParameters oOverrideMappingQuestionParameters = new OverrideMappingQuestionParameters();
                    oOverrideMappingQuestionParameters.QuestionOrDimensionLevel = QuestionOrDimensionLevel.WrappingQuestion;
                    oOverrideMappingQuestionParameters.SynchronizationContext = context;
                    oOverrideMappingQuestionParameters.SourceWindowSet = sourceWindowSet;
                    oOverrideMappingQuestionParameters.TargetWindowSet = targetWindowSet;
                    oOverrideMappingQuestionParameters.SourceWindowGroup = sourceWindowSet.ParentWindowGroup;
                    oOverrideMappingQuestionParameters.TargetWindowGroup = targetWindowSet.ParentWindowGroup;
                    oOverrideMappingQuestionParameters.SourceQuestions = sourceQuestions;
                    oOverrideMappingQuestionParameters.TargetQuestions = targetQuestions;
                    sourceWindowSet.ParentWindowGroup.LibraryObject.GetOverrideQuestionsMapping(oOverrideMappingQuestionParameters);

                    Dictionary<Question, List<Question>> questionMatches = oOverrideMappingQuestionParameters.OverrideMappings;

                    Dictionary<string, string> questionGroupMatches = oOverrideMappingQuestionParameters.OverrideGroupMappings;

                    foreach (QuestionGroup sourceWrappingDLLQuestionGroup in sourceMullWindowGroup.WrappingDLL.QuestionGroups)
                    {
                        string backendName = sourceWrappingDLLQuestionGroup.BackendName;
                        // A mapped group name replaces the source name, so the target group is
                        // looked up under the name the library chose.
                        if (questionGroupMatches.ContainsKey(backendName))
                        {
                            backendName = questionGroupMatches[backendName];
                        }
                        // The target group is looked up by name; when it is missing, the whole
                        // source group is skipped.
                        QuestionGroup targetWrappingDLLQuestionGroup = targetMullWindowGroup.WrappingDLL.QuestionGroups[backendName];
                        if (targetWrappingDLLQuestionGroup != null)
                        {
                            foreach (Question sourceWrappingDLLQuestion in sourceWrappingDLLQuestionGroup.Questions)
                            {
                                if (questionMatches.ContainsKey(sourceWrappingDLLQuestion))
                                {
                                    foreach (Question oTargetQuestion in questionMatches[sourceWrappingDLLQuestion])
                                    {
                                        Question targetWrappingDLLQuestion = targetWrappingDLLQuestionGroup.Questions[oTargetQuestion.BackendName];
                                        if (targetWrappingDLLQuestion != null)
                                        {
                                            // This answer-level request reports WindowQuestion as
                                            // its level, while the question mapping above used the
                                            // wrapping level.
                                            OverrideMappingQuestionAnswerParameters oOverrideMappingQuestionAnswerParameters = new OverrideMappingQuestionAnswerParameters();
                                            oOverrideMappingQuestionAnswerParameters.PerformSynchronization = true;
                                            oOverrideMappingQuestionAnswerParameters.QuestionOrDimensionLevel = QuestionOrDimensionLevel.WindowQuestion;
                                            oOverrideMappingQuestionAnswerParameters.SynchronizationContext = context;
                                            oOverrideMappingQuestionAnswerParameters.SourceWindowSet = sourceWindowSet;
                                            oOverrideMappingQuestionAnswerParameters.TargetWindowSet = targetWindowSet;
                                            oOverrideMappingQuestionAnswerParameters.SourceWindowGroup = sourceWindowSet.ParentWindowGroup;
                                            oOverrideMappingQuestionAnswerParameters.TargetWindowGroup = targetWindowSet.ParentWindowGroup;
                                            oOverrideMappingQuestionAnswerParameters.SourceQuestion = sourceWrappingDLLQuestion;
                                            oOverrideMappingQuestionAnswerParameters.TargetQuestion = targetWrappingDLLQuestion;
                                            sourceWindowSet.ParentWindowGroup.LibraryObject.GetOverrideQuestionAnswerMapping(oOverrideMappingQuestionAnswerParameters);
                                            if (oOverrideMappingQuestionAnswerParameters.PerformSynchronization)
                                            {
                                                // This route switches on the source's type and does
                                                // not compare it with the target's type. A
                                                // library-supplied answer is used only for the
                                                // multi-choice types.
                                                switch (sourceWrappingDLLQuestion.QuestionType)
                                                {
                                                    case QuestionTypes.FreeNumeric:
                                                        targetWrappingDLLQuestion.CurrentFloatValue = sourceWrappingDLLQuestion.CurrentFloatValue;
                                                        break;
                                                    case QuestionTypes.FreeText:
                                                        targetWrappingDLLQuestion.CurrentStringValue = sourceWrappingDLLQuestion.CurrentStringValue;
                                                        break;
                                                    case QuestionTypes.MultiChoiceNumeric:
                                                    case QuestionTypes.MultiChoiceText:
                                                        if (oOverrideMappingQuestionAnswerParameters.Answer != null)
                                                        {
                                                            targetWrappingDLLQuestion.CurrentAnswer = oOverrideMappingQuestionAnswerParameters.Answer;
                                                            targetWrappingDLLQuestion.CurrentFloatValue = oOverrideMappingQuestionAnswerParameters.Answer.FloatValue;
                                                        }
                                                        else if (sourceWrappingDLLQuestion.CurrentAnswer != null)
                                                        {
                                                            // The target answer is looked up by the source
                                                            // answer's backend name; when none exists, the
                                                            // target keeps its current answer.
                                                            Answer matchingAnswer = targetWrappingDLLQuestion.Answers[sourceWrappingDLLQuestion.CurrentAnswer.BackendName];
                                                            if (matchingAnswer != null)
                                                            {
                                                                targetWrappingDLLQuestion.CurrentAnswer = matchingAnswer;
                                                            }
                                                        }
                                                        break;
                                                }
                                                // Copied for every pair the library did not veto,
                                                // even when no answer matched.
                                                targetWrappingDLLQuestion.AnsweredBy = sourceWrappingDLLQuestion.AnsweredBy;
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    // Unmapped questions are looked up by exact backend name and
                                    // must have the same type. This route makes no answer-mapping
                                    // call to the library, so it has no veto and no supplied
                                    // answer.
                                    Question targetWrappingDLLQuestion = targetWrappingDLLQuestionGroup.Questions[sourceWrappingDLLQuestion.BackendName];
                                    if (targetWrappingDLLQuestion != null && sourceWrappingDLLQuestion.QuestionType == targetWrappingDLLQuestion.QuestionType)
                                    {
                                        switch (targetWrappingDLLQuestion.QuestionType)
                                        {
                                            case QuestionTypes.FreeNumeric:
                                                targetWrappingDLLQuestion.CurrentFloatValue = sourceWrappingDLLQuestion.CurrentFloatValue;
                                                break;
                                            case QuestionTypes.FreeText:
                                                targetWrappingDLLQuestion.CurrentStringValue = sourceWrappingDLLQuestion.CurrentStringValue;
                                                break;
                                            case QuestionTypes.MultiChoiceNumeric:
                                            case QuestionTypes.MultiChoiceText:
                                                if (sourceWrappingDLLQuestion.CurrentAnswer != null)
                                                {
                                                    Answer matchingAnswer = targetWrappingDLLQuestion.Answers[sourceWrappingDLLQuestion.CurrentAnswer.BackendName];
                                                    if (matchingAnswer != null)
                                                    {
                                                        targetWrappingDLLQuestion.CurrentAnswer = matchingAnswer;
                                                    }
                                                }
                                                break;
                                        }
                                        targetWrappingDLLQuestion.AnsweredBy = sourceWrappingDLLQuestion.AnsweredBy;
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }
    }
}
