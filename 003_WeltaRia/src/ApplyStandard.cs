/*
 * Copies a saved standard's values onto a window set or onto one window. The first
 * ApplyStandardToWindowSet overload rebuilds the windows through the NumberWide layout question
 * when their count differs from the standard. It then pushes the standard's height and width onto
 * the set's dimensions, refills the windows and runs the set's after-standard and status hooks.
 * The second overload hands a serialized standard to the set's own loader. ApplyStandardToWindow
 * loads the serialization into a clone of the window, then copies dimensions, question groups,
 * sub-units, parent wrapping questions, grille app and grille pattern onto the real window through
 * its Track* change methods. UpdateSubUnitInfo does the dimension and question part recursively
 * for sub-units.
 */
using System;
using System.Linq;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary;
using System.Collections;
using System.Windows.Media;

namespace WeltaRia
{
    /// <summary>
    /// Holds no fields, so one instance can serve any number of calls; all state lives in the
    /// window set, window and standard objects passed in.
    /// </summary>
    public class ApplyStandard
    {
        public ApplyStandard()
        {
        }

        // Checks to see if we need to apply the standard to the setoffsets
        public bool ApplyStandardToWindowSet(AWindowset oWS, WeltaRia.Data.IDataAccess oIDA, Standard s, AnsweredBy answeredBy)
        {
            // See if we have the correct number of Windows
            if (oWS.Windows.Count != s.NumberWide)
            {
                // A count mismatch drops every existing window from the set, so nothing from the
                // old windows survives; the set is rebuilt from the layout question below.
                oWS.Windows.Clear();

                // Every NumberWide layout question gets the answer whose FloatValue equals the
                // standard's NumberWide exactly. For example, NumberWide 3 selects the answer with
                // FloatValue 3.0. If no answer matches, the question keeps its old answer even
                // though the windows were already cleared.
                foreach (Question q in oWS.LayoutQuestions)
                {
                    if (q.LayoutQuestionType == LayoutQuestionTypes.NumberWide)
                    {
                        foreach (Answer a in q.Answers)
                        {
                            if (a.FloatValue == s.NumberWide)
                            {
                                // Records the choice together with the caller's AnsweredBy, so the
                                // selection is traced to the standard rather than to the user.
                                q.SetCurrentAnswerAndAnsweredBy(a, answeredBy);
                                // Stops at the first matching answer, so a duplicate FloatValue
                                // later in the list is never selected.
                                break;
                            }
                        }
                    }
                }

                // Runs after the NumberWide answer is set so the layout change sees the new count;
                // it runs even when no answer matched.
                oWS.ApplyLayoutChangesWrap();

            }

            //check the Dimensions
            foreach (Dimension d in oWS.Dimensions)
            {
                // Multi-choice numeric dimensions are skipped because TrackDimensionChange is
                // given a raw number here, not an Answer. Any other type, text choices included,
                // passes this check and receives the float.
                if (d.MeasurementKind == MeasurementTypes.Height && d.QuestionType != QuestionTypes.MultiChoiceNumeric)
                {
                    // Height and width are checked separately, so a dimension whose kind is
                    // neither, such as a fabric width, is left unchanged at set level.
                    oWS.TrackDimensionChange(d, s.Height, answeredBy);
                }
                if (d.MeasurementKind == MeasurementTypes.Width && d.QuestionType != QuestionTypes.MultiChoiceNumeric)
                {
                    oWS.TrackDimensionChange(d, s.Width, answeredBy);
                }
            }

            // Filling comes after all dimension changes so the windows are filled from the new
            // sizes; the two hooks below then see the filled windows.
            oWS.FillWindowsWrap();

            // Runs before CheckStandardStatus, so the status check sees whatever this hook records
            // about the standard.
            oWS.AfterStandardApplied(s);

            oWS.CheckStandardStatus();

            // Always true; nothing in this method reports a failure.
            return true;
        }

        /// <summary>
        /// Ignores oIDA and fMirrorHold and passes only the serialization, the mull-group flag and
        /// the standard to the set's loader; returns true whatever the loader does.
        /// </summary>
        public bool ApplyStandardToWindowSet(AWindowset oWS, string serialization, WeltaRia.Data.IDataAccess oIDA, bool fMirrorHold, bool CreateMullWindowGroupsAfterCreatingWindows, Standard s)
        {
            oWS.LoadStandardSerialization(serialization, CreateMullWindowGroupsAfterCreatingWindows, s);

            return true;
        }

