/*
 * Carries a window's answers over to a window of a new series in a global change, using the user's
 * preferences where answers can't be carried across, and optionally writes an XML report entry for
 * each question it touches. ApplyGCSeriesPreferences is the entry point: it checks dimensions,
 * then grille type, grille pattern and their questions, then every question group, then recurses
 * into subunits. The ApplyPreferenceTo* helpers each search the preference list for a match, apply
 * it and report the outcome. The Synced*Differ helpers decide whether an answer failed to carry
 * over. All of them share the caller's XmlWriter, the sResult string and the eStopTypeForReturn
 * value, which later steps overwrite.
 */
using System;
using System.Drawing.Imaging;
using System.Linq;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ABTesting;
using ZALDETIA.CommonLibrary.Preferences;

namespace WeltaRia
{
    public partial class WindowAndDoorConfigurator : System.MarshalByRefObject, IABTestConsumer, IABTestConsumerInAppDomain, IConfigurator, IWindowAndDoorConfigurator, IConfiguratorNoDomain
    {
        /// <summary>
        /// Walks one new window against its old counterpart (which may be null) and recurses
        /// through subunits with the same shared writer and ref outputs. Reporting happens only
        /// when bReturnDetail is true, so the writer is never touched otherwise. sResult is only
        /// ever set to "Incomplete" here and never reset, so one unanswered item anywhere in the
        /// tree marks the whole change incomplete. eStopTypeForReturn keeps whichever value the
        /// last reporting step wrote.
        /// </summary>
        private void ApplyGCSeriesPreferences(AWindow oNewWindow, AWindow oOldWindow, clsPreferencesList alPreferences,
       string sNewSeries, XmlWriter oXmlTextWriter, bool bReturnDetail, ref string sResult, ref StopTypeEnum eStopTypeForReturn, bool bFewerWindows)
        {
            // Dimensions are only reported, never given preferences. The report needs the old
            // window to compare against and is skipped when bFewerWindows is set.
            if (bReturnDetail)
            {
                foreach (Dimension d in oNewWindow.Dimensions)
                {
                    if (!bFewerWindows)
                    {
                        if (oOldWindow != null)
                        {
                            // Dimensions are matched by BackendName, not by position, so a
                            // different display order in the new series does not matter.
                            Dimension dold = oOldWindow.Dimensions[d.BackendName];
                            if (d.Visible)
                            {
                                // An unanswered visible dimension is the only dimension case that
                                // marks the result incomplete. A dimension that merely differs
                                // from the old one gets StopAll instead.
                                if (d.IsNotAnswered())
                                {
                                    eStopTypeForReturn = StopTypeEnum.ResultsChanged;
                                    UpdateGlobalChangesResult(oXmlTextWriter, d.DisplayName, string.Empty, "Unanswered", string.Empty);
                                    sResult = "Incomplete";
                                }
                                else if (SyncedDimensionAnswersDiffer(d, dold, oOldWindow.ParadigmPlusAppConfig))
                                {
                                    // Unlike questions, dimensions are compared without checking
                                    // any sync flag, and the report shows the new value as
                                    // "Defaulted" because no preference is applied to dimensions.
                                    eStopTypeForReturn = StopTypeEnum.StopAll;
                                    UpdateGlobalChangesResult(oXmlTextWriter, d.DisplayName,
                                        d.Value.ToString(), "Could Not Sync", "Defaulted");

                                }
                            }
                        }
                    }
                }
            }

            // Grilles are handled only when there is an old window that is not a mull. New windows
            // with no old counterpart, and mull subunits, go straight to the question groups.
            if (oOldWindow != null && oOldWindow.SubUnitType != SubUnitTypes.Mull)
            {
                // IgnoreEitherWay stays true, so the grille type preference is applied, unless the
                // new window already has a grille app with the same GAI as the old one. In that
                // case the grille type carried over and is left alone.
                bool IgnoreEitherWay = true;
                bool bGrilleChangeDetected = false;

                // Only apply the preferences when the grilles are appropriate.
                if (oNewWindow.Grilleapp == null)
                {
                    // With no grille app yet, the grille engine is set up and run first so the new
                    // window gets whatever grille it defaults to before preferences are matched
                    // against it.
                    oNewWindow.GrilleEngine.SetupSteps();
                    oNewWindow.GrilleEngine.ApplyGrilles();
                }
                else if (oOldWindow != null && oOldWindow.Grilleapp != null && oOldWindow.Grilleapp.GAI == oNewWindow.Grilleapp.GAI)
                {
                    // Same grille app on both windows, so the user's existing choice wins over the
                    // preference.
                    IgnoreEitherWay = false;
                }

                if (IgnoreEitherWay)
                {
                    // The last argument tells the helper whether to report "Could Not Sync": it is
                    // true only when the old window had a grille app to lose.
                    bGrilleChangeDetected = ApplyPreferenceToGrillApp(oNewWindow, alPreferences,
                        sNewSeries, oXmlTextWriter, bReturnDetail, ref sResult, ref eStopTypeForReturn, oOldWindow != null && oOldWindow.Grilleapp != null);
                }

                // A grille app named "None" is treated like having no grille, so its pattern and
                // questions are skipped.
                if (oNewWindow.Grilleapp != null && oNewWindow.Grilleapp.DisplayName != "None")
                {
                    // The pattern preference is applied whenever either side lacks a pattern or
                    // the GPI values differ. A pattern with the same GPI on both windows is kept
                    // as is.
                    if (oOldWindow == null || oOldWindow.Grillepattern == null 
                        || oNewWindow.Grillepattern == null || oOldWindow.Grillepattern.GPI != oNewWindow.Grillepattern.GPI)
                    {
                        // The non-short-circuit OR keeps a change already found by the grille type
                        // step while still running the pattern step.
                        bGrilleChangeDetected = bGrilleChangeDetected | ApplyPreferenceToGrillPattern(oNewWindow, alPreferences,
                            sNewSeries, oXmlTextWriter, bReturnDetail, ref sResult, ref eStopTypeForReturn, oOldWindow != null && oOldWindow.Grillepattern != null );
                    }

                    // After a preference changed the grille type or pattern, the engine is re-run
                    // so the grille steps and layout match the new selection before its questions
                    // are answered.
                    if (bGrilleChangeDetected)
                    {
                        oNewWindow.GrilleEngine.SetupSteps();
                        oNewWindow.GrilleEngine.ApplyGrilles();
                    }
                    // Do the grille answers here
                    foreach (Question q in oNewWindow.Grilleapp.Questions)
                    {
                        // qOld must be reset for each question so a match from a previous
                        // iteration is not reused when the old window has no grille app.
                        Question qOld = null;
                        // Use the old backendname to search the old window. questions and display order can be changed in the new window.
                        if (oOldWindow != null && oOldWindow.Grilleapp != null && oOldWindow.Grilleapp.DisplayName != "None")
                        {
                            // Looked up by BackendName in the old grille app. A miss leaves qOld
                            // with whatever the collection indexer returns for an unknown key.
                            qOld = oOldWindow.Grilleapp.Questions[q.BackendName];
                        }
                        // Hidden questions are neither answered from preferences nor reported.
                        if (q.Visible)
                        {
                            if (q.IsNotAnswered())
                            {
                                ApplyPreferenceToGrilleQuestion(oNewWindow, q, alPreferences,
                                    sNewSeries, oXmlTextWriter, bReturnDetail, ref sResult, ref eStopTypeForReturn, false, true);
                            }
                            else if (qOld != null && qOld.SyncOnSeriesChange && SyncedQuestionAnswersDiffer(q, qOld))
                            {
                                // A question that has an answer but did not keep the old one is
                                // re-answered from preferences only when the old question was
                                // flagged SyncOnSeriesChange. The final true marks this as a
                                // grille app question rather than a pattern question.
                                ApplyPreferenceToGrilleQuestion(oNewWindow, q, alPreferences,
                                    sNewSeries, oXmlTextWriter, bReturnDetail, ref sResult, ref eStopTypeForReturn, true, true);
                            }
                        }
                    }

                    // Pattern questions go through the same two cases as grille app questions, but
                    // pass false as the last argument so the helper re-applies the pattern layout
                    // after a successful answer.
                    if (oNewWindow.Grillepattern != null && oNewWindow.Grillepattern.DisplayName != "None")
                    {
                        foreach (Question q in oNewWindow.Grillepattern.Questions)
                        {
                            Question qOld = null;
                            // Use the old backendname to search the old window. questions and display order can be changed in the new window.
                            if (oOldWindow != null && oOldWindow.Grillepattern != null && oOldWindow.Grillepattern.DisplayName != "None")
                            {
                                qOld = oOldWindow.Grillepattern.Questions[q.BackendName];
                            }
                            if (q.Visible)
                            {
                                if (q.IsNotAnswered())
                                {
                                    ApplyPreferenceToGrilleQuestion(oNewWindow, q, alPreferences,
                                        sNewSeries, oXmlTextWriter, bReturnDetail, ref sResult, ref eStopTypeForReturn, false, false);
                                }
                                else if (qOld != null && qOld.SyncOnSeriesChange && SyncedQuestionAnswersDiffer(q, qOld))
                                {
                                    ApplyPreferenceToGrilleQuestion(oNewWindow, q, alPreferences,
                                        sNewSeries, oXmlTextWriter, bReturnDetail, ref sResult, ref eStopTypeForReturn, true, false);
                                }
                            }
                        }
                    }
                }
                else if (bGrilleChangeDetected) // No grillepattern was setup
                {
                    // The grille app ended up missing or "None" after a preference changed it, so
                    // the engine is re-run to rebuild the grilles without any pattern.
                    oNewWindow.GrilleEngine.SetupSteps();
                    oNewWindow.GrilleEngine.ApplyGrilles();
                }
            }

            // Now set up the rest of the questions.
            foreach (QuestionGroup qg in oNewWindow.QuestionGroups)
            {
                // Reset for each group so an old group from the previous iteration is never used
                // when the old window is null.
                QuestionGroup qgOld = null;

                if (oOldWindow != null)
                {
                    // Groups and questions are matched by BackendName, so questions that moved
                    // between display positions still pair up.
                    qgOld = oOldWindow.QuestionGroups[qg.BackendName];
                }

                foreach (Question q in qg.Questions)
                {
                    if (q.Visible)
                    {
                        Question qOld = null;

                        if (qgOld != null)
                        {
                            qOld = qgOld.Questions[q.BackendName];
                        }

                        // An unanswered visible question always gets a preference attempt, whether
                        // or not an old window exists.
                        if (q.IsNotAnswered())
                        {
                            ApplyPreferenceToQuestion(oNewWindow, q, alPreferences,
                    sNewSeries, oXmlTextWriter, bReturnDetail, ref sResult, ref eStopTypeForReturn, false);
                        }
                        else if (SyncedQuestionAnswersDiffer(q, qOld))
                        {
                            // Here there is no SyncOnSeriesChange check, unlike the grille
                            // questions. Any answer that differs from the old one is re-answered
                            // from preferences and flagged as defaulted. When qOld is null the
                            // comparison returns false and nothing happens.
                            ApplyPreferenceToQuestion(oNewWindow, q, alPreferences,
                                sNewSeries, oXmlTextWriter, bReturnDetail, ref sResult, ref eStopTypeForReturn, true);
                        }
                    }
                }
            }

            // Declared outside the loop, so each call reuses the same two variables for every
            // subunit.
            AWindow oTmpNewSubUnit = null;
            AWindow oTmpOldSubUnit = null;

            // recurse through any subunits (wrapping, custom wrapping)
            for (int iCnt = 0; iCnt < oNewWindow.SubUnits.Count; iCnt++)
            {
                // Subunits are paired by index. The new subunit at index i is matched with the old
                // window's subunit at i when i is within the old subunit count.
                oTmpNewSubUnit = oNewWindow.SubUnits[iCnt];

                if (oOldWindow != null)
                {
                    if (iCnt < oOldWindow.SubUnits.Count)
                    {
                        oTmpOldSubUnit = oOldWindow.SubUnits[iCnt];
                    }
                }

                // The recursion carries bFewerWindows down unchanged, so the dimension report
                // stays suppressed for every subunit when it is set.
                ApplyGCSeriesPreferences(oTmpNewSubUnit, oTmpOldSubUnit, alPreferences,
                    sNewSeries, oXmlTextWriter, bReturnDetail, ref sResult, ref eStopTypeForReturn, bFewerWindows);
            }
        }

