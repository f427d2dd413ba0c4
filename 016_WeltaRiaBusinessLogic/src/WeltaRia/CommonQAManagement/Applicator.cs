/*
 * Pushes one shared value from a common Question or Dimension into the matching questions and
 * dimensions of a list of windows and their non-separate sub-units, and into grille patterns,
 * grille apps, window groups and wrappings. The value is a Guid that selects an Answer, a string
 * or a float. A target is found by BackendName or DisplayName, and the attribute, dimension and
 * group paths also require the same CommonDescriptor. A change is recorded through
 * TrackQuestionChange or TrackDimensionChange only when the new value differs from the current
 * one, and the bool results report whether anything was recorded. Width changes on a top-level
 * window are routed through its parent windowset, and the stack is re-centred once over the lower
 * windowset at the end.
 */
using System;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.CommonQAManagement
{
    public class Applicator
    {
        /// <summary>
        /// Read only by the wrapping methods and by ApplyCenterStack, which the dimension methods
        /// reach through CenterStack; the other methods work on their arguments alone.
        /// </summary>
        private AWindowGroup m_oWG;

        /// <summary>
        /// The group is stored as given; if it is null, the wrapping methods and ApplyCenterStack
        /// throw a NullReferenceException when they dereference it.
        /// </summary>
        public Applicator(AWindowGroup oWG)
        {
            m_oWG = oWG;
        }

        #region Grille Pattern Question Functions

        #region Set GrillePattern Question

        /// <summary>
        /// Assigns the GrillePattern Guid Question to all Windows in the WindowList
        /// </summary>
        public bool ApplyGrillePatternQuestionToWindowList(Question qCommon, Guid a, WindowList wl, AnsweredBy answeredBy)
        {
            bool blnReturn = false;

            foreach (AWindow oW in wl)
            {
                // The call comes before || so that it runs for every window; with blnReturn first,
                // short-circuiting would skip the remaining windows as soon as one had changed.
                blnReturn = ApplyGrillePatternQuestionToWindow(qCommon, a, oW, answeredBy) || blnReturn;
            }

            return blnReturn;
        }

        /// <summary>
        /// Assigns the GrillePattern Float Question to all Windows in the WindowList
        /// </summary>
        public bool ApplyGrillePatternQuestionToWindowList(Question qCommon, float a, WindowList wl, AnsweredBy answeredBy)
        {
            bool blnReturn = false;

            foreach (AWindow oW in wl)
            {
                blnReturn = ApplyGrillePatternQuestionToWindow(qCommon, a, oW, answeredBy) || blnReturn;
            }

            return blnReturn;
        }

        /// <summary>
        /// Assigns the GrillePattern String Question to all Windows in the WindowList
        /// </summary>
        public bool ApplyGrillePatternQuestionToWindowList(Question qCommon, string a, WindowList wl, AnsweredBy answeredBy)
        {
            bool blnReturn = false;

            foreach (AWindow oW in wl)
            {
                blnReturn = ApplyGrillePatternQuestionToWindow(qCommon, a, oW, answeredBy) || blnReturn;
            }

            return blnReturn;
        }

        /// <summary>
        /// Matches questions by BackendName; the overload below with the flag set to true matches
        /// by DisplayName instead.
        /// </summary>
        public bool ApplyGrillePatternQuestionAnswerToWindowList(Question qCommon, string AnswerBackendName, WindowList wl, AnsweredBy answeredBy_)
        {
            return ApplyGrillePatternQuestionAnswerToWindowList(qCommon, AnswerBackendName, wl, false, answeredBy_);
        }

        public bool ApplyGrillePatternQuestionAnswerToWindowList(Question qCommon, string AnswerBackendName, WindowList wl, bool UseDisplayNameForGrillePatternQuestionChanges, AnsweredBy answeredBy_)
        {
            bool blnReturn = false;
            foreach (AWindow oW in wl)
            {
                // Both branches reach the same flag-taking window overload, because the
                // four-argument overload passes false.
                if (UseDisplayNameForGrillePatternQuestionChanges)
                {
                    blnReturn = ApplyGrillePatternQuestionAnswerToWindow(qCommon, AnswerBackendName, oW, true, answeredBy_) || blnReturn;
                }
                else
                {
                    blnReturn = ApplyGrillePatternQuestionAnswerToWindow(qCommon, AnswerBackendName, oW, answeredBy_) || blnReturn;
                }
            }

            return blnReturn;
        }

        /// <summary>
        /// Assigns the GrillePattern Float Question to a single Window
        /// </summary>
        public bool ApplyGrillePatternQuestionToWindow(Question oQ, float a, AWindow oW, AnsweredBy answeredBy)
        {
            bool blnReturn = false;

            // Without a grille pattern nothing is matched, and the method returns false without
            // calling ApplyLayout.
            if (oW.Grillepattern != null)
            {
                // Every glass is searched and questions are matched by DisplayName, so one window
                // can have several matching questions, at most one per glass because the inner
                // loop breaks at the first match.
                foreach (Glass oG in oW.glass)
                {
                    foreach (Question oCurrQuestion in oG.Questions)
                    {
                        if (oCurrQuestion.DisplayName == oQ.DisplayName)
                        {
                            // blnReturn carries over between glasses: once an earlier glass has
                            // changed, later matching questions are tracked without comparing
                            // their own value, and until then a glass whose value already equals a
                            // is skipped.
                            blnReturn = (blnReturn || (a != oCurrQuestion.CurrentFloatValue));

                            if (!blnReturn)
                            {
                                break;
                            }

                            oW.Grillepattern.TrackQuestionChange(oCurrQuestion, a, answeredBy);
                            break;
                        }
                    }
                }
            }

            if (blnReturn)
            {
                // Layout is recomputed once per window, after every glass has been tracked;
                // blnReturn can only be true when Grillepattern is non-null, so this line is not
                // reached with a null pattern.
                oW.Grillepattern.ApplyLayout();
            }

            return blnReturn;
        }

        /// <summary>
        /// Assigns the GrillePattern String Question to a single Window
        /// </summary>
        public bool ApplyGrillePatternQuestionToWindow(Question oQ, string a, AWindow oW, AnsweredBy answeredBy)
        {
            bool blnReturn = false;

            if (oW.Grillepattern != null)
            {
                foreach (Glass oG in oW.glass)
                {
                    foreach (Question oCurrQuestion in oG.Questions)
                    {
                        if (oCurrQuestion.DisplayName == oQ.DisplayName)
                        {
                            // C# string != compares contents, so a string already equal to a is
                            // not tracked again.
                            blnReturn = (blnReturn || (a != oCurrQuestion.CurrentStringValue));

                            if (!blnReturn)
                            {
                                break;
                            }

                            oW.Grillepattern.TrackQuestionChange(oCurrQuestion, a, answeredBy);
                            break;
                        }
                    }
                }
            }

            if (blnReturn)
            {
                oW.Grillepattern.ApplyLayout();
            }

            return blnReturn;
        }

        /// <summary>
        /// Assigns the specified GrillePattern Question, Answer to the Window
        /// </summary>
        public bool ApplyGrillePatternQuestionToWindow(Question oQ, Guid a, AWindow oW, AnsweredBy answeredBy)
        {
            bool blnReturn = false;

            if (oW.Grillepattern != null)
            {
                foreach (Glass oG in oW.glass)
                {
                    foreach (Question oCurrQuestion in oG.Questions)
                    {
                        if (oCurrQuestion.DisplayName == oQ.DisplayName)
                        {
                            // The Guid selects an answer of this glass's question; a missing or
                            // hidden answer leaves the glass untouched and moves on to the next
                            // glass.
                            Answer oA = oCurrQuestion.Answers[a];

                            if (oA == null || !oA.Visible)
                            {
                                break;
                            }

                            blnReturn = (blnReturn || (oA != oCurrQuestion.CurrentAnswer));

                            if (!blnReturn)
                            {
                                break;
                            }

                            oW.Grillepattern.TrackQuestionChange(oCurrQuestion, oA, answeredBy);
                            break;
                        }
                    }
                }
            }

            if (blnReturn)
            {
                oW.Grillepattern.ApplyLayout();
            }

            return blnReturn;
        }

        public bool ApplyGrillePatternQuestionAnswerToWindow(Question oQ, string AnswerBackendName, AWindow oW, AnsweredBy answeredBy_)
        {
            return ApplyGrillePatternQuestionAnswerToWindow(oQ, AnswerBackendName, oW, false, answeredBy_);
        }

        /// <summary>
        /// Only combo questions are changed, and the answer is picked by BackendName among visible
        /// answers, so a name with no visible answer changes nothing.
        /// </summary>
        public bool ApplyGrillePatternQuestionAnswerToWindow(Question oQ, string AnswerBackendName, AWindow oW, bool UseDisplayNameForGrillePatternQuestionChanges, AnsweredBy answeredBy_)
        {
            bool blnReturn = false;
            if (oW.Grillepattern != null)
            {
                foreach (Glass oG in oW.glass)
                {
                    foreach (Question oCurrQuestion in oG.Questions)
                    {
                        // With the flag false, questions are matched by BackendName; with it true,
                        // by DisplayName.
                        if ((!UseDisplayNameForGrillePatternQuestionChanges && oCurrQuestion.BackendName == oQ.BackendName) ||
                            (UseDisplayNameForGrillePatternQuestionChanges && oCurrQuestion.DisplayName == oQ.DisplayName))
                        {

                            // A matching question of any other type ends the search in this glass,
                            // because break leaves the question loop.
                            if ((oCurrQuestion.QuestionType != QuestionTypes.Combo_Edit) &&
                                (oCurrQuestion.QuestionType != QuestionTypes.Combo_NoEdit))
                            {
                                break;
                            }

                            foreach (Answer oCurrAnswer in oCurrQuestion.Answers)
                            {
                                if ((oCurrAnswer.BackendName == AnswerBackendName) && oCurrAnswer.Visible)
                                {
                                    blnReturn = ((oCurrAnswer != oCurrQuestion.CurrentAnswer) || blnReturn);

                                    if (!blnReturn)
                                    {
                                        break;
                                    }

                                    oW.Grillepattern.TrackQuestionChange(oCurrQuestion, oCurrAnswer, answeredBy_);
                                    break;
                                }
                            }
                            // After the first matching question, whether or not a suitable answer
                            // was found, the rest of this glass's questions are skipped.
                            break;
                        }
                    }
                }
            }

            if (blnReturn)
            {
                oW.Grillepattern.ApplyLayout();
            }

            return blnReturn;
        }

        #endregion Set GrillePattern Question

        #region Set GrilleApp Question

        /// <summary>
        /// Assigns the GrilleApp Guid Question to all Windows in the WindowList
        /// </summary>
        public bool ApplyGrilleAppQuestionToWindowList(Question qCommon, Guid a, WindowList wl, AnsweredBy answeredBy)
        {
            bool blnReturn = false;

            foreach (AWindow oW in wl)
            {
                blnReturn = ApplyGrilleAppQuestionToWindow(qCommon, a, oW, answeredBy) || blnReturn;
            }

            return blnReturn;
        }

        /// <summary>
        /// Assigns the GrilleApp Float Question to all Windows in the WindowList
        /// </summary>
        public bool ApplyGrilleAppQuestionToWindowList(Question qCommon, float a, WindowList wl, AnsweredBy answeredBy)
        {
            bool blnReturn = false;

            foreach (AWindow oW in wl)
            {
                blnReturn = ApplyGrilleAppQuestionToWindow(qCommon, a, oW, answeredBy) || blnReturn;
            }

            return blnReturn;
        }

        /// <summary>
        /// Assigns the GrilleApp String Question to all Windows in the WindowList
        /// </summary>
        public bool ApplyGrilleAppQuestionToWindowList(Question qCommon, string a, WindowList wl, AnsweredBy answeredBy)
        {
            bool blnReturn = false;

            foreach (AWindow oW in wl)
            {
                blnReturn = ApplyGrilleAppQuestionToWindow(qCommon, a, oW, answeredBy) || blnReturn;
            }

            return blnReturn;
        }

        /// <summary>
        /// Assigns the GrilleApp Guid Question to a single Window
        /// </summary>
        public bool ApplyGrilleAppQuestionToWindow(Question qCommon, Guid a, AWindow oW, AnsweredBy answeredBy)
        {
            bool blnReturn = false;

            // Without a grille app the window is left unchanged and false is returned; unlike the
            // grille pattern methods, no ApplyLayout follows.
            if (oW.Grilleapp != null)
            {
                // The grille app question is looked up by BackendName, not by DisplayName as in
                // the grille pattern methods.
                Question oCurrQuestion = oW.Grilleapp.Questions[qCommon.BackendName];

                if (oCurrQuestion != null)
                {
                    Answer oA = oCurrQuestion.Answers[a];

                    if (oA != null &&
                            oA.Visible &&
                            (oA != oCurrQuestion.CurrentAnswer))
                    {
                        // The change is tracked only when oA differs from both this window's
                        // current answer and the common question's current answer, so if qCommon
                        // already holds oA, nothing is tracked and false is returned.
                        blnReturn = (oA != qCommon.CurrentAnswer);

                        if (blnReturn)
                        {
                            oW.Grilleapp.TrackQuestionChange(oCurrQuestion, oA, answeredBy);
                        }
                    }
                }
            }
            return blnReturn;
        }

        /// <summary>
        /// Assigns the GrilleApp String Question to a single Window
        /// </summary>
        public bool ApplyGrilleAppQuestionToWindow(Question qCommon, string a, AWindow oW, AnsweredBy answeredBy)
        {
            bool blnReturn = false;

            if (oW.Grilleapp != null)
            {
                Question oCurrQuestion = oW.Grilleapp.Questions[qCommon.BackendName];

                if (oCurrQuestion != null)
                {
                    if (a != oCurrQuestion.CurrentStringValue)
                    {
                        blnReturn = true;
                        // String and float changes are recorded through the window's
                        // TrackQuestionChange, whereas the Guid overload records them on
                        // Grilleapp.
                        oW.TrackQuestionChange(oCurrQuestion, a, answeredBy);
                    }

                }
            }

            return blnReturn;
        }

        /// <summary>
        /// Assigns the GrilleApp Float Question to a single Window
        /// </summary>
        public bool ApplyGrilleAppQuestionToWindow(Question qCommon, float a, AWindow oW, AnsweredBy answeredBy)
        {
            bool blnReturn = false;

            if (oW.Grilleapp != null)
            {
                Question oCurrQuestion = oW.Grilleapp.Questions[qCommon.BackendName];

                if (oCurrQuestion != null)
                {
                    if (a != oCurrQuestion.CurrentFloatValue)
                    {
                        blnReturn = true;
                        oW.TrackQuestionChange(oCurrQuestion, a, answeredBy);
                    }
                }
            }

            return blnReturn;
        }

        #endregion Set GrilleApp Question

        #endregion Grille Pattern Question FUnctions

        #region Attribute Functions

        /// <summary>
        /// Applies the specified Guid based Question to all of the quote windows that share the
        /// same QuestionGroup
        /// </summary>
        public bool ApplyQuestionToWindowList(QuestionGroup qgCommon, Question qCommon, Guid a, WindowList wl, AnsweredBy answeredBy)
        {
            bool blnReturn = false;

            foreach (AWindow oW in wl)
            {
                // Disposed windows are skipped and count as unchanged.
                if (!oW.Disposed)
                {
                    blnReturn = ApplyQuestionToWindow(qgCommon, qCommon, a, oW, answeredBy) || blnReturn;
                }
            }

            return blnReturn;
        }

        /// <summary>
        /// Applies the specified Guid based Question to the window and its subwindows
        /// </summary>
        public bool ApplyQuestionToWindow(QuestionGroup qgCommon, Question qCommon, Guid a, AWindow oW, AnsweredBy answeredBy)
        {
            bool blnAnswerSet = false;

            // The question group and question are found by BackendName, and the window's question
            // must also carry the same CommonDescriptor as the common one.
            QuestionGroup oQG = oW.QuestionGroups[qgCommon.BackendName];

            if (oQG != null)
            {
                Question oCurrQuestion = oQG.Questions[qCommon.BackendName];

                if (oCurrQuestion != null)
                {

                    if (oCurrQuestion.CommonDescriptor == qCommon.CommonDescriptor)
                    {

                        Answer oA = oCurrQuestion.Answers[a];

                        // A missing, hidden or already current answer records nothing, but the
                        // sub-units below are still visited.
                        if (oA != null &&
                            oA.Visible &&
                            (oA != oCurrQuestion.CurrentAnswer))
                        {
                            blnAnswerSet = true;
                            oW.TrackQuestionChange(oCurrQuestion, oA, answeredBy);
                        }
                    }

                }
            }

            // Sub-units shown separately are left out; all others receive the same answer
            // recursively, and their results are ORed into the return value.
            foreach (AWindow oSubW in oW.SubUnits)
            {
                if (!oSubW.SubUnitShownSeparate)
                {
                    blnAnswerSet = ApplyQuestionToWindow(qgCommon, qCommon, a, oSubW, answeredBy) || blnAnswerSet;
                }
            }

            return blnAnswerSet;
        }

        /// <summary>
        /// Applies the specified String based Question to all of the quote windows that share the
        /// same QuestionGroup
        /// </summary>
        public bool ApplyQuestionToWindowList(QuestionGroup qgCommon, Question qCommon, string a, WindowList wl, AnsweredBy answeredBy)
        {
            bool blnReturn = false;

            foreach (AWindow oW in wl)
            {
                if (!oW.Disposed)
                {
                    blnReturn = ApplyQuestionToWindow(qgCommon, qCommon, a, oW, answeredBy) || blnReturn;
                }
            }

            return blnReturn;
        }

        /// <summary>
        /// Applies the specified String based Question to the window and its subwindows
        /// </summary>
        public bool ApplyQuestionToWindow(QuestionGroup qgCommon, Question qCommon, string a, AWindow oW, AnsweredBy answeredBy)
        {
            bool blnAnswerSet = false;

            QuestionGroup oQG = oW.QuestionGroups[qgCommon.BackendName];

            if (oQG != null)
            {
                Question oCurrQuestion = oQG.Questions[qCommon.BackendName];

                if (oCurrQuestion != null)
                {
                    if (oCurrQuestion.CommonDescriptor == qCommon.CommonDescriptor)
                    {
                        if (a != oCurrQuestion.CurrentStringValue)
                        {
                            blnAnswerSet = true;
                            oW.TrackQuestionChange(oCurrQuestion, a, answeredBy);
                        }
                    }
                }
            }

            foreach (AWindow oSubW in oW.SubUnits)
            {
                if (!oSubW.SubUnitShownSeparate)
                {
                    blnAnswerSet = ApplyQuestionToWindow(qgCommon, qCommon, a, oSubW, answeredBy) || blnAnswerSet;
                }
            }

            return blnAnswerSet;
        }

        /// <summary>
        /// Applies the specified Float based Question to all of the quote windows that share the
        /// same QuestionGroup
        /// </summary>
        public bool ApplyQuestionToWindowList(QuestionGroup qgCommon, Question qCommon, float a, WindowList wl, AnsweredBy answeredBy)
        {
            bool blnReturn = false;

            foreach (AWindow oW in wl)
            {
                if (!oW.Disposed)
                {
                    blnReturn = ApplyQuestionToWindow(qgCommon, qCommon, a, oW, answeredBy) || blnReturn;
                }
            }

            return blnReturn;
        }

        /// <summary>
        /// Applies the specified Float based Question to the window and its subwindows
        /// </summary>
        public bool ApplyQuestionToWindow(QuestionGroup qgCommon, Question qCommon, float a, AWindow oW, AnsweredBy answeredBy)
        {
            bool blnAnswerSet = false;

            QuestionGroup oQG = oW.QuestionGroups[qgCommon.BackendName];

            if (oQG != null)
            {
                Question oCurrQuestion = oQG.Questions[qCommon.BackendName];

                if (oCurrQuestion != null)
                {
                    if (oCurrQuestion.CommonDescriptor == qCommon.CommonDescriptor)
                    {
                        // Floats are compared exactly, so a value that differs only by rounding
                        // still counts as a change.
                        if (a != oCurrQuestion.CurrentFloatValue)
                        {
                            blnAnswerSet = true;
                            oW.TrackQuestionChange(oCurrQuestion, a, answeredBy);
                        }
                    }
                }
            }

            foreach (AWindow oSubW in oW.SubUnits)
            {
                if (!oSubW.SubUnitShownSeparate)
                {
                    blnAnswerSet = ApplyQuestionToWindow(qgCommon, qCommon, a, oSubW, answeredBy) || blnAnswerSet;
                }
            }

            return blnAnswerSet;
        }

        #endregion Attribute Functions

        #region Dimension Functions

        /// <summary>
        /// Applies the specified Float based Dimension Value to all of the quote windows that share the
        /// same Dimension
        /// </summary>
        public bool ApplyDimensionToWindowList(Dimension dimCommon, float a, WindowList wl, AWindowset ParentWS, AnsweredBy answeredBy)
        {
            bool blnReturn = false;
            bool blnWSWidthChange = false;

            foreach (AWindow oW in wl)
            {
                if (!oW.Disposed)
                {
                    // Common is passed as true and reaches SetWindowWidth and SetWindowHeight
                    // inverted. The width-change flag is collected across all windows and their
                    // sub-units so that the stack is re-centred only once.
                    blnReturn = ApplyDimensionToWindow(dimCommon, a, false, oW, ParentWS, false, true, ref blnWSWidthChange, answeredBy) || blnReturn;
                }
            }

            // The flag is set only when ParentWS is non-null, so CenterStack never receives null
            // here, and it does nothing unless the windowset is centre stacked.
            if (blnWSWidthChange)
            {
                CenterStack(ParentWS);
            }

            return blnReturn;
        }

        /// <summary>
        /// Single-window entry: Common is false and the caller's Mirror is honoured; a width change
        /// re-centres the stack before returning.
        /// </summary>
        public bool ApplyDimensionToWindow(Dimension dimCommon, float a, AWindow oW, AWindowset ParentWS, bool Mirror, AnsweredBy answeredBy)
        {
            bool blnWSWidthChange = false;
            bool blnReturn = ApplyDimensionToWindow(dimCommon, a, false, oW, ParentWS, Mirror, false, ref blnWSWidthChange, answeredBy);
            if (blnWSWidthChange)
            {
                CenterStack(ParentWS);
            }

            return blnReturn;
        }

        /// <summary>
        /// Value must be a boxed Guid when ValueIsGuid is true and a boxed float otherwise; the
        /// unboxing casts below throw InvalidCastException for any other type, a boxed double
        /// included.
        /// </summary>
        private bool ApplyDimensionToWindow(Dimension dimCommon, object Value, bool ValueIsGuid, AWindow oW, AWindowset ParentWS,
            bool Mirror, bool Common, ref bool WindowsetWidthChange, AnsweredBy answeredBy)
        {
            bool blnReturn = false;

            Dimension oDim = oW.Dimensions[dimCommon.BackendName];

            if (oDim != null)
            {

                // Only a dimension with the same CommonDescriptor as the common one is changed;
                // sub-units are visited either way.
                if (oDim.CommonDescriptor == dimCommon.CommonDescriptor)
                {
                    // Only the value that matches ValueIsGuid is read later; the other is set to
                    // Guid.Empty or 0.
                    Guid g = ValueIsGuid ? (Guid)Value : Guid.Empty;
                    float a = ValueIsGuid ? 0 : (float)Value;

                    Answer oA = null;

                    bool ValueDiffers;

                    if (ValueIsGuid)
                    {
                        oA = oDim.Answers[g];

                        // A Guid counts as a change only when it names a visible answer other than
                        // the current one.
                        ValueDiffers = oA != null && oA.Visible && (oDim.CurrentAnswer != oA);
                    }
                    else
                    {
                        ValueDiffers = (a != oDim.Value);
                    }

                    if (ValueDiffers)
                    {
                        blnReturn = true;

                        if (!ValueIsGuid)
                        {
                            // A float change is recorded on the window at once; for a top-level
                            // window the windowset call below also receives it.
                            oW.TrackDimensionChange(oDim, a, answeredBy);
                            if (!string.IsNullOrEmpty(oDim.TargetDimension))
                            {
                                // A non-empty TargetDimension from the window's dimension is
                                // copied onto the common dimension, so the object passed in by the
                                // caller is modified.
                                dimCommon.TargetDimension = oDim.TargetDimension;
                            }
                        }

                        // Guid answers are tracked on the window at the end unless the windowset
                        // takes over. For a top-level window with a parent windowset and a
                        // Width-only dimension, only SetWindowWidth receives the answer; for Both,
                        // TrackChange stays true and both receive it. Floats never reach the final
                        // tracking step.
                        bool TrackChange = ValueIsGuid;

                        // The windowset is involved only for top-level windows, those with
                        // SubUnitType NotSpecified, and only when ParentWS is given.
                        if (ParentWS != null && oW.SubUnitType == SubUnitTypes.NotSpecified)
                        {
                            if (oDim.MeasurementKind == MeasurementTypes.Width ||
                                oDim.MeasurementKind == MeasurementTypes.Both)
                            {
                                // Mirroring applies when the window always mirrors or the caller
                                // asked for it; whether the dimension is Both, and the inverted
                                // Common, are passed on as well.
                                ParentWS.SetWindowWidth(oW.ID, ValueIsGuid ? oA : (object)a, ValueIsGuid, (oW.AllwaysMirror || Mirror),
                                    (oDim.MeasurementKind == MeasurementTypes.Both), !Common, dimCommon, answeredBy);

                                TrackChange = TrackChange && oDim.MeasurementKind == MeasurementTypes.Both;

                                // Tells the public caller to re-centre the stack once all windows
                                // are done.
                                WindowsetWidthChange = true;
                            }
                            else if (!ValueIsGuid && oDim.MeasurementKind == MeasurementTypes.Height)
                            {
                                // Height goes to the windowset only for float values; a Guid
                                // height answer falls through to the window-level tracking below.
                                ParentWS.SetWindowHeight(oW.ID, a, !Common, answeredBy);
                            }
                        }

                        if (TrackChange)
                        {
                            oW.TrackDimensionChange(oDim, oA, answeredBy);
                            if (!string.IsNullOrEmpty(oDim.TargetDimension))
                            {
                                dimCommon.TargetDimension = oDim.TargetDimension;
                            }
                        }
                    }
                }

            }

            // Sub-units receive the same value, ParentWS and flags, and through the ref flag any
            // of them can request re-centring.
            foreach (AWindow oSubW in oW.SubUnits)
            {
                if (!oSubW.SubUnitShownSeparate)
                {
                    blnReturn = ApplyDimensionToWindow(dimCommon, Value, ValueIsGuid, oSubW,
                        ParentWS, Mirror, Common, ref WindowsetWidthChange, answeredBy) || blnReturn;
                }
            }

            return blnReturn;
        }

        /// <summary>
        /// Applies the specified Guid based Dimension Value to all of the quote windows that share the
        /// same Dimension
        /// </summary>
        public bool ApplyDimensionToWindowList(Dimension dimCommon, Guid a, WindowList wl, AWindowset ParentWS, AnsweredBy answeredBy)
        {
            bool blnReturn = false;
            bool blnWSWidthChange = false;

            foreach (AWindow oW in wl)
            {
                if (!oW.Disposed)
                {
                    blnReturn = ApplyDimensionToWindow(dimCommon, a, true, oW, ParentWS, false, true, ref blnWSWidthChange, answeredBy) || blnReturn;
                }
            }

            if (blnWSWidthChange)
            {
                CenterStack(ParentWS);
            }

            return blnReturn;
        }

        public bool ApplyDimensionToWindow(Dimension dimCommon, Guid a, AWindow oW, AWindowset ParentWS, bool Mirror, AnsweredBy answeredBy)
        {
            bool blnWSWidthChange = false;
            bool blnReturn = ApplyDimensionToWindow(dimCommon, a, true, oW, ParentWS, Mirror, false, ref blnWSWidthChange, answeredBy);
            if (blnWSWidthChange)
            {
                CenterStack(ParentWS);
            }

            return blnReturn;
        }

        #endregion Dimension Functions

        #region Group Functions

        public bool ApplyDimensionToWindowGroup(Dimension ChangedDimension, Answer NewAnswer, AWindowGroup SourceWindowGroup, AnsweredBy answeredBy)
        {
            // NewAnswer must not be null, because its ID is read before forwarding.
            return ApplyDimensionToWindowGroup(ChangedDimension, NewAnswer.ID, SourceWindowGroup, answeredBy);
        }

        public bool ApplyDimensionToWindowGroup(Dimension ChangedDimension, Guid NewAnswerID, AWindowGroup SourceWindowGroup, AnsweredBy answeredBy)
        {
            bool blnReturn = false;

            Dimension oDim = SourceWindowGroup.Dimensions[ChangedDimension.BackendName];

            if (oDim != null)
            {
                if (oDim.CommonDescriptor == ChangedDimension.CommonDescriptor)
                {
                    Answer oA = oDim.Answers[NewAnswerID];

                    // Unlike the window paths, the group-level answer is not required to be
                    // Visible.
                    if (oA != null && (oDim.CurrentAnswer != oA))
                    {
                        blnReturn = true;
                        SourceWindowGroup.TrackDimensionChange(oDim, oA, answeredBy);
                    }
                }
            }

            foreach (AWindow oWin in SourceWindowGroup.SubUnits)
            {
                if (!oWin.SubUnitShownSeparate)
                {
                    // Sub-units are updated with a null ParentWS, so the windowset branch is
                    // skipped and no re-centring takes place.
                    blnReturn = ApplyDimensionToWindow(ChangedDimension, NewAnswerID, oWin, null, false, answeredBy) || blnReturn;
                }
            }

            return blnReturn;
        }

        public bool ApplyDimensionToWindowGroup(Dimension ChangedDimension, float NewValue, AWindowGroup SourceWindowGroup, AnsweredBy answeredBy)
        {
            bool blnReturn = false;

            Dimension oDim = SourceWindowGroup.Dimensions[ChangedDimension.BackendName];

            if (oDim != null)
            {
                if (oDim.CommonDescriptor == ChangedDimension.CommonDescriptor)
                {
                    // The group's own dimension is compared exactly and recorded on the group
                    // itself before its sub-units are updated.
                    if (oDim.Value != NewValue)
                    {
                        blnReturn = true;
                        SourceWindowGroup.TrackDimensionChange(oDim, NewValue, answeredBy);
                    }
                }
            }

            foreach (AWindow oWin in SourceWindowGroup.SubUnits)
            {
                if (!oWin.SubUnitShownSeparate)
                {
                    blnReturn = ApplyDimensionToWindow(ChangedDimension, NewValue, oWin, null, false, answeredBy) || blnReturn;
                }
            }

            return blnReturn;
        }

        #endregion Group Functions

        #region Wrapping Functions

        /// <summary>
        /// Applies the specified String based Question to a Wrapping
        /// </summary>
        public bool ApplyQuestionToWrapping(QuestionGroup qgCommon, Question qCommon, string a, Guid MullWindowGroupID, AnsweredBy answeredBy)
        {
            bool blnReturn = false;

            #region find the WrappingDLL

            // The mull window group is found by ID; only the first match is updated, and an
            // unknown ID returns false.
            foreach (AMullWindowGroup oM in m_oWG.mullWindowGroups)
            {
                if (oM.ID == MullWindowGroupID)
                {
                    #region update QuestionGroup Question

                    // The wrapping's question group and question are found by BackendName;
                    // CommonDescriptor is not compared in the wrapping methods.
                    QuestionGroup oQ = oM.WrappingDLL.QuestionGroups[qgCommon.BackendName];

                    if (oQ != null)
                    {
                        Question oCurrQuestion = oQ.Questions[qCommon.BackendName];

                        if (oCurrQuestion != null)
                        {
                            if (a != oCurrQuestion.CurrentStringValue)
                            {
                                blnReturn = true;
                                oM.WrappingDLL.TrackQuestionChange(oCurrQuestion, a, answeredBy);
                            }
                        }
                    }

                    #endregion update QuestionGroup Question

                    break;
                }
            }

            #endregion find the WrappingDLL

            return blnReturn;
        }

        /// <summary>
        /// Applies the specified Float based Question to a Wrapping
        /// </summary>
        public bool ApplyQuestionToWrapping(QuestionGroup qgCommon, Question qCommon, float a, Guid MullWindowGroupID, AnsweredBy answeredBy)
        {
            bool blnReturn = false;

            #region find the WrappingDLL

            foreach (AMullWindowGroup oM in m_oWG.mullWindowGroups)
            {
                if (oM.ID == MullWindowGroupID)
                {
                    #region update QuestionGroup Question

                    QuestionGroup oQ = oM.WrappingDLL.QuestionGroups[qgCommon.BackendName];

                    if (oQ != null)
                    {
                        Question oCurrQuestion = oQ.Questions[qCommon.BackendName];

                        if (oCurrQuestion != null)
                        {
                            if (a != oCurrQuestion.CurrentFloatValue)
                            {
                                blnReturn = true;
                                oM.WrappingDLL.TrackQuestionChange(oCurrQuestion, a, answeredBy);
                            }
                        }
                    }

                    #endregion update QuestionGroup Question

                    break;
                }
            }

            #endregion find the WrappingDLL

            return blnReturn;
        }

        /// <summary>
        /// Applies the specified Guid based Question to a Wrapping
        /// </summary>
        public bool ApplyQuestionToWrapping(QuestionGroup qgCommon, Question qCommon, Guid a, Guid MullWindowGroupID, AnsweredBy answeredBy)
        {
            bool blnReturn = false;

            #region find the WrappingDLL

            foreach (AMullWindowGroup oM in m_oWG.mullWindowGroups)
            {
                if (oM.ID == MullWindowGroupID)
                {
                    #region update QuestionGroup Question

                    QuestionGroup oQ = oM.WrappingDLL.QuestionGroups[qgCommon.BackendName];

                    if (oQ != null)
                    {
                        Question oCurrQuestion = oQ.Questions[qCommon.BackendName];

                        if (oCurrQuestion != null)
                        {
                            Answer oA = oCurrQuestion.Answers[a];

                            // A Guid answer must exist, be visible and differ from the current
                            // answer before it is recorded on the wrapping.
                            if (oA != null &&
                                    oA.Visible &&
                                    (oA != oCurrQuestion.CurrentAnswer))
                            {
                                blnReturn = true;
                                oM.WrappingDLL.TrackQuestionChange(oCurrQuestion, oA, answeredBy);
                            }
                        }
                    }

                    #endregion update QuestionGroup Question

                    break;
                }
            }

            #endregion find the WrappingDLL

            return blnReturn;
        }

        #endregion Wrapping Functions

        #region WindowSet Functions

        /// <summary>
        /// Only centre-stacked windowsets are re-centred; windows are re-filled because
        /// SkipFillWindows is false, and the result of ApplyCenterStack is discarded.
        /// </summary>
        private void CenterStack(AWindowset oWS)
        {
            if (oWS.CenterStacked)
            {
                ApplyCenterStack(oWS, false);
            }
        }

        /// <param name="SkipFillWindows">Optimization: Normally, this method calls UpperWS.FillWindows to make sure
        /// that the window width reflects the gap adjustments within the windowset.
        /// We do not need this method call if the window border change is done while loading.</param>
        public bool ApplyCenterStack(AWindowset UpperWS, bool SkipFillWindows)
        {
            bool blnWidthChange = false;

            // The window group supplies the lower windowset; without one there is nothing to
            // centre over, and false is returned.
            AWindowset oLWS = m_oWG.GetLowerWindowsetForCenterStack(UpperWS);

            if (oLWS != null)
            {
                if (!SkipFillWindows)
                {
                    // Runs before UpperWS.Width is read below, so any width it changes is included
                    // in the centring.
                    UpperWS.FillWindowsWrap();
                }

                float fGLWSWidth = oLWS.Width;
                // Negative widths are treated as zero for both windowsets.
                if (fGLWSWidth < 0)
                {
                    fGLWSWidth = 0;
                }

                float fGUWSWidth = UpperWS.Width;
                if (fGUWSWidth < 0)
                {
                    fGUWSWidth = 0;
                }

                // Centres the upper windowset over the lower one. With a lower StartX of 100, a
                // lower width of 1200 and an upper width of 800, 100 + (1200 - 800) / 2 = 300. An
                // upper wider than the lower starts left of it: 100 + (800 - 1200) / 2 = -100.
                float fNewX = oLWS.StartX + ((fGLWSWidth - fGUWSWidth) / 2);

                // StartX is assigned, and true returned, only when the position actually moves.
                if (fNewX != UpperWS.StartX)
                {
                    blnWidthChange = true;
                    UpperWS.StartX = fNewX;
                }
            }

            return blnWidthChange;
        }

        #endregion WindowSet Functions
    }
}
