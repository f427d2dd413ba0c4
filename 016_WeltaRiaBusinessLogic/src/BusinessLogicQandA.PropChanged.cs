/*
 * Applies one answer from the question-and-answer UI to the current window, choosing a branch by
 * propChangedParams.WindowQuestionType. Each branch reads the answer as text, an ID, a call size
 * or a standard, and passes it to a CommonQAManagement.Applicator, to ApplyStandard, or to the
 * window's GrilleEngine. The outcome is written back into propChangedParams for the caller to act
 * on: TriggerChange and, depending on the branch, FacingChange, ResetGrilleTruncation,
 * WindowDimension, TargetDimension, MirrorHold and Operation. bAutoAdvance is set by ref for some
 * question types. After the switch, a true TriggerChange makes the window set refresh through
 * FillWindowsWrap, but the early returns in the grille branches skip that step.
 */
using System;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.PKError;

namespace WeltaRia.BusinessLogic
{
    public partial class BusinessLogicQandA
    {
        /// <summary>
        /// Performs all the things that happen when a prop changes, regardless of which UI framework has triggered the change
        /// </summary>
        public static void PropChanged(PropChangedParams propChangedParams, NumericDisplayParameters NumericDisplayParameters, ref bool bAutoAdvance, AnsweredBy answeredBy)
        {
            // Only the StartX branch uses this; the other branches declare their own locals.
            float value;

            // A branch that never assigns TriggerChange leaves the value the caller passed in, and
            // the final refresh step reads that value.
            switch (propChangedParams.WindowQuestionType)
            {
                case WindowQuestionType.Facing:
                    // The old facing is kept so the branch can tell whether the answer actually
                    // flipped the window.
                    FacingTypes oldFacing = propChangedParams.Window.Facing;
                    // Only text that exactly matches the Frontface enum name selects Frontface,
                    // and any other text selects Backface. Both flags below are true only when the
                    // facing changed. For example, a Backface window answered "Frontface" gives
                    // true, and a Frontface window answered "Frontface" gives false.
                    propChangedParams.Window.Facing = (propChangedParams.Answer.Text == FacingTypes.Frontface.ToString()) ? FacingTypes.Frontface : FacingTypes.Backface;
                    propChangedParams.TriggerChange = oldFacing != propChangedParams.Window.Facing;
                    propChangedParams.FacingChange = oldFacing != propChangedParams.Window.Facing;
                    break;
                case WindowQuestionType.StartX:
                    value = 0;
                    // When the text does not parse, StartX keeps its old value, but TriggerChange
                    // is still set to true so the window set refreshes.
                    if (float.TryParse(propChangedParams.Answer.Text, out value))
                    { propChangedParams.Window.StartX = value; }
                    propChangedParams.TriggerChange = true;
                    break;
                case WindowQuestionType.ApplyStandard:
                    Standard standard = propChangedParams.Answer.Standard;
                    // Loads the standard's XML through the window's own DataAccess by the
                    // standard's ID. The standard, its group ID and the current MirrorHold are
                    // then applied to the window. The call is tagged AnsweredBy.Code whatever
                    // answeredBy the caller passed, and TriggerChange takes its return value.
                    var xmlFile = propChangedParams.Window.DataAccess.GetWindowStandard(standard.ID);
                    ApplyStandard applyStandard = new ApplyStandard();
                    propChangedParams.TriggerChange = applyStandard.ApplyStandardToWindow(propChangedParams.Windowset, propChangedParams.Window, xmlFile, propChangedParams.Window.DataAccess, propChangedParams.MirrorHold, true, standard.GroupID, standard, AnsweredBy.Code);
                    break;
                case WindowQuestionType.Question:
                    {
                        // Tags the operation so the caller can attribute timing to a window
                        // question.
                        propChangedParams.Operation = TimedInfoOperation.QnA_WindowQuestion;
                        // A new Applicator is built around the window group on every call, so no
                        // state is kept between answers.
                        WeltaRia.CommonQAManagement.Applicator applicator = new WeltaRia.CommonQAManagement.Applicator(propChangedParams.WindowGroup);
                        if (propChangedParams.Question.QuestionType == QuestionTypes.FreeNumeric)
                        {
                            float answer;
                            bool answered = false;
                            try
                            {
                                // The text is converted using the question's UOM conversion and
                                // the display and backend measurement types. If parsing throws,
                                // the catch below takes over and answered stays false.
                                answer = CommonFunctions.ParseFreeNumeric(propChangedParams.Answer.Text, propChangedParams.Question.UOMConversion, NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.DisplayMeasurementType, NumericDisplayParameters.BackendMeasurementType);
                                if (propChangedParams.Question != null)
                                {
                                    // bAutoAdvance is true only when the parsed value equals the
                                    // question's current value and a second TryParse of the same
                                    // text succeeds. TryParse also writes answer again through its
                                    // out parameter.
                                    bAutoAdvance = (answer == propChangedParams.Question.CurrentFloatValue) && (CommonFunctions.TryParseFreeNumeric(out answer, propChangedParams.Answer.Text, propChangedParams.Question.UOMConversion, NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.DisplayMeasurementType, NumericDisplayParameters.BackendMeasurementType));
                                }
                                answered = true;
                            }
                            catch
                            {
                                // On a parse failure the answer falls back to the question's
                                // stored value, so the apply below re-asserts that value instead
                                // of writing garbage.
                                answer = propChangedParams.Question.CurrentFloatValue;
                            }
                            // The answer is applied only when it differs from the current value or
                            // could not be parsed. For example, typing 36 when the current value
                            // is 36 applies nothing and leaves TriggerChange untouched. Typing
                            // "abc" re-applies 36 and forces a refresh.
                            if (!answered || answer != propChangedParams.Question.CurrentFloatValue)
                            {
                                propChangedParams.TriggerChange = applicator.ApplyQuestionToWindow(propChangedParams.QuestionGroup, propChangedParams.Question, answer, propChangedParams.Window, answeredBy);
                                // After a failed parse the refresh is forced regardless of what
                                // the applicator reported, so the UI shows the restored value
                                // again.
                                if (!answered) { propChangedParams.TriggerChange = true; }
                            }
                        }
                        else if (propChangedParams.Question.QuestionType == QuestionTypes.FreeText)
                        {
                            // Free text is applied as typed, with no comparison against the
                            // current value, and always allows auto-advance.
                            string text = propChangedParams.Answer.Text;
                            propChangedParams.TriggerChange = applicator.ApplyQuestionToWindow(propChangedParams.QuestionGroup, propChangedParams.Question, text, propChangedParams.Window, answeredBy);
                            bAutoAdvance = true;
                        }
                        else if (propChangedParams.Question.QuestionType == QuestionTypes.MultiChoiceNumeric || propChangedParams.Question.QuestionType == QuestionTypes.MultiChoiceText)
                        {
                            // List questions (numeric or text) are applied only when the answer carries
                            // an ID; any other answer type is ignored with no refresh.
                            if (propChangedParams.Answer.AnswerType == PropChangedAnswer.AnswerTypes.NameID)
                            {
                                propChangedParams.TriggerChange = applicator.ApplyQuestionToWindow(propChangedParams.QuestionGroup, propChangedParams.Question, propChangedParams.Answer.ID, propChangedParams.Window, answeredBy);
                            }
                        }
                        break;
                    }
                case WindowQuestionType.CommonQuestion:
                    {
                        // Common questions apply one answer to every subunit in SubunitsForCommon
                        // instead of a single window.
                        WeltaRia.CommonQAManagement.Applicator commonApplicator = new WeltaRia.CommonQAManagement.Applicator(propChangedParams.WindowGroup);

                        if (propChangedParams.Question.QuestionType == QuestionTypes.FreeText)
                        {
                            string text = propChangedParams.Answer.Text;
                            // Unlike the single-window Question branch, free text here does not
                            // set bAutoAdvance.
                            propChangedParams.TriggerChange = commonApplicator.ApplyQuestionToWindowList(propChangedParams.QuestionGroup, propChangedParams.Question, text, propChangedParams.SubunitsForCommon, answeredBy);
                        }
                        else if (propChangedParams.Question.QuestionType == QuestionTypes.FreeNumeric)
                        {
                            float answer = 0;
                            bool answered = false;
                            try
                            {
                                // Parsing mirrors the Question branch, but a failure here only
                                // forces a refresh and applies nothing to the subunits.
                                answer = CommonFunctions.ParseFreeNumeric(propChangedParams.Answer.Text, propChangedParams.Question.UOMConversion, NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.DisplayMeasurementType, NumericDisplayParameters.BackendMeasurementType);
                                if (propChangedParams.Question != null)
                                {
                                    bAutoAdvance = (answer == propChangedParams.Question.CurrentFloatValue) && (CommonFunctions.TryParseFreeNumeric(out answer, propChangedParams.Answer.Text, propChangedParams.Question.UOMConversion, NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.DisplayMeasurementType, NumericDisplayParameters.BackendMeasurementType));
                                }
                                answered = true;
                            }
                            catch
                            {
                                propChangedParams.TriggerChange = true;
                            }
                            // An unchanged value is not pushed to the subunits. TriggerChange then
                            // keeps whatever value it already had.
                            if (answered && answer != propChangedParams.Question.CurrentFloatValue)
                                propChangedParams.TriggerChange = commonApplicator.ApplyQuestionToWindowList(propChangedParams.QuestionGroup, propChangedParams.Question, answer, propChangedParams.SubunitsForCommon, answeredBy);
                        }
                        else if (propChangedParams.Question.QuestionType == QuestionTypes.MultiChoiceNumeric || propChangedParams.Question.QuestionType == QuestionTypes.MultiChoiceText)
                        {
                            if (propChangedParams.Answer.AnswerType == PropChangedAnswer.AnswerTypes.NameID)
                            {
                                // The choice is applied only when no answer is stored yet or the
                                // chosen ID differs from the stored one, so re-selecting the same
                                // entry does nothing.
                                if (propChangedParams.Question.CurrentAnswer == null || propChangedParams.Question.CurrentAnswer.ID != propChangedParams.Answer.ID)
                                {
                                    // The refresh is forced before applying, and the return value
                                    // of ApplyQuestionToWindowList is not used.
                                    propChangedParams.TriggerChange = true;
                                    commonApplicator.ApplyQuestionToWindowList(propChangedParams.QuestionGroup, propChangedParams.Question, propChangedParams.Answer.ID, propChangedParams.SubunitsForCommon, answeredBy);
                                }
                            }
                        }
                        break;
                    }
                case WindowQuestionType.Dimension:
                    {
                        // Dimension answers are tagged separately for timing, and every dimension
                        // answer asks the caller to reset grille truncation.
                        propChangedParams.Operation = TimedInfoOperation.QnA_DimensionQuestion;
                        WeltaRia.CommonQAManagement.Applicator applicator = new WeltaRia.CommonQAManagement.Applicator(propChangedParams.WindowGroup);
                        propChangedParams.ResetGrilleTruncation = true;

                        if (propChangedParams.Dimension.QuestionType == QuestionTypes.FreeNumeric)
                        {
                            float answer = 0;
                            bool answered = false;
                            try
                            {
                                // Dimensions convert units with their own ConvertUOM, not with a
                                // question's UOMConversion.
                                answer = CommonFunctions.ParseFreeNumeric(propChangedParams.Answer.Text, propChangedParams.Dimension.ConvertUOM, NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.DisplayMeasurementType, NumericDisplayParameters.BackendMeasurementType);
                                if (propChangedParams.Question != null)
                                {
                                    // When a question accompanies the dimension, auto-advance
                                    // compares against the question's current value and re-parses
                                    // with its UOM conversion. Otherwise the comparison is made
                                    // against the dimension's own Value.
                                    bAutoAdvance = (answer == propChangedParams.Question.CurrentFloatValue) && (CommonFunctions.TryParseFreeNumeric(out answer, propChangedParams.Answer.Text, propChangedParams.Question.UOMConversion, NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.DisplayMeasurementType, NumericDisplayParameters.BackendMeasurementType));
                                }
                                else
                                    if (propChangedParams.Dimension != null)
                                {
                                    bAutoAdvance = (answer == propChangedParams.Dimension.Value) && (CommonFunctions.TryParseFreeNumeric(out answer, propChangedParams.Answer.Text, propChangedParams.Dimension.ConvertUOM, NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.DisplayMeasurementType, NumericDisplayParameters.BackendMeasurementType));
                                }
                                answered = true;
                            }
                            catch
                            {
                                // A parse failure forces a refresh and leaves the dimension
                                // unchanged.
                                propChangedParams.TriggerChange = true;
                            }
                            if (answered)
                            {
                                // Unlike question answers, a parsed dimension is applied even when
                                // it equals the current value. TriggerChange then reports whatever
                                // the applicator returns.
                                propChangedParams.TriggerChange = applicator.ApplyDimensionToWindow(propChangedParams.Dimension, answer, propChangedParams.Window, propChangedParams.Windowset, propChangedParams.MirrorHold, answeredBy);
                                // WindowDimension tells the caller that a top-level window was
                                // resized. It is false when the answered window is a subunit.
                                propChangedParams.WindowDimension = !propChangedParams.Window.IsSubUnit;
                            }
                        }
                        else
                        {
                                // A call-size answer sets width and height together from one
                                // selection, each by its own answer ID.
                                if (propChangedParams.Answer.AnswerType == PropChangedAnswer.AnswerTypes.CallSize)
                            {
                                WindowCallSizeAnswer answer = propChangedParams.Answer.CallSize;
                                bool result = false;
                                Dimension WDim = null;
                                Dimension HDim = null;

                                // Finds the window's call-width and call-height dimensions. The
                                // loop stops as soon as both have been found.
                                foreach (Dimension Dim in propChangedParams.Window.Dimensions)
                                {
                                    if (Dim.MeasurementKind == MeasurementTypes.CallWidth)
                                        WDim = Dim;
                                    else
                                        if (Dim.MeasurementKind == MeasurementTypes.CallHeight)
                                        HDim = Dim;
                                    // If the window has only one of the two, the loop runs to the
                                    // end and only that dimension is applied below.
                                    if (WDim != null && HDim != null) break;
                                }

                                // The results are OR-ed, so a change to either dimension triggers
                                // a refresh. If the window has neither dimension, result stays
                                // false and nothing is applied.
                                if (WDim != null)
                                    result = applicator.ApplyDimensionToWindow(WDim, answer.WidthAnswer.ID, propChangedParams.Window, propChangedParams.Windowset, propChangedParams.MirrorHold, answeredBy);
                                if (HDim != null)
                                    result |= applicator.ApplyDimensionToWindow(HDim, answer.HeightAnswer.ID, propChangedParams.Window, propChangedParams.Windowset, propChangedParams.MirrorHold, answeredBy);
                                propChangedParams.TriggerChange = result;
                            }
                            else
                             if (propChangedParams.Dimension.QuestionType == QuestionTypes.MultiChoiceNumeric || propChangedParams.Dimension.QuestionType == QuestionTypes.MultiChoiceText)
                            {
                                if (propChangedParams.Answer.AnswerType == PropChangedAnswer.AnswerTypes.NameID)
                                {
                                    // List dimensions are applied by the chosen ID whenever the
                                    // answer carries one, with no comparison to the current
                                    // selection.
                                    propChangedParams.TriggerChange = applicator.ApplyDimensionToWindow(propChangedParams.Dimension, propChangedParams.Answer.ID, propChangedParams.Window, propChangedParams.Windowset, propChangedParams.MirrorHold, answeredBy);
                                }
                            }
                        }

                        // A target dimension left on the dimension is handed to the caller once.
                        // Clearing it on the dimension stops a later change from passing it out
                        // again.
                        if (!String.IsNullOrEmpty(propChangedParams.Dimension.TargetDimension))
                        {
                            propChangedParams.TargetDimension = propChangedParams.Dimension.TargetDimension;
                            propChangedParams.Dimension.TargetDimension = null;
                        }
                        break;
                    }
                // Same handling as Dimension, but applied across SubunitsForCommon with
                // ApplyDimensionToWindowList. No Operation tag or WindowDimension flag is set
                // here.
                case WindowQuestionType.CommonDimension:
                    {
                        propChangedParams.ResetGrilleTruncation = true;
                        WeltaRia.CommonQAManagement.Applicator applicator = new WeltaRia.CommonQAManagement.Applicator(propChangedParams.WindowGroup);

                        if (propChangedParams.Dimension.QuestionType == QuestionTypes.FreeNumeric)
                        {
                            float answer = 0;
                            bool answered = false;
                            try
                            {
                                answer = CommonFunctions.ParseFreeNumeric(propChangedParams.Answer.Text, propChangedParams.Dimension.ConvertUOM, NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.DisplayMeasurementType, NumericDisplayParameters.BackendMeasurementType);
                                if (propChangedParams.Question != null)
                                {
                                    // Only an accompanying question is used for the auto-advance
                                    // comparison. Without one, bAutoAdvance is left as the caller
                                    // passed it.
                                    bAutoAdvance = (answer == propChangedParams.Question.CurrentFloatValue) && (CommonFunctions.TryParseFreeNumeric(out answer, propChangedParams.Answer.Text, propChangedParams.Question.UOMConversion, NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.DisplayMeasurementType, NumericDisplayParameters.BackendMeasurementType));
                                }
                                answered = true;
                            }
                            catch
                            {
                                propChangedParams.TriggerChange = true;
                            }
                            if (answered)
                            {
                                propChangedParams.TriggerChange = applicator.ApplyDimensionToWindowList(propChangedParams.Dimension, answer, propChangedParams.SubunitsForCommon, propChangedParams.Windowset, answeredBy);
                            }
                        }
                        else
                        {
                            // Any non-numeric common dimension is applied by ID when the answer
                            // carries one, whatever its list type.
                            if (propChangedParams.Answer.AnswerType == PropChangedAnswer.AnswerTypes.NameID)
                            {
                                propChangedParams.TriggerChange = applicator.ApplyDimensionToWindowList(propChangedParams.Dimension, propChangedParams.Answer.ID, propChangedParams.SubunitsForCommon, propChangedParams.Windowset, answeredBy);
                            }
                        }
                        if (!String.IsNullOrEmpty(propChangedParams.Dimension.TargetDimension))
                        {
                            propChangedParams.TargetDimension = propChangedParams.Dimension.TargetDimension;
                            propChangedParams.Dimension.TargetDimension = null;
                        }

                        break;
                    }
                case WindowQuestionType.Mirror:
                    {
                        string text = propChangedParams.Answer.Text;
                        propChangedParams.TriggerChange = true;
                        // A window marked AllwaysMirror stays mirrored whatever the answer.
                        // Otherwise only the exact, case-sensitive text "Yes" turns mirroring on.
                        // MirrorHold is then passed into later standard and dimension applies.
                        propChangedParams.MirrorHold = (propChangedParams.Window.AllwaysMirror || (text == "Yes"));
                        break;
                    }
                case WindowQuestionType.StandardCustom:
                    {
                        string text = propChangedParams.Answer.Text;
                        propChangedParams.TriggerChange = true;
                        // Only the exact text "Standard" marks the window as standard, and any
                        // other text marks it custom.
                        propChangedParams.Window.IsStandard = (text == "Standard");
                        break;
                    }
                case WindowQuestionType.GrilleApp:
                    {
                        // Grille applications are chosen by display name from the window's full
                        // list.
                        propChangedParams.Operation = TimedInfoOperation.QnA_GrilleApplication;
                        string text = propChangedParams.Answer.Text;

                        // The first visible application whose display name matches the answer text
                        // is used. Hidden applications are never chosen, even if their name
                        // matches.
                        foreach (AGrilleApp grilleapp in propChangedParams.Window.AllGrilleApps)
                        {
                            if ((grilleapp.DisplayName == text) && (grilleapp.Visible))
                            {
                                // Re-selecting the current application returns at once. This skips
                                // TriggerChange, ResetGrilleTruncation and the final
                                // FillWindowsWrap, so nothing is refreshed.
                                if (propChangedParams.Window.Grilleapp.Equals(grilleapp)) return;
                                propChangedParams.Window.GrilleEngine.ApplyGrilleAppToWindow(propChangedParams.Window, grilleapp);
                                // Records who chose the application, alongside the grille engine's
                                // own change to the window.
                                propChangedParams.Window.GrilleAppAnsweredBy = answeredBy;

                                break;
                            }
                        }
                        // Reached after a successful apply or when no visible application matched
                        // the text. In both cases the window set refreshes.
                        propChangedParams.TriggerChange = true;
                        propChangedParams.ResetGrilleTruncation = true;
                        break;
                    }
                case WindowQuestionType.GrilleAppQuestion:
                    {
                        propChangedParams.Operation = TimedInfoOperation.QnA_GrilleApplicationQuestion;
                        propChangedParams.ResetGrilleTruncation = true;
                        WeltaRia.CommonQAManagement.Applicator applicator = new WeltaRia.CommonQAManagement.Applicator(propChangedParams.WindowGroup);
                        if (propChangedParams.Question.QuestionType == QuestionTypes.FreeNumeric)
                        {
                            try
                            {
                                // Here the parsed value is applied before auto-advance is worked
                                // out. The catch therefore covers an exception from the apply as
                                // well as from parsing.
                                float answer = CommonFunctions.ParseFreeNumeric(propChangedParams.Answer.Text, propChangedParams.Question.UOMConversion, NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.DisplayMeasurementType, NumericDisplayParameters.BackendMeasurementType);
                                propChangedParams.TriggerChange = applicator.ApplyGrilleAppQuestionToWindow(propChangedParams.Question, answer, propChangedParams.Window, answeredBy);
                                if (propChangedParams.Question != null)
                                {
                                    bAutoAdvance = (answer == propChangedParams.Question.CurrentFloatValue) && (CommonFunctions.TryParseFreeNumeric(out answer, propChangedParams.Answer.Text, propChangedParams.Question.UOMConversion, NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.DisplayMeasurementType, NumericDisplayParameters.BackendMeasurementType));
                                }
                            }
                            catch
                            {
                                propChangedParams.TriggerChange = true;
                                // On failure the question's stored value is applied again to
                                // restore it. Its return value is ignored because the refresh is
                                // already forced.
                                applicator.ApplyGrilleAppQuestionToWindow(propChangedParams.Question, propChangedParams.Question.CurrentFloatValue, propChangedParams.Window, answeredBy);
                            }
                        }
                        else if (propChangedParams.Question.QuestionType == QuestionTypes.FreeText)
                        {
                            string text = propChangedParams.Answer.Text;
                            // Free-text grille application answers are applied as typed and always
                            // allow auto-advance.
                            propChangedParams.TriggerChange = applicator.ApplyGrilleAppQuestionToWindow(propChangedParams.Question, text, propChangedParams.Window, answeredBy);
                            bAutoAdvance = true;
                        }
                        else if (propChangedParams.Question.QuestionType == QuestionTypes.MultiChoiceNumeric || propChangedParams.Question.QuestionType == QuestionTypes.MultiChoiceText)
                        {
                            if (propChangedParams.Answer.AnswerType == PropChangedAnswer.AnswerTypes.NameID)
                            {
                                propChangedParams.TriggerChange = applicator.ApplyGrilleAppQuestionToWindow(propChangedParams.Question, propChangedParams.Answer.ID, propChangedParams.Window, answeredBy);
                            }
                        }
                        break;
                    }
                case WindowQuestionType.GrillePatternQuestion:
                    {
                        propChangedParams.Operation = TimedInfoOperation.QnA_GrillePatternQuestion;
                        propChangedParams.ResetGrilleTruncation = true;
                        WeltaRia.CommonQAManagement.Applicator applicator = new WeltaRia.CommonQAManagement.Applicator(propChangedParams.WindowGroup);
                        // Follows the same numeric, text and list handling as GrilleAppQuestion,
                        // but routes each answer to the grille pattern applicator.
                        if (propChangedParams.Question.QuestionType == QuestionTypes.FreeNumeric)
                        {
                            try
                            {
                                float answer = CommonFunctions.ParseFreeNumeric(propChangedParams.Answer.Text, propChangedParams.Question.UOMConversion, NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.DisplayMeasurementType, NumericDisplayParameters.BackendMeasurementType);
                                propChangedParams.TriggerChange = applicator.ApplyGrillePatternQuestionToWindow(propChangedParams.Question, answer, propChangedParams.Window, answeredBy);
                                if (propChangedParams.Question != null)
                                {
                                    bAutoAdvance = (answer == propChangedParams.Question.CurrentFloatValue) && (CommonFunctions.TryParseFreeNumeric(out answer, propChangedParams.Answer.Text, propChangedParams.Question.UOMConversion, NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.DisplayMeasurementType, NumericDisplayParameters.BackendMeasurementType));
                                }
                            }
                            catch
                            {
                                propChangedParams.TriggerChange = true;
                                applicator.ApplyGrillePatternQuestionToWindow(propChangedParams.Question, propChangedParams.Question.CurrentFloatValue, propChangedParams.Window, answeredBy);
                            }
                        }
                        else if (propChangedParams.Question.QuestionType == QuestionTypes.FreeText)
                        {
                            string text = propChangedParams.Answer.Text;
                            propChangedParams.TriggerChange = applicator.ApplyGrillePatternQuestionToWindow(propChangedParams.Question, text, propChangedParams.Window, answeredBy);
                            bAutoAdvance = true;
                        }
                        else if (propChangedParams.Question.QuestionType == QuestionTypes.MultiChoiceNumeric || propChangedParams.Question.QuestionType == QuestionTypes.MultiChoiceText)
                        {
                            if (propChangedParams.Answer.AnswerType == PropChangedAnswer.AnswerTypes.NameID)
                            {
                                propChangedParams.TriggerChange = applicator.ApplyGrillePatternQuestionToWindow(propChangedParams.Question, propChangedParams.Answer.ID, propChangedParams.Window, answeredBy);
                            }
                        }

                        // The pattern layout is rebuilt only when a refresh is pending. That may
                        // include a TriggerChange the caller passed in when no branch below set
                        // it.
                        try
                        {
                            if (propChangedParams.TriggerChange)
                            {
                                propChangedParams.Window.Grillepattern.ApplyLayout();
                            }
                        }
                        catch (Exception ex)
                        {
                            // Layout errors go to the shared error handler, and only errors it
                            // does not handle are rethrown to the caller.
                            if (!clsPKError.HandleError(ex))
                                throw;
                        }
                        break;
                    }
                case WindowQuestionType.GrillePattern:
                    {
                        propChangedParams.Operation = TimedInfoOperation.QnA_GrillePattern;
                        // The grille truncation reset is requested before the search, so it stays
                        // set even when the branch returns early below.
                        propChangedParams.ResetGrilleTruncation = true;
                        string text = propChangedParams.Answer.Text;

                        foreach (AGrillePattern grillepattern in propChangedParams.Window.AllGrillePatterns)
                        {
                            // Same selection rule as grille applications: the first visible
                            // pattern whose display name matches the answer text.
                            if ((grillepattern.DisplayName == text) && (grillepattern.Visible))
                            {
                                // Re-selecting the current pattern returns without setting
                                // TriggerChange and without calling FillWindowsWrap.
                                if (propChangedParams.Window.Grillepattern.Equals(grillepattern)) return;
                                propChangedParams.Window.GrilleEngine.ApplyGrillePatternToWindow(propChangedParams.Window, grillepattern);
                                propChangedParams.Window.GrillePatternAnsweredBy = answeredBy;
                                break;
                            }
                        }
                        // Set both after a successful apply and when no visible pattern matched
                        // the text.
                        propChangedParams.TriggerChange = true;
                        break;
                    }
            }
            // Refreshes the whole window set once, after the branch has finished its changes, and
            // only when a branch or the caller left TriggerChange true.
            if (propChangedParams.TriggerChange) { propChangedParams.Windowset.FillWindowsWrap(); }
        }
    }
}