        /// <summary>
        /// Returns true only when both questions exist and their current answers differ in the way
        /// that fits the new question's type. Question types outside the switch always count as the
        /// same.
        /// </summary>
        private bool SyncedQuestionAnswersDiffer(Question oNewQuestion, Question oOldQuestion)
        {
            bool bResult = false;

            // A missing counterpart counts as "no difference", so callers never re-apply
            // preferences for questions new to the series.
            if (oNewQuestion == null || oOldQuestion == null)
            {
                return false;
            }

            switch (oNewQuestion.QuestionType)
            {
                case QuestionTypes.FloatBoxAnswerList:
                    // Float answers are compared exactly. For example, 35.5 against 35.5 gives
                    // false, while 35.5 against 35.25 gives true.
                    bResult = (oNewQuestion.CurrentFloatValue != oOldQuestion.CurrentFloatValue);
                    break;

                case QuestionTypes.FreeFormatText:
                    bResult = (oNewQuestion.CurrentStringValue != oOldQuestion.CurrentStringValue);

                    break;

                case QuestionTypes.AnswerList:
                case QuestionTypes.AnswerTable:
                    // List answers match by BackendName, so an answer with the same backend key
                    // carries over even if its display text changed in the new series.
                    if (oNewQuestion.CurrentAnswer != null && oOldQuestion.CurrentAnswer != null)
                    {
                        bResult = (oNewQuestion.CurrentAnswer.BackendName != oOldQuestion.CurrentAnswer.BackendName);
                    }
                    else
                    {
                        // If one side has no answer this is true. If both have none it is false.
                        bResult = (oNewQuestion.CurrentAnswer != oOldQuestion.CurrentAnswer);
                    }
                    break;
            }

            return bResult;
        }
        /// <summary>
        /// Same comparison rules as SyncedQuestionAnswersDiffer, applied to extensible mull
        /// questions.
        /// </summary>
        private bool SyncedMullQuestionAnswersDiffer(ExtensibleMullQuestion oNewQuestion, ExtensibleMullQuestion oOldQuestion)
        {
            bool bResult = false;

            if (oNewQuestion == null || oOldQuestion == null)
            {
                return false;
            }

            switch (oNewQuestion.QuestionType)
            {
                case QuestionTypes.FloatBoxAnswerList:
                    bResult = (oNewQuestion.CurrentFloatValue != oOldQuestion.CurrentFloatValue);
                    break;

                case QuestionTypes.FreeFormatText:
                    bResult = (oNewQuestion.CurrentStringValue != oOldQuestion.CurrentStringValue);

                    break;

                case QuestionTypes.AnswerList:
                case QuestionTypes.AnswerTable:
                    if (oNewQuestion.CurrentAnswer != null && oOldQuestion.CurrentAnswer != null)
                    {
                        bResult = (oNewQuestion.CurrentAnswer.BackendName != oOldQuestion.CurrentAnswer.BackendName);
                    }
                    else
                    {
                        bResult = (oNewQuestion.CurrentAnswer != oOldQuestion.CurrentAnswer);
                    }
                    break;
            }

            return bResult;
        }
        /// <summary>
        /// Compares a dimension's answer across series, but forgives a changed custom-dimension
        /// answer so copying a single unit into a multi-unit window is not flagged.
        /// </summary>
        private bool SyncedDimensionAnswersDiffer(Dimension oNewDimension, Dimension oOldDimension, ParadigmPlusAppConfig appConfig)
        {
            bool bResult = false;

            if (oNewDimension == null || oOldDimension == null)
            {
                return false;
            }

            // Only AnswerList and FloatBoxAnswerList dimensions are compared. Any other type
            // returns false.
            switch (oNewDimension.QuestionType)
            {
                case QuestionTypes.AnswerList:

                    if (oNewDimension.CurrentAnswer != null && oOldDimension.CurrentAnswer != null)
                    {
                        // Example: old answer "width_custom1", new answer "width_custom2",
                        // measurement kind Width, and config CustomDimensionNameWidth
                        // "WIDTH_CUSTOM2". The backend names differ, so this sets true, then the
                        // case-insensitive match below resets it to false.
                        bResult = (oNewDimension.CurrentAnswer.BackendName != oOldDimension.CurrentAnswer.BackendName);

                        // Custom dimensions may not have same backendNames across units(e.g. width_custom1 on the outer unit
                        // and width_custom2 on the inner unit in a duashield). We don't want to show this as a change and 
                        // block the answer, especially if we just have a simple copy and paste from a single unit to the dual unit.
                        // We used to hardcode the custom dimension names, but it is more flexible to read it from the config table
                        if (bResult && oNewDimension.MeasurementKind == MeasurementTypes.Width && oNewDimension.CurrentAnswer.BackendName.ToLower() == appConfig.CustomDimensionNameWidth.ToLower())
                        {
                            // Only the new answer's name is checked against the config, and only
                            // for the matching measurement kind.
                            bResult = false;
                        }
                        else if (bResult && oNewDimension.MeasurementKind == MeasurementTypes.Height && oNewDimension.CurrentAnswer.BackendName.ToLower() == appConfig.CustomDimensionNameHeight.ToLower())
                        {
                            bResult = false;
                        }
                    }
                    else
                    {
                        bResult = (oNewDimension.CurrentAnswer != oOldDimension.CurrentAnswer);
                    }
                    break;
                // Float dimensions compare the numeric Value exactly, with no tolerance.
                case QuestionTypes.FloatBoxAnswerList:
                    bResult = (oNewDimension.Value != oOldDimension.Value);
                    break;
            }

            return bResult;
        }
        /// <summary>
        /// Picks the first preference that names a grille type and whose answer matches a grille
        /// app available on the new window. It applies that app through the grille engine and
        /// returns whether one was found.
        /// </summary>
        private bool ApplyPreferenceToGrillApp(AWindow oNewWindow, clsPreferencesList alPreferences,
            string sNewSeries, XmlWriter oXmlTextWriter, bool bReturnDetail, ref string sResult, ref StopTypeEnum eStopTypeForReturn, bool bOldWindowExists)
        {
            bool bGrilleAppFound = false;

            if (alPreferences != null)
            {
                foreach (clsPreferences cp in alPreferences)
                {
                    // A preference applies when it has no group name or its group name equals the
                    // new series, ignoring case. For example, group "SERIES A" matches series
                    // "Series A".
                    if (cp.GroupName == string.Empty || (cp.GroupName != string.Empty && sNewSeries.ToUpper() == cp.GroupName.ToUpper()))
                    {
                        // The preference name is compared with a translated grille type label when
                        // translation is on, otherwise with the literal "Grille Type".
                        if (QuotingPreferences.CheckForTranslation ? cp.Name == QuotingPreferences.TryGetTranslatedGrilleTypeOrPatternName(true) : cp.Name == "Grille Type")
                        {
                            foreach (AGrilleApp ga in oNewWindow.AllGrilleApps)
                            {
                                // Either the preference's AnswerName or its AnswerValue may name
                                // the grille app. Both sides are trimmed and upper-cased, so "
                                // colonial" matches "Colonial".
                                if (ga.DisplayName.Trim().ToUpper() == cp.AnswerName.Trim().ToUpper() ||
                                    ga.DisplayName.Trim().ToUpper() == cp.AnswerValue.Trim().ToUpper())
                                {
                                    oNewWindow.GrilleEngine.ApplyGrilleAppToWindow(oNewWindow, ga);
                                    bGrilleAppFound = true;
                                    break;
                                }
                            }

                            // Stops at the first preference that matched an app. A matching-name
                            // preference whose answer names no available app lets the search
                            // continue with later preferences.
                            if (bGrilleAppFound)
                                break;
                        }
                    }
                }
            }

            // Reaching this point means the grille type did not carry over, so with an old window
            // it is always reported as "Could Not Sync" with StopAll. The message only tells
            // whether a preference or a default filled it.
            if (bReturnDetail && bOldWindowExists)
            {
                eStopTypeForReturn = StopTypeEnum.StopAll;

                string sPreferenceApplied = "Defaulted";

                if (bGrilleAppFound)
                {
                    sPreferenceApplied = "Preference Applied";
                }

                UpdateGlobalChangesResult(oXmlTextWriter, "Grille Type", 
                    oNewWindow.Grilleapp != null ? oNewWindow.Grilleapp.DisplayName : string.Empty, "Could Not Sync", sPreferenceApplied);
            }

            return bGrilleAppFound;
        }