        /// <summary>
        /// Returns false only when the serialization is null or empty, and then leaves the window
        /// untouched; otherwise every section below runs and the result is true. Values are taken
        /// from a deserialized clone and matched onto the real window.
        /// </summary>
        public bool ApplyStandardToWindow(AWindowset oWS, AWindow oW, string serialization, WeltaRia.Data.IDataAccess oIDA, bool fMirrorHold, bool CallFillWindows, Guid GroupID, Standard s, AnsweredBy answeredBy = AnsweredBy.Initialization)
        {
            // Stays false unless the serialization branch runs to its end.
            bool bRVal = false;

            if (!string.IsNullOrEmpty(serialization))
            {
                // clone the WindowSet so we don't mess around with the real WindowSet questions
                AWindow oTempW = (AWindow)oW.Clone(true);
                // The clone holds the standard's values, so the real window changes only through
                // the tracked calls below, which record AnsweredBy.
                oTempW.LoadSerialization(serialization, false);

                // WORKAROUND: the wrapping, and bahind locking questions were not correctly pulled from db.
                // thus the WindowType property cref="WeltaRia.Data.WindowKinds" has the right value.
                // We overwrite them here and continue as long nothing changes.
                oW.WindowType = oTempW.WindowType;

                // The group's question lists filter which sub-unit questions and which
                // grille-glass questions are copied. The direct cast throws InvalidCastException
                // if GetStandardGroup returns another type.
                StandardGroupQuestions sg = (StandardGroupQuestions)oIDA.GetStandardGroup(GroupID);

                #region Check and apply Dimensions
                //For each Dimension, see if this Group has a dimensions that match it, and catch it's value accordingly
                foreach (Dimension d in oTempW.Dimensions)
                {
                    // Dimensions are paired by BackendName. The break after the switch stops at
                    // the first real dimension with that name, so a duplicate name on the real
                    // window gets no value.
                    foreach (Dimension dReal in oW.Dimensions)
                    {
                        if (dReal.BackendName == d.BackendName)
                        {
                            // Only FreeNumeric and the two multi-choice types are handled; any
                            // other question type on a matched dimension is skipped.
                            switch (d.QuestionType)
                            {
                                // A free numeric value is recorded on the dimension and then also
                                // sent to the window set as a width or height, so the set's
                                // geometry follows the window.
                                case QuestionTypes.FreeNumeric:
                                    float iTemp;
                                    iTemp = d.Value;
                                    oW.TrackDimensionChange(dReal, iTemp, answeredBy);


                                    // AllwaysMirror on the window forces mirroring on; otherwise
                                    // the caller's fMirrorHold decides.
                                    bool fMirrorHold1 = false;
                                    if (oW.AllwaysMirror)
                                    {
                                        fMirrorHold1 = true;
                                    }
                                    else
                                    {
                                        fMirrorHold1 = fMirrorHold;
                                    }

                                    // Width and fabric width both go through SetWindowWidth; the
                                    // fourth argument is true only for fabric width.
                                    if (d.MeasurementKind == MeasurementTypes.Width || d.MeasurementKind == MeasurementTypes.FabricWidth)
                                    {
                                        // Measurement kinds other than width, fabric width and
                                        // height only get the TrackDimensionChange above.
                                        oWS.SetWindowWidth(oW.ID, iTemp, fMirrorHold1, d.MeasurementKind == MeasurementTypes.FabricWidth, answeredBy);
                                    }
                                    else if (d.MeasurementKind == MeasurementTypes.Height)
                                    {
                                        oWS.SetWindowHeight(oW.ID, iTemp, answeredBy);
                                    }
                                    break;

                                // Choice dimensions are matched by the answer's BackendName
                                // against the clone's current answer; a clone with no current
                                // answer leaves the real dimension as it is.
                                case QuestionTypes.MultiChoiceNumeric:
                                case QuestionTypes.MultiChoiceText:
                                    // Only width and fabric width are pushed to the window set in
                                    // this branch; a chosen height stays on the dimension alone.
                                    foreach (Answer a in dReal.Answers)
                                    {
                                        if (d.CurrentAnswer != null)
                                        {
                                            if (a.BackendName == d.CurrentAnswer.BackendName)
                                            {
                                                oW.TrackDimensionChange(dReal, a, answeredBy);

                                                bool fMirrorHold2 = false;
                                                if (oW.AllwaysMirror)
                                                {
                                                    fMirrorHold2 = true;
                                                }
                                                else
                                                {
                                                    fMirrorHold2 = fMirrorHold;
                                                }

                                                if (d.MeasurementKind == MeasurementTypes.Width || d.MeasurementKind == MeasurementTypes.FabricWidth)
                                                {
                                                    oWS.SetWindowWidth(oW.ID, a, fMirrorHold2, d.MeasurementKind == MeasurementTypes.FabricWidth, answeredBy);
                                                }
                                                // Leaves the answer loop after the first match.
                                                break;
                                            }
                                        }
                                    }
                                    break;
                            }
                            break;
                        }
                    }
                }
                #endregion Check and apply Dimensions

                #region Check and apply Questions
                //For each Question Group
                foreach (QuestionGroup qg in oTempW.QuestionGroups)
                {
                    // Groups, then questions, are paired by BackendName. Unlike the wrapping and
                    // grille-app sections, answers are copied here whether or not the standard
                    // answered them, so a FreeNumeric question copies its value even when it is 0.
                    foreach (QuestionGroup qgReal in oW.QuestionGroups)
                    {
                        //If this group matches the Group in this Standard
                        if (qgReal.BackendName == qg.BackendName)
                        {
                            //then for each Question
                            foreach (Question q in qg.Questions)
                            {
                                //go through each question in the real Group
                                foreach (Question qReal in qgReal.Questions)
                                {
                                    //if it matches the question in this Group
                                    if (q.BackendName == qReal.BackendName)
                                    {
                                        //handle the Question accordingly
                                        switch (q.QuestionType)
                                        {
                                            // Free values are copied as they are; choice questions
                                            // must find a real Answer object instead.
                                            case QuestionTypes.FreeNumeric:
                                                oW.TrackQuestionChange(qReal, q.CurrentFloatValue, answeredBy);
                                                break;

                                            case QuestionTypes.FreeText:
                                                oW.TrackQuestionChange(qReal, q.CurrentStringValue, answeredBy);
                                                break;

                                            // Numeric choices match on FloatValue, so the real
                                            // answer list may order or name its answers
                                            // differently from the clone.
                                            case QuestionTypes.MultiChoiceNumeric:
                                                if (q.CurrentAnswer != null)
                                                {
                                                    foreach (Answer a in qReal.Answers)
                                                    {
                                                        if (a.FloatValue == q.CurrentAnswer.FloatValue)
                                                        {
                                                            oW.TrackQuestionChange(qReal, a, answeredBy);
                                                            break;
                                                        }
                                                    }
                                                }
                                                break;

                                            // Text choices match on DisplayName, not BackendName;
                                            // two answers sharing a display name resolve to the
                                            // first one in the list.
                                            case QuestionTypes.MultiChoiceText:
                                                if (q.CurrentAnswer != null)
                                                {
                                                    foreach (Answer a in qReal.Answers)
                                                    {
                                                        if (a.DisplayName == q.CurrentAnswer.DisplayName)
                                                        {
                                                            oW.TrackQuestionChange(qReal, a, answeredBy);
                                                            break;
                                                        }
                                                    }
                                                }
                                                break;

                                        }
                                        // Stops after the first real question with a matching
                                        // name.
                                        break;
                                    }
                                }
                            }
                        }
                    }

                }
                #endregion Check and apply Questions

                #region SubUnits
                // Sub-units are applied only when both windows have a non-empty list. Each
                // template sub-unit goes to the first real sub-unit with the same SubUnitType and
                // SubUnitName; unmatched ones are skipped.
                if (oTempW.SubUnits != null && oW.SubUnits != null && oTempW.SubUnits.Count > 0 && oW.SubUnits.Count > 0)
                {

                    foreach (AWindow oSubTemp in oTempW.SubUnits)
                    {
                        foreach (AWindow oSubReal in oW.SubUnits)
                        {
                            if (oSubTemp.SubUnitType == oSubReal.SubUnitType && oSubTemp.SubUnitName == oSubReal.SubUnitName)
                            {
                                UpdateSubUnitInfo(oSubTemp, oSubReal, sg);
                                break;
                            }
                        }

                    }
                }
                #endregion SubUnits

                #region Wrapping
                // Wrapping questions are read from the serialization itself, not from the clone,
                // and are applied only when the window has a parent wrapping. Changes are tracked
                // on that wrapping object, not on the window.
                QuestionGroupList slWrapping = oW.GetStandardWrappingQuestions(serialization);

                if (oW.ParentWrapping != null)
                {
                    foreach (QuestionGroup oQWT in slWrapping)
                    {
                        foreach (QuestionGroup oQWP in oW.ParentWrapping.QuestionGroups)
                        {
                            if (oQWP.BackendName == oQWT.BackendName)//this group matches the group in this standard
                            {
                                foreach (Question oQT in oQWT.Questions)
                                {
                                    // Questions the standard never answered (AnsweredBy.None) are
                                    // skipped, so they keep the wrapping's current values.
                                    if (oQT.AnsweredBy != AnsweredBy.None)
                                    {
                                        foreach (Question oQP in oQWP.Questions)
                                        {
                                            // Wrapping questions are paired by QuestionID, whereas
                                            // the other sections pair by BackendName.
                                            if (oQT.QuestionID == oQP.QuestionID)
                                            {
                                                //handle question in this standard
                                                switch (oQP.QuestionType)
                                                {
                                                    case QuestionTypes.FreeNumeric:
                                                        oW.ParentWrapping.TrackQuestionChange(oQP, oQT.CurrentFloatValue, answeredBy);
                                                        break;

                                                    case QuestionTypes.FreeText:
                                                        oW.ParentWrapping.TrackQuestionChange(oQP, oQT.CurrentStringValue, answeredBy);
                                                        break;

                                                    // The numeric choice is matched against the
                                                    // template's CurrentFloatValue, not its
                                                    // CurrentAnswer; no answer matching that value means
                                                    // no change.
                                                    case QuestionTypes.MultiChoiceNumeric:

                                                        foreach (Answer a in oQP.Answers)
                                                        {
                                                            if (a.FloatValue == oQT.CurrentFloatValue)
                                                            {
                                                                oW.ParentWrapping.TrackQuestionChange(oQP, a, answeredBy);
                                                                break;
                                                            }
                                                        }

                                                        break;

                                                    // The text choice compares the answer's StringValue
                                                    // with the template's CurrentStringValue, unlike the
                                                    // DisplayName match used for window questions.
                                                    case QuestionTypes.MultiChoiceText:

                                                        foreach (Answer a in oQP.Answers)
                                                        {
                                                            if (a.StringValue == oQT.CurrentStringValue)
                                                            {
                                                                oW.ParentWrapping.TrackQuestionChange(oQP, a, answeredBy);
                                                                break;
                                                            }
                                                        }
                                                        break;


                                                }
                                                // Ends the search for this template question once
                                                // its QuestionID has been handled.
                                                break;
                                            }
                                        }
                                    }
                                }
                            }

                        }

                    }
                }
                #endregion Wrapping

                #region Fab Treatment
                // The standard's grille app is used only if its GAI appears among the window's
                // AllGrilleApps; otherwise the window keeps its current app and no grille-app
                // questions are copied.
                if (oTempW.Grilleapp != null)
                {
                    bool fGrilleAppFound = false;

                    foreach (AGrilleApp ga in oW.AllGrilleApps)
                    {
                        if (ga.GAI == oTempW.Grilleapp.GAI)
                        {
                            // A fresh app object is fetched, initialized and announced before any
                            // questions are copied, so the copied answers land on the new app
                            // rather than being reset by Initialize.
                            oW.Grilleapp = oW.GetGrilleApp(oTempW.Grilleapp.GAI);
                            oW.Grilleapp.Initialize();
                            oW.GrilleAppChange();
                            fGrilleAppFound = true;
                            break;
                        }
                    }

                    if (fGrilleAppFound)
                    {
                        // Only questions the standard answered are copied. Changes are tracked
                        // through the window, not the grille app, and paired by BackendName.
                        foreach (Question q in oTempW.Grilleapp.Questions)
                        {
                            if (q.AnsweredBy != AnsweredBy.None)
                            {
                                foreach (Question qReal in oW.Grilleapp.Questions)
                                {
                                    if (q.BackendName == qReal.BackendName)
                                    {
                                        //handle the Question accordingly
                                        switch (q.QuestionType)
                                        {
                                            case QuestionTypes.FreeNumeric:
                                                oW.TrackQuestionChange(qReal, q.CurrentFloatValue, answeredBy);
                                                break;

                                            case QuestionTypes.FreeText:
                                                oW.TrackQuestionChange(qReal, q.CurrentStringValue, answeredBy);
                                                break;

                                            case QuestionTypes.MultiChoiceNumeric:
                                                if (q.CurrentAnswer != null)
                                                {
                                                    foreach (Answer a in qReal.Answers)
                                                    {
                                                        if (a.FloatValue == q.CurrentAnswer.FloatValue)
                                                        {
                                                            oW.TrackQuestionChange(qReal, a, answeredBy);
                                                            break;
                                                        }
                                                    }
                                                }
                                                break;

                                            case QuestionTypes.MultiChoiceText:
                                                if (q.CurrentAnswer != null)
                                                {
                                                    foreach (Answer a in qReal.Answers)
                                                    {
                                                        if (a.DisplayName == q.CurrentAnswer.DisplayName)
                                                        {
                                                            oW.TrackQuestionChange(qReal, a, answeredBy);
                                                            break;
                                                        }
                                                    }
                                                }
                                                break;

                                        }
                                        break;
                                    }
                                }
                            }
                        }
                    }
                }

                // The grille pattern is taken only when the standard's GPI appears among the
                // window's AllGrillePatterns; otherwise neither the pattern nor any glass question
                // is copied.
                if (oTempW.Grillepattern != null)
                {
                    bool fGrillePatternFound = false;

                    foreach (AGrillePattern p in oW.AllGrillePatterns)
                    {
                        if (p.GPI == oTempW.Grillepattern.GPI)
                        {
                            // The new pattern is initialized before the standard's bars are copied
                            // in, so Initialize cannot overwrite them.
                            oW.Grillepattern = oW.GetGrillePattern(oTempW.Grillepattern.GPI);
                            oW.Grillepattern.Initialize();
                            oW.Grillepattern.GrilleBarsOriginal = oTempW.Grillepattern.GrilleBarsOriginal.CloneMe();

                            // Need to explicitly copy the TruncationHistory list to handle multi windows.
                            // Due to single WindowSet having Multiple Windows, which contains each one EGrillePattern that shares same TruncationHistory,
                            // Severe error happens for the multi windows tracing missing value of immediate previous window after single window reload.
                            foreach (ArrayList x in oTempW.Grillepattern.TruncationHistory)
                            {
                                // Each inner list gets a new ArrayList, so the window's history
                                // does not share inner lists with the clone. The entries are added
                                // after whatever Initialize left in the history.
                                ArrayList arrTemp = new ArrayList();

                                // The foreach casts each element to int, so the history is
                                // expected to hold only int values.
                                foreach (int i in x)
                                {
                                    arrTemp.Add(i);
                                }

                                oW.Grillepattern.TruncationHistory.Add(arrTemp);
                            }

                            // GrilleBars is cloned last, and GrillePatternChange runs only after
                            // bars and history are in place.
                            oW.Grillepattern.GrilleBars = oTempW.Grillepattern.GrilleBars.CloneMe();
                            oW.GrillePatternChange();
                            fGrillePatternFound = true;
                            break;
                        }
                    }

                    if (fGrillePatternFound)
                    {
                        //refresh Drawing in both lists
                        oTempW.DrawMe();
                        // Both windows are drawn before their glass lists are walked by position.
                        oW.DrawMe();
                        // foreach Glasses Questions 
                        int i = 0;

                        // Glasses are paired by position: the first template glass goes with the
                        // first real glass, and so on. Template glasses beyond the real count are
                        // skipped, but i still advances for each one.
                        foreach (Glass g in oTempW.glass)
                        {
                            if (i <= oW.glass.Count - 1)
                            {
                                Glass gReal = (Glass)oW.glass[i];

                                // mimic the question for the same glass
                                foreach (Question q in g.Questions)
                                {
                                    // A question listed in any StandardGrilleQuestion of the group
                                    // is marked; the loop keeps scanning after a hit, which leaves
                                    // the result unchanged.
                                    Boolean exists = false;

                                    // find the image's metadata match with the given question
                                    foreach (StandardGrilleQuestion sgq in sg.GrillePatternQuestions)
                                    {
                                        if (sgq.Questions.Contains(q.QuestionID))
                                        {
                                            exists = true;
                                        }
                                    }


                                    // do not copy this question, as it has been calculated from the newly downloaded image.
                                    if (!exists)
                                    {
                                        // Remaining glass questions are paired by BackendName and
                                        // copied by type as for window questions, including
                                        // unanswered ones.
                                        foreach (Question qReal in gReal.Questions)
                                        {
                                            if (q.BackendName == qReal.BackendName)
                                            {
                                                //handle the Question accordingly
                                                switch (q.QuestionType)
                                                {
                                                    case QuestionTypes.FreeNumeric:
                                                        oW.TrackQuestionChange(qReal, q.CurrentFloatValue, answeredBy);
                                                        break;

                                                    case QuestionTypes.FreeText:
                                                        oW.TrackQuestionChange(qReal, q.CurrentStringValue, answeredBy);
                                                        break;

                                                    case QuestionTypes.MultiChoiceNumeric:
                                                        if (q.CurrentAnswer != null)
                                                        {
                                                            foreach (Answer a in qReal.Answers)
                                                            {
                                                                if (a.FloatValue == q.CurrentAnswer.FloatValue)
                                                                {
                                                                    oW.TrackQuestionChange(qReal, a, answeredBy);
                                                                    break;
                                                                }
                                                            }
                                                        }
                                                        break;

                                                    case QuestionTypes.MultiChoiceText:
                                                        if (q.CurrentAnswer != null)
                                                        {
                                                            foreach (Answer a in qReal.Answers)
                                                            {
                                                                if (a.DisplayName == q.CurrentAnswer.DisplayName)
                                                                {
                                                                    oW.TrackQuestionChange(qReal, a, answeredBy);
                                                                    break;
                                                                }
                                                            }
                                                        }
                                                        break;

                                                }
                                                break;
                                            }
                                        }
                                    } //close out if (!exists)
                                }

                            }

                            // Advances the position for every template glass, so pairing stays
                            // aligned even when a real glass is missing.
                            i++;
                        }
                    }
                }
                #endregion Fab Treatment

                // Runs after every section above, so the hook sees the fully copied window.
                oW.AfterStandardApplied(s);

                // When false, the window set is not refilled here and that is left to the caller.
                if (CallFillWindows)
                {
                    oWS.FillWindowsWrap();
                }

                // Reached only when the serialization was non-empty; none of the matching steps
                // above changes the result.
                bRVal = true;

            }
            return bRVal;
        }