        /// <summary>
        /// Mirrors ApplyPreferenceToGrillApp for grille patterns: it matches on "Grille Pattern" or
        /// its translated label, applies the first available pattern named by AnswerName or
        /// AnswerValue, and reports in the same way.
        /// </summary>
        private bool ApplyPreferenceToGrillPattern(AWindow oNewWindow, clsPreferencesList alPreferences,
            string sNewSeries, XmlWriter oXmlTextWriter, bool bReturnDetail, ref string sResult, ref StopTypeEnum eStopTypeForReturn, bool bOldWindowExists)
        {
            bool bGrillePatternFound = false;

            if (alPreferences != null)
            {
                foreach (clsPreferences cp in alPreferences)
                {
                    if (cp.GroupName == string.Empty || (cp.GroupName != string.Empty && sNewSeries.ToUpper() == cp.GroupName.ToUpper()))
                    {
                        if (QuotingPreferences.CheckForTranslation ? cp.Name == QuotingPreferences.TryGetTranslatedGrilleTypeOrPatternName(false) : cp.Name == "Grille Pattern")
                        {
                            foreach (AGrillePattern p in oNewWindow.AllGrillePatterns)
                            {
                                if (p.DisplayName.Trim().ToUpper() == cp.AnswerName.Trim().ToUpper() ||
                                    p.DisplayName.Trim().ToUpper() == cp.AnswerValue.Trim().ToUpper())
                                {
                                    oNewWindow.GrilleEngine.ApplyGrillePatternToWindow(oNewWindow, p);
                                    bGrillePatternFound = true;
                                    break;
                                }
                            }

                            if (bGrillePatternFound)
                                break;
                        }
                    }
                }
            }

            if (bReturnDetail && bOldWindowExists)
            {
                eStopTypeForReturn = StopTypeEnum.StopAll;

                string sPreferenceApplied = "Defaulted";

                if (bGrillePatternFound)
                {
                    sPreferenceApplied = "Preference Applied";
                }

                UpdateGlobalChangesResult(oXmlTextWriter, "Grille Pattern",
                    oNewWindow.Grillepattern != null ? oNewWindow.Grillepattern.DisplayName : string.Empty, "Could Not Sync", sPreferenceApplied);
            }

            return bGrillePatternFound;
        }

        /// <summary>
        /// Answers one grille question from the first preference whose name matches the question's
        /// display name and whose group fits the series, then reports the outcome. bGrilleApp
        /// selects grille app questions (true) or pattern questions (false).
        /// </summary>
        private void ApplyPreferenceToGrilleQuestion(AWindow oNewWindow, Question oNewGrilleQuestion,
            clsPreferencesList alPreferences, string sNewSeries, XmlWriter oXmlTextWriter, bool bReturnDetail, 
            ref string sResult, ref StopTypeEnum eStopTypeForReturn, bool bAnswerIsDefault, bool bGrilleApp)
        {
            bool bPreferenceApplied = false;

            if (alPreferences != null)
            {
                foreach (clsPreferences cp in alPreferences)
                {
                    if (cp.GroupName == string.Empty || (cp.GroupName != string.Empty && sNewSeries.ToUpper() == cp.GroupName.ToUpper()))
                    {
                        // Preferences are keyed by the question's display name, trimmed and
                        // compared without case, not by its backend name.
                        if (oNewGrilleQuestion.DisplayName.Trim().ToUpper() == cp.Name.Trim().ToUpper())
                        {
                            oNewGrilleQuestion.PreferredAnswer = cp.AnswerName;
                            oNewGrilleQuestion.PreferredAnswerValue = cp.AnswerValue;

                            // The preferred answer fields are stored on the question before it is
                            // set. The last two arguments mark the change as a user answer.
                            bool foundValue = oNewWindow.SetGrilleQuestionToAnswer(oNewGrilleQuestion, cp.AnswerName, bGrilleApp, true, AnsweredBy.User);

                            // Answer found, but does it need to be updated
                            if (foundValue && !bGrilleApp)
                            {
                                // Update the layout when GP changes, Distant grilles need this.
                                oNewWindow.Grillepattern.ApplyLayout();
                            }

                            // A matching preference counts as applied even when
                            // SetGrilleQuestionToAnswer reports no matching answer, and the search
                            // stops at this first match.
                            bPreferenceApplied = true;
                            break;
                        }
                    }
                }
            }

            // The report has three outcomes: a defaulted answer with no preference gives StopAll
            // and "Could Not Sync", an unanswered question with no preference gives ResultsChanged
            // and "Incomplete", and any applied preference gives StopAll and "Preference Applied".
            if (bReturnDetail)
            {
                if (bAnswerIsDefault && !bPreferenceApplied)
                {
                    oNewGrilleQuestion.StopType = StopTypeEnum.StopAll;
                    eStopTypeForReturn = StopTypeEnum.StopAll;

                    UpdateGlobalChangesResult(oXmlTextWriter, oNewGrilleQuestion.DisplayName,
                        oNewGrilleQuestion.CurrentStringValue, "Could Not Sync", "Defaulted");
                }
                else if (!bPreferenceApplied)
                {
                    // Leave the result as incomplete unless a paref doesn't match the default.
                    
                    eStopTypeForReturn = StopTypeEnum.ResultsChanged;
                    sResult = "Incomplete";
                    UpdateGlobalChangesResult(oXmlTextWriter, oNewGrilleQuestion.DisplayName,
                        string.Empty, "Unanswered", string.Empty);
                }
                else
                {
                    oNewGrilleQuestion.StopType = StopTypeEnum.StopAll;
                    eStopTypeForReturn = StopTypeEnum.StopAll;
                    UpdateGlobalChangesResult(oXmlTextWriter, oNewGrilleQuestion.DisplayName,
                        oNewGrilleQuestion.CurrentStringValue, "Preference Applied", string.Empty);
                }
            }
        }