        /// <summary>
        /// Applies a template sub-unit onto its real sub-unit. It handles dimensions and question
        /// groups only: no wrapping, grille, or window-set width/height updates. Every change is
        /// tagged AnsweredBy.Default whatever the caller passed. It recurses into nested sub-units.
        /// </summary>
        private void UpdateSubUnitInfo(AWindow Temp, AWindow Real, StandardGroupQuestions sg)
        {
            foreach (Dimension d in Temp.Dimensions)
            {
                foreach (Dimension dReal in Real.Dimensions)
                {
                    if (dReal.BackendName == d.BackendName)
                    {
                        switch (d.QuestionType)
                        {
                            // A free numeric dimension is only recorded on the sub-unit; nothing
                            // is sent to the window set.
                            case QuestionTypes.FreeNumeric:
                                float iTemp;
                                iTemp = d.Value;
                                Real.TrackDimensionChange(dReal, iTemp, AnsweredBy.Default);
                                break;

                            case QuestionTypes.MultiChoiceNumeric:
                            case QuestionTypes.MultiChoiceText:
                                // The choice is matched by BackendName of the clone's current
                                // answer; a null current answer leaves the real dimension as it
                                // is.
                                foreach (Answer a in dReal.Answers)
                                {
                                    if (d.CurrentAnswer != null)
                                    {
                                        if (a.BackendName == d.CurrentAnswer.BackendName)
                                        {
                                            Real.TrackDimensionChange(dReal, a, AnsweredBy.Default);
                                            break;
                                        }
                                    }
                                }
                                break;
                        }
                        // Only the first real dimension with the matching name is updated.
                        break;
                    }
                }
            }

            #region Check and apply Questions
            //For each Question Group
            foreach (QuestionGroup qg in Temp.QuestionGroups)
            {
                foreach (QuestionGroup qgReal in Real.QuestionGroups)
                {
                    //If this group matches the Group in this Standard
                    if (qgReal.BackendName == qg.BackendName)
                    {
                        //then for each Question
                        foreach (Question q in qg.Questions)
                        {
                            // A question is copied only if its QuestionID appears in the group's
                            // Questions. With a null or empty list no sub-unit questions are
                            // copied, only dimensions. For example, with IDs A and B listed, a
                            // question with ID C is skipped even if answered.
                            bool DoThisQuestion = false;
                            if (sg.Questions != null && sg.Questions.Count > 0)
                            {
                                foreach (Guid g in sg.Questions)
                                {
                                    if (g == q.QuestionID)
                                    {
                                        DoThisQuestion = true;
                                        break;
                                    }
                                }
                            }

                            if (DoThisQuestion)
                            {
                                //go through each question in the real Group
                                foreach (Question qReal in qgReal.Questions)
                                {
                                    //if it matches the question in this Group
                                    if (q.BackendName == qReal.BackendName)
                                    {
                                        //handle the Question accordingly
                                        switch (q.QuestionType)
                                        {
                                            case QuestionTypes.FreeNumeric:
                                                Real.TrackQuestionChange(qReal, q.CurrentFloatValue, AnsweredBy.Default);
                                                break;

                                            case QuestionTypes.FreeText:
                                                Real.TrackQuestionChange(qReal, q.CurrentStringValue, AnsweredBy.Default);
                                                break;

                                            // Numeric choices match on FloatValue and text choices
                                            // on DisplayName, the same rules used for window
                                            // questions.
                                            case QuestionTypes.MultiChoiceNumeric:
                                                if (q.CurrentAnswer != null)
                                                {
                                                    foreach (Answer a in qReal.Answers)
                                                    {
                                                        if (a.FloatValue == q.CurrentAnswer.FloatValue)
                                                        {
                                                            Real.TrackQuestionChange(qReal, a, AnsweredBy.Default);
                                                            break;
                                                        }
                                                    }
                                                }
                                                break;

                                            case QuestionTypes.MultiChoiceText:
                                                if (q.CurrentAnswer != null)
                                                {
                                                    foreach (Answer a in qReal.Answers)
                                                    {
                                                        if (a.DisplayName == q.CurrentAnswer.DisplayName)
                                                        {
                                                            Real.TrackQuestionChange(qReal, a, AnsweredBy.Default);
                                                            break;
                                                        }
                                                    }
                                                }
                                                break;

                                        }
                                        // Stops after the first real question with the same
                                        // BackendName.
                                        break;
                                    }
                                }
                            }
                        }
                    }
                }

            }
            #endregion Check and apply Questions

            #region SubUnits
            // Nested sub-units are paired by SubUnitType and SubUnitName, and this method is
            // called again on each pair. The depth is limited by how deeply the template's
            // sub-units nest.
            if (Temp.SubUnits != null && Real.SubUnits != null && Temp.SubUnits.Count > 0 && Real.SubUnits.Count > 0)
            {
                foreach (AWindow oSubTemp in Temp.SubUnits)
                {
                    foreach (AWindow oSubReal in Real.SubUnits)
                    {
                        if (oSubTemp.SubUnitType == oSubReal.SubUnitType && oSubTemp.SubUnitName == oSubReal.SubUnitName)
                        {
                            UpdateSubUnitInfo(oSubTemp, oSubReal, sg);
                            break;
                        }
                    }
                }
            }
            #endregion SubUnits
        }

    }
}