        /// <summary>
        /// Answers a normal window question from the first preference that matches its display name
        /// and fits the series, records the change through the window's TrackQuestionChange so it
        /// counts as user-answered, then reports like the grille helper.
        /// </summary>
        private void ApplyPreferenceToQuestion(AWindow oNewWindow, Question oNewWindowQ,
            clsPreferencesList alPreferences, string sNewSeries, XmlWriter oXmlTextWriter, bool bReturnDetail, ref string sResult, ref StopTypeEnum eStopTypeForReturn, bool bAnswerIsDefault)
        {
            bool bPreferenceApplied = false;

            if (alPreferences != null)
            {
                foreach (clsPreferences cp in alPreferences)
                {
                    if (cp.GroupName == string.Empty || (cp.GroupName != string.Empty && sNewSeries.ToUpper() == cp.GroupName.ToUpper()))
                    {
                        if (oNewWindowQ.DisplayName.Trim().ToUpper() == cp.Name.Trim().ToUpper())
                        {
                            oNewWindowQ.PreferredAnswer = cp.AnswerName;
                            oNewWindowQ.PreferredAnswerValue = cp.AnswerValue;
                            // Out targets for GetPreferredAnswer. Only the one matching the
                            // question type is used below.
                            Answer DummyAnswer = null;
                            string DummyString = "";
                            float DummyFloat = 0;

                            // When the stored preferred answer can't be resolved, the loop ends
                            // without applying anything, so later preferences with the same name
                            // are never tried.
                            if (!oNewWindowQ.GetPreferredAnswer(out DummyAnswer, out DummyString, out DummyFloat))
                                break;

                            // Only float, text, list and table questions can take a preference.
                            // Any other type leaves bPreferenceApplied false, so it is reported as
                            // defaulted or unanswered.
                            switch (oNewWindowQ.QuestionType)
                            {
                                case QuestionTypes.FloatBoxAnswerList:
                                    oNewWindow.TrackQuestionChange(oNewWindowQ, DummyFloat, AnsweredBy.User);
                                    bPreferenceApplied = true;
                                    break;

                                case QuestionTypes.FreeFormatText:
                                    oNewWindow.TrackQuestionChange(oNewWindowQ, DummyString, AnsweredBy.User);
                                    bPreferenceApplied = true;
                                    break;

                                case QuestionTypes.AnswerList:
                                case QuestionTypes.AnswerTable:
                                    oNewWindow.TrackQuestionChange(oNewWindowQ, DummyAnswer, AnsweredBy.User);
                                    bPreferenceApplied = true;
                                    break;
                            }
                            // Ends the preference search after the first name match, whatever the
                            // switch did.
                            break;
                        }
                    }
                }
            }

            // Same three reporting outcomes as ApplyPreferenceToGrilleQuestion. Without a matching
            // preference, an answer the caller flagged as not carried over is reported as
            // "Defaulted".
            if (bReturnDetail)
            {
                if (bAnswerIsDefault && !bPreferenceApplied)
                {
                    oNewWindowQ.StopType = StopTypeEnum.StopAll;
                    eStopTypeForReturn = StopTypeEnum.StopAll;
                    String PreferenceApplied = "Defaulted";
                    UpdateGlobalChangesResult(oXmlTextWriter, oNewWindowQ.DisplayName,
                       oNewWindowQ.CurrentStringValue, "Could Not Sync", PreferenceApplied);
                }
                else if (!bPreferenceApplied)
                {
                    // Leave the result as incomplete unless a paref doesn't match the default.
                    eStopTypeForReturn = StopTypeEnum.ResultsChanged;
                    UpdateGlobalChangesResult(oXmlTextWriter, oNewWindowQ.DisplayName,
                        string.Empty, "Unanswered", string.Empty);
                    sResult = "Incomplete";
                }
                else
                {
                    oNewWindowQ.StopType = StopTypeEnum.StopAll;
                    eStopTypeForReturn = StopTypeEnum.StopAll;
                    UpdateGlobalChangesResult(oXmlTextWriter, oNewWindowQ.DisplayName,
                        oNewWindowQ.CurrentStringValue, "Preference Applied", string.Empty);
                }
            }
        }

        /// <summary>
        /// Same matching, applying and reporting as ApplyPreferenceToQuestion, but for a wrap
        /// question, with the change tracked on the wrapping object instead of the window.
        /// </summary>
        private void ApplyPreferenceToWrapQuestion(MIREVELWrapping oNewWrapping, Question oNewWrapQuestion,
            clsPreferencesList alPreferences, string sNewSeries, XmlWriter oXmlTextWriter, bool bReturnDetail, ref string sResult, ref StopTypeEnum eStopTypeForReturn, bool bAnswerIsDefault)
        {
            bool bPreferenceApplied = false;

            if (alPreferences != null)
            {
                foreach (clsPreferences cp in alPreferences)
                {
                    if (cp.GroupName == string.Empty || (cp.GroupName != string.Empty && sNewSeries.ToUpper() == cp.GroupName.ToUpper()))
                    {
                        if (oNewWrapQuestion.DisplayName.Trim().ToUpper() == cp.Name.Trim().ToUpper())
                        {
                            oNewWrapQuestion.PreferredAnswer = cp.AnswerName;
                            oNewWrapQuestion.PreferredAnswerValue = cp.AnswerValue;
                            Answer DummyAnswer = null;
                            string DummyString = "";
                            float DummyFloat = 0;

                            // An unresolvable preferred answer ends the search, leaving the
                            // question to be reported as defaulted or unanswered.
                            if (!oNewWrapQuestion.GetPreferredAnswer(out DummyAnswer, out DummyString, out DummyFloat))
                                break;

                            switch (oNewWrapQuestion.QuestionType)
                            {
                                case QuestionTypes.FloatBoxAnswerList:
                                    oNewWrapping.TrackQuestionChange(oNewWrapQuestion, DummyFloat, AnsweredBy.User);
                                    bPreferenceApplied = true;
                                    break;

                                case QuestionTypes.FreeFormatText:
                                    oNewWrapping.TrackQuestionChange(oNewWrapQuestion, DummyString, AnsweredBy.User);
                                    bPreferenceApplied = true;
                                    break;

                                case QuestionTypes.AnswerList:
                                case QuestionTypes.AnswerTable:
                                    oNewWrapping.TrackQuestionChange(oNewWrapQuestion, DummyAnswer, AnsweredBy.User);
                                    bPreferenceApplied = true;
                                    break;
                            }
                            break;
                        }
                    }
                }
            }

            if (bReturnDetail)
            {
                if (bAnswerIsDefault && !bPreferenceApplied)
                {
                    oNewWrapQuestion.StopType = StopTypeEnum.StopAll;
                    eStopTypeForReturn = StopTypeEnum.StopAll;
                    String PreferenceApplied = "Defaulted";
                    UpdateGlobalChangesResult(oXmlTextWriter, oNewWrapQuestion.DisplayName,
                       oNewWrapQuestion.CurrentStringValue, "Could Not Sync", PreferenceApplied);
                }
                else if (!bPreferenceApplied)
                {
                    // Leave the result as incomplete unless a paref doesn't match the default.
                    eStopTypeForReturn = StopTypeEnum.ResultsChanged;
                    sResult = "Incomplete";
                    UpdateGlobalChangesResult(oXmlTextWriter, oNewWrapQuestion.DisplayName,
                        string.Empty, "Unanswered", string.Empty);
                }
                else
                {
                    oNewWrapQuestion.StopType = StopTypeEnum.StopAll;
                    eStopTypeForReturn = StopTypeEnum.StopAll;
                    UpdateGlobalChangesResult(oXmlTextWriter, oNewWrapQuestion.DisplayName,
                        oNewWrapQuestion.CurrentStringValue, "Preference Applied", string.Empty);
                }
            }
        }

        /// <summary>
        /// Appends one report entry, shaped as Question with a value attribute holding the question
        /// name and child Answer, Result and Message elements. The caller owns the writer and must
        /// have an open parent element for these entries. Empty strings produce empty child
        /// elements rather than omitted ones.
        /// </summary>
        private void UpdateGlobalChangesResult(XmlWriter oXmlTextWriter, String sQuestion, string sAnswer,
                                            String sResult, String sMessage)
        {
            // Start and end calls are paired so the writer returns to the caller's element depth
            // after each entry.
            oXmlTextWriter.WriteStartElement("Question");
            oXmlTextWriter.WriteAttributeString("value", sQuestion);
            oXmlTextWriter.WriteStartElement("Answer");
            oXmlTextWriter.WriteString(sAnswer);
            oXmlTextWriter.WriteEndElement();
            oXmlTextWriter.WriteStartElement("Result");
            oXmlTextWriter.WriteString(sResult);
            oXmlTextWriter.WriteEndElement();
            oXmlTextWriter.WriteStartElement("Message");
            oXmlTextWriter.WriteString(sMessage);
            oXmlTextWriter.WriteEndElement();
            oXmlTextWriter.WriteEndElement();
        }
    }
}
