/*
 * Formats question and dimension answers as display strings, and applies typed or chosen answers
 * to the units of a window group. Display helpers turn stored values into text through
 * GeneralMath.DoFrontEndConversion, using the caller's NumericDisplayParameters. The apply helpers
 * go the other way: they parse text with CommonFunctions.ParseFreeNumeric, match questions or
 * dimensions by name, and record each change through TrackQuestionChange, TrackDimensionChange or
 * an Applicator. They then refill the affected window sets with FillWindowsWrap. Other helpers
 * compare window selections, find the grille setting shared by fixed units, list the visible
 * tip-to-tip measurement types, and load extra fields for questions and answers. No static state
 * is kept; every method reads or changes only the objects passed in.
 */
namespace WeltaRia.BusinessLogic
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    
    using ZALDETIA.CommonLibrary;
    // Questions' types are WeltaRia's QuestionTypes; the CommonLibrary import above would take its own enum of that name.
    using QuestionTypes = WeltaRia.QuestionTypes;
    using WeltaRia.Data;
	using WeltaRia.CommonQAManagement;
    using System.Linq;

    public partial class BusinessLogicQandA
    {
        #region Public Static Methods

        /// <summary>
        /// Produces the four edge coordinates of window set WS as display strings, each converted
        /// with the same display parameters, and sets the lock flags. When the group holds one
        /// window set, all three locks come out true. A reversed end also locks that axis. For
        /// example, with StartX 10 and EndX 4, RightValue shows the text for 10 and LockEndX is
        /// true, whatever LockAllCoordinates is.
        /// </summary>
        public static void GetDrawingCoordinateValues(AWindowGroup WG, AWindowset WS, out String LeftValue, out String RightValue, out String BottomValue, out String TopValue, out bool LockAllCoordinates, out bool LockEndX, out bool LockEndY, NumericDisplayParameters NumericDisplayParameters)
        {
            // Fewer than two window sets in the group locks every coordinate, and both end locks
            // start from this value before the reversed-end checks below can only raise them to
            // true.
            LockAllCoordinates = WG.WindowSets.Count < 2;
            LeftValue = GeneralMath.DoFrontEndConversion(NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.BackendMeasurementType
                , NumericDisplayParameters.DisplayMeasurementType, true, NumericDisplayParameters.FractionTolerance, WS.StartX, true);
            LockEndX = LockAllCoordinates;
            float EndX = WS.EndX;
            // The right edge is never shown left of the start. A smaller EndX is replaced by
            // StartX and locked, so the stored EndX itself is left untouched.
            if (EndX < WS.StartX)
            {
                LockEndX = true;
                EndX = WS.StartX;
            }
            RightValue = GeneralMath.DoFrontEndConversion(NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.BackendMeasurementType
                , NumericDisplayParameters.DisplayMeasurementType, true, NumericDisplayParameters.FractionTolerance, EndX, true);
            BottomValue = GeneralMath.DoFrontEndConversion(NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.BackendMeasurementType
                , NumericDisplayParameters.DisplayMeasurementType, true, NumericDisplayParameters.FractionTolerance, WS.StartY, true);
            LockEndY = LockAllCoordinates;
            float EndY = WS.EndY;
            // Same rule on the vertical axis: a top below the bottom is shown as StartY and
            // locked.
            if (EndY < WS.StartY)
            {
                LockEndY = true;
                EndY = WS.StartY;
            }
            TopValue = GeneralMath.DoFrontEndConversion(NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.BackendMeasurementType
                , NumericDisplayParameters.DisplayMeasurementType, true, NumericDisplayParameters.FractionTolerance, EndY, true);
        }

        /// <summary>
        /// Turns a question's current answer into display text according to its type. The
        /// invalidQuestionType flag is passed by ref and is only ever set to true here, never back
        /// to false. A caller can therefore share one flag across many calls and see afterwards
        /// whether any question had a type this switch does not handle.
        /// </summary>
        public static String GetQuestionAnswerString(Question question, String mixedAnswerLabel, bool common, ref bool invalidQuestionType, NumericDisplayParameters numericDisplayParameters)
        {
            String ret = String.Empty;
            switch (question.QuestionType)
            {
                case QuestionTypes.MultiChoiceNumeric:
                    // A null current answer on a numeric list means no single answer is shared.
                    // Outside the common view the result stays empty.
                    if (question.CurrentAnswer == null)
                    {
                        if (common)
                            ret = mixedAnswerLabel;
                    }
                    else
                        ret = GeneralMath.DoFrontEndConversion(numericDisplayParameters.ConvertMeasurementValues, numericDisplayParameters.BackendMeasurementType
                            , numericDisplayParameters.DisplayMeasurementType, question.UOMConversion, numericDisplayParameters.FractionTolerance, question.CurrentAnswer.DisplayName);
                    break;
                case QuestionTypes.FreeNumeric:
                    // The -666.666f value yields mixedAnswerLabel only in the common view. Outside
                    // it, that value falls through to the checks below and is converted like any
                    // other number. A value of exactly -1 gives an empty string. Both tests are
                    // exact float equality, so for example -0.999f is converted and shown.
                    if (common && question.CurrentFloatValue == -666.666f)
                        ret = mixedAnswerLabel;
                    else if (question.CurrentFloatValue == -1)
                        ret = String.Empty;
                    else
                        ret = GeneralMath.DoFrontEndConversion(numericDisplayParameters.ConvertMeasurementValues, numericDisplayParameters.BackendMeasurementType
                            , numericDisplayParameters.DisplayMeasurementType, question.UOMConversion, numericDisplayParameters.FractionTolerance, question.CurrentFloatValue);
                    break;
                case QuestionTypes.MultiChoiceText:
                    // Text list display names are shown as they are, without measurement
                    // conversion, unlike numeric lists.
                    if (question.CurrentAnswer == null)
                    {
                        if (common)
                            ret = mixedAnswerLabel;
                        else
                            ret = "";
                    }
                    else
                        ret = question.CurrentAnswer.DisplayName;
                    break;
                // Free text is returned as stored, with no mixed label, even in the common view. A
                // null CurrentStringValue is returned as null, not as an empty string.
                case QuestionTypes.FreeText:
                    ret = question.CurrentStringValue;
                    break;
                // Any other question type gives an empty string and raises the caller's flag.
                default:
                    invalidQuestionType = true;
                    ret = String.Empty;
                    break;
            }
            return ret;
        }

        /// <summary>
        /// Dimension counterpart of GetQuestionAnswerString. Free text and text list dimensions fall
        /// to the default branch and flag an invalid type.
        /// </summary>
        public static String GetDimensionAnswerString(Dimension dimension, String mixedAnswerLabel, bool common, ref bool invalidQuestionType, NumericDisplayParameters numericDisplayParameters)
        {
            String ret = String.Empty;
            // Same layout as the question version, but conversion is governed by the dimension's
            // ConvertUOM, and the free numeric value comes from Value rather than
            // CurrentFloatValue.
            switch (dimension.QuestionType)
            {
                case QuestionTypes.MultiChoiceNumeric:
                    if (dimension.CurrentAnswer == null)
                    {
                        if (common)
                            ret = mixedAnswerLabel;
                        else
                            ret = String.Empty;
                    }
                    else
                        ret = GeneralMath.DoFrontEndConversion(numericDisplayParameters.ConvertMeasurementValues, numericDisplayParameters.BackendMeasurementType
                            , numericDisplayParameters.DisplayMeasurementType, dimension.ConvertUOM, numericDisplayParameters.FractionTolerance, dimension.CurrentAnswer.DisplayName);
                    break;
                case QuestionTypes.FreeNumeric:
                    // Unlike the question version, a NaN value is also shown as empty. The
                    // -666.666f mixed test still applies only when common is true.
                    if (common && dimension.Value == -666.666f)
                        ret = mixedAnswerLabel;
                    else if (dimension.Value == -1 || Single.IsNaN(dimension.Value))
                        ret = String.Empty;
                    else
                        ret = GeneralMath.DoFrontEndConversion(numericDisplayParameters.ConvertMeasurementValues, numericDisplayParameters.BackendMeasurementType
                            , numericDisplayParameters.DisplayMeasurementType, dimension.ConvertUOM, numericDisplayParameters.FractionTolerance, dimension.Value);
                    break;
                default:
                    invalidQuestionType = true;
                    ret = String.Empty;
                    break;
            }
            return ret;
        }

        /// <summary>
        /// Yields the tip-to-tip measurement types whose visibility flag is set, in a fixed order,
        /// with None always first. When oWS is given, its flags decide and the group's are ignored.
        /// When oWS is null, the group's flags decide. For example, with oWS null and only the
        /// group's Glass and Screen flags set, the sequence is None, Glass, Screen.
        /// </summary>
        private static IEnumerable<TipToTipTypes> GetAvailableMeasurementEntryTypes(AWindowGroup oWG, AWindowset oWS)
        {
            // None is yielded before any flag is read, so even a window set with every flag off
            // gives a one-item sequence.
            yield return TipToTipTypes.None;
            if ((oWS != null ? oWS.TipToTipCustom1Visible : oWG.TipToTipCustom1Visible))
            {
                yield return TipToTipTypes.Custom1;
            }
            if ((oWS != null ? oWS.TipToTipCustom2Visible : oWG.TipToTipCustom2Visible))
            {
                yield return TipToTipTypes.Custom2;
            }
            if ((oWS != null ? oWS.TipToTipMasonryVisible : oWG.TipToTipMasonryVisible))
            {
                yield return TipToTipTypes.Masonry;
            }
            if ((oWS != null ? oWS.TipToTipROVisible : oWG.TipToTipROVisible))
            {
                yield return TipToTipTypes.RO;
            }
            if ((oWS != null ? oWS.TipToTipBrickMouldVisible : oWG.TipToTipBrickMouldVisible))
            {
                yield return TipToTipTypes.BrickMould;
            }
            if ((oWS != null ? oWS.TipToTipSashOpeningVisible : oWG.TipToTipSashOpeningVisible))
            {
                yield return TipToTipTypes.SashOpening;
            }
            if ((oWS != null ? oWS.TipToTipGlassVisible : oWG.TipToTipGlassVisible))
            {
                yield return TipToTipTypes.Glass;
            }
            if ((oWS != null ? oWS.TipToTipInsideJambVisible : oWG.TipToTipInsideJambVisible))
            {
                yield return TipToTipTypes.InsideJamb;
            }
            if ((oWS != null ? oWS.TipToTipScreenVisible : oWG.TipToTipScreenVisible))
            {
                yield return TipToTipTypes.Screen;
            }
            if ((oWS != null ? oWS.TipToTipGrilleVisible : oWG.TipToTipGrilleVisible))
            {
                yield return TipToTipTypes.Grille;
            }
            if ((oWS != null ? oWS.TipToTipUpperSashOnlyVisible : oWG.TipToTipUpperSashOnlyVisible))
            {
                yield return TipToTipTypes.UpperSashOnly;
            }
            if ((oWS != null ? oWS.TipToTipLowerSashOnlyVisible : oWG.TipToTipLowerSashOnlyVisible))
            {
                yield return TipToTipTypes.LowerSashOnly;
            }
            if ((oWS != null ? oWS.TipToTipCallSizeVisible : oWG.TipToTipCallSizeVisible))
            {
                yield return TipToTipTypes.CallSize;
            }
        }

        /// <summary>
        /// Maps each available type to its name through the wrapper list, keeping the order above.
        /// The sequence is lazy, so the visibility flags are read again each time the caller
        /// enumerates it.
        /// </summary>
        public static IEnumerable<string> GetAvailableMeasurementEntryTypesDisplayNames(AWindowGroup oWG, AWindowset oWS, TipToTipTypesWrapperList oWrapperList)
        {
            foreach (TipToTipTypes oTipTypeKey in GetAvailableMeasurementEntryTypes(oWG, oWS))
            {
                yield return oWrapperList.GetName(oTipTypeKey);
            }
        }

        /// <summary>
        /// Returns the ID stored for index, creating and storing a new Guid on first use. The
        /// dictionary is changed in place, so later calls with the same index return the same ID.
        /// For example, two calls with index 3 on an empty dictionary both return the Guid made by
        /// the first call.
        /// </summary>
        public static Guid GetMyDimensionID(int index, Dictionary<int, Guid> tipToTipDimensionIDs)
        {
            Guid ret = Guid.Empty;
            if (tipToTipDimensionIDs.ContainsKey(index))
                ret = tipToTipDimensionIDs[index];
            else
            {
                ret = System.Guid.NewGuid();
                tipToTipDimensionIDs[index] = ret;
            }
            return ret;
        }

        /// <summary>
        /// Linear search of the group's dimensions by BackendName with ordinal, case-sensitive
        /// string equality. It returns the first match, or null when no dimension has that name.
        /// </summary>
        public static Dimension GetDimension(AWindowGroup windowgroup, String BackendName)
        {
            Dimension ret = null;
            foreach (Dimension d in (ZALDETIAArrayList3)windowgroup.Dimensions)
            {
                if (d.BackendName == BackendName)
                {
                    ret = d;
                    break;
                }
            }
            return ret;
        }

        /// <summary>
        /// Same search over a window set's dimensions. The first match wins, and null is returned
        /// when nothing matches.
        /// </summary>
        public static Dimension GetDimension(AWindowset windowset, String BackendName)
        {
            Dimension ret = null;
            foreach (Dimension d in (ZALDETIAArrayList3)windowset.Dimensions)
            {
                if (d.BackendName == BackendName)
                {
                    ret = d;
                    break;
                }
            }
            return ret;
        }

        /// <summary>
        /// Returns the grille pattern shared by every fixed unit in the list, or null when there is
        /// none. Units of other sub-unit types are ignored. Null results when there are no fixed
        /// units, when any fixed unit has no pattern, or when two fixed units differ in GPI. On a
        /// match, the object returned is the first fixed unit's pattern. For example, fixed A (GPI
        /// 5), an operating unit and fixed B (GPI 5) give A's pattern.
        /// </summary>
        public static AGrillePattern GetCurrentCommonGrillePattern(WindowList windows)
        {
            AGrillePattern ret = null;
            foreach (AWindow window in windows)
            {
                if (window.SubUnitType == SubUnitTypes.Fixed)
                {
                    if (window.Grillepattern != null)
                    {
                        if (ret == null)
                        {
                            ret = window.Grillepattern;
                        }
                        // On the first fixed unit this compares the pattern with itself, so it
                        // passes. Every later unit is checked against that first GPI.
                        if (ret.GPI != window.Grillepattern.GPI)
                        {
                            ret = null;
                            break;
                        }
                    }
                    else
                    {
                        // A single fixed unit without a pattern ends the search with null, even
                        // when every other fixed unit agrees.
                        ret = null;
                        break;
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// Grille application counterpart of the pattern search, comparing GAI values. It follows
        /// the same rules: only fixed units count, a missing application gives null, and a mismatch
        /// gives null.
        /// </summary>
        public static AGrilleApp GetCurrentCommonGrilleApp(WindowList windows)
        {
            AGrilleApp ret = null;
            foreach (AWindow window in windows)
            {
                if (window.SubUnitType == SubUnitTypes.Fixed)
                {
                    if (window.Grilleapp != null)
                    {
                        if (ret == null)
                        {
                            ret = window.Grilleapp;
                        }
                        if (ret.GAI != window.Grilleapp.GAI)
                        {
                            ret = null;
                            break;
                        }
                    }
                    else
                    {
                        ret = null;
                        break;
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// Reports whether two ID lists hold different sets of IDs. Order and repeats are ignored,
        /// so [a, b, b] against [b, a] gives false. Two nulls give false, while one null against
        /// any list, even an empty one, gives true. Each Contains call scans the other list.
        /// </summary>
        public static bool DifferentWindowList(List<Guid> List1, List<Guid> List2)
        {
            bool Ret = false;
            if (List1 == null && List2 == null)
                    return false;
            if (List1 == null)
                    return true;
            if (List2 == null)
                    return true;
            foreach (Guid g in List1)
            {
                if (!List2.Contains(g))
                {
                    Ret = true;
                    break;
                }
            }
            // The second pass runs only when every ID of List1 was found in List2. It catches IDs
            // present only in List2, such as [a] against [a, c].
            if (!Ret)
            {
                foreach (Guid g in List2)
                {
                    if (!List1.Contains(g))
                    {
                        Ret = true;
                        break;
                    }
                }
            }
            return Ret;
        }

        /// <summary>
        /// Returns true unless a window set touched by the selection holds an unselected unit whose
        /// matching question is visible. With ConsiderCommonAlwaysDisplayQuestionsVisible set, a
        /// question whose common logic is AlwaysDisplay also counts as visible. The question group
        /// and question are looked up on each unit by BackendName. A null at either lookup skips
        /// that unit. If GetWindowSetGroup yields no groups, the result is true.
        /// </summary>
        public static bool AllUnitsSelected(AWindowGroup windowgroup, List<Guid> windows, Question oQ, QuestionGroup oQG, bool ConsiderCommonAlwaysDisplayQuestionsVisible)
        {
            bool Ret = true;
            foreach (WindowAndWindowset windowandwindowset in windowgroup.GetWindowSetGroup(windows))
            {
                foreach (AWindow w in windowandwindowset.Windowset.Windows)
                {
                    // Only units in the window set that are outside the selection are checked;
                    // selected units never make the result false.
                    if (!windowandwindowset.Windows.Contains(w))
                    {
                        QuestionGroup qg = w.QuestionGroups[oQG.BackendName];
                        if (qg != null)
                        {
                            Question q = qg.Questions[oQ.BackendName];
                            if (q != null)
                            {
                                if (q.Visible || (ConsiderCommonAlwaysDisplayQuestionsVisible && q.CommonLogicValue == CommonLogicValues.AlwaysDisplay))
                                {
                                    Ret = false;
                                    break;
                                }
                            }
                        }
                    }
                }
                if (!Ret)
                    break;
            }
            return Ret;
        }

        /// <summary>
        /// Dimension counterpart: true unless an unselected unit in a touched window set has a
        /// visible dimension with the same BackendName. There is no AlwaysDisplay option here; only
        /// Visible counts.
        /// </summary>
        public static bool AllUnitsSelected(AWindowGroup windowgroup, List<Guid> windows, Dimension oD)
        {
            bool Ret = true;
            foreach (WindowAndWindowset windowandwindowset in windowgroup.GetWindowSetGroup(windows))
            {
                foreach (AWindow w in windowandwindowset.Windowset.Windows)
                {
                    if (!windowandwindowset.Windows.Contains(w))
                    {
                        foreach (Dimension dim in w.Dimensions)
                        {
                            if (dim.BackendName == oD.BackendName)
                            {
                                if (dim.Visible)
                                    Ret = false;
                                // Only the first same-named dimension on each unit is examined.
                                // The inner loop stops there whether or not that dimension is
                                // visible.
                                break;
                            }
                        }
                    }
                    if (!Ret)
                        break;
                }
                if (!Ret)
                    break;
            }
            return Ret;
        }

        /// <summary>
        /// Loads extra fields for a question in three steps: validate, resolve the ID pair, then
        /// load. It passes no answer tag and uses the Question base type. A null result means
        /// either the validation or the ID lookup failed. Otherwise the result is whatever
        /// ExtraFieldsLoad returns for the resolved ID and item ID.
        /// </summary>
        public static KeyValuePair<string,string>[] LoadExtraFieldsForQuestion(QuestionInformation questionInfo, MultiBrandDataAccess dataAccess, AWindowGroup windowGroup)
        {
            bool includeUnusedKeyValues;
            IAppDataAccess appDataAccess;
            QuestionExtraFieldType questionExtraFieldType;
            if (!ExtraFieldValidToLoad(questionInfo, null, dataAccess, windowGroup, ExtraFieldBaseType.Question
                , out includeUnusedKeyValues, out appDataAccess, out questionExtraFieldType))
            {
                return null;
            }

            Guid id;
            int itemId;

            // Returns early with null when no ID pair can be resolved for this extra field type.
            if (!ExtraFieldTryGetId(questionInfo, questionExtraFieldType, out id, out itemId))
            {
                return null;
            }
            
            return ExtraFieldsLoad(includeUnusedKeyValues, id, itemId, questionExtraFieldType, appDataAccess, windowGroup);
        }

        /// <summary>
        /// Answer counterpart of the question loader. The answer tag is passed to both validation
        /// and ID lookup, and the Answer base type is used.
        /// </summary>
        public static KeyValuePair<string,string>[] LoadExtraFieldsForAnswer(QuestionInformation questionInfo, AnswerTag answerTag, MultiBrandDataAccess dataAccess, AWindowGroup windowGroup)
        {
            bool includeUnusedKeyValues;
            IAppDataAccess appDataAccess;
            QuestionExtraFieldType questionExtraFieldType;
            if (!ExtraFieldValidToLoad(questionInfo, answerTag, dataAccess, windowGroup, ExtraFieldBaseType.Answer
                , out includeUnusedKeyValues, out appDataAccess, out questionExtraFieldType))
            {
                return null;
            }
            
            Guid id;
            int itemId;
            if (!ExtraFieldTryGetId(questionInfo, answerTag, questionExtraFieldType, out id, out itemId))
            {
                return null;
            }
            
            return ExtraFieldsLoad(includeUnusedKeyValues, id, itemId, questionExtraFieldType, appDataAccess, windowGroup);
        }

        #endregion
        #region Private Static Methods

        /// <summary>
        /// Handles a typed tip-to-tip dimension at group level. It parses the answer and finds the
        /// group dimension with the same BackendName. It then builds a check list (the edited
        /// dimension followed by the other tip-to-tip dimensions) and a matching apply list of the
        /// group's same-named dimensions. The group tracks the change and may veto it. If not
        /// vetoed, the frame is derived from the tip-to-tip values and each apply dimension's new
        /// value is recorded.
        /// </summary>
        private static bool OnTipToTipDimensionChange(String answer, Dimension dimension, AWindowGroup windowgroup, DimensionList tipToTipDimensions, NumericDisplayParameters NumericDisplayParameters, AnsweredBy answeredby)
        {
            bool ret = false;
            float FloatAnswer = -1;
            try
            {
                FloatAnswer = CommonFunctions.ParseFreeNumeric(answer, dimension.ConvertUOM, NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.DisplayMeasurementType, NumericDisplayParameters.BackendMeasurementType);
            }
            catch { }
            // A parse failure leaves -1 here, and any value of -1 or below is also rejected, so
            // nothing changes and false is returned. Zero passes this test.
            if (FloatAnswer > -1)
            {
                foreach (Dimension checkD in (ZALDETIAArrayList3)windowgroup.Dimensions)
                {
                    if (checkD.BackendName == dimension.BackendName)
                    {
                        DimensionList tipToTipCheckDimensions = new DimensionList();
                        tipToTipCheckDimensions.Add(dimension);
                        DimensionList tipToTipApplyDimensions = new DimensionList();
                        tipToTipApplyDimensions.Add(checkD);
                        // The check and apply lists stay index-aligned: each tip-to-tip dimension
                        // added to the check list gets the group's dimension of the same name in
                        // the same step. Duplicates of the edited dimension are skipped.
                        foreach (Dimension d1 in (ZALDETIAArrayList3)tipToTipDimensions)
                        {
                            if (!tipToTipCheckDimensions.Contains(d1))
                            {
                                tipToTipCheckDimensions.Add(d1);
                                tipToTipApplyDimensions.Add(GetDimension(windowgroup,d1.BackendName));
                            }
                        }
                        bool Proceed = true;
                        // TrackTipToTipDimensionChange sets Proceed. When it comes back false, no
                        // frame is derived and no dimension change is recorded.
                        windowgroup.TrackTipToTipDimensionChange(tipToTipCheckDimensions, dimension, FloatAnswer, out Proceed);
                        if (Proceed)
                        {
                            windowgroup.GetFrameFromTipToTip(tipToTipCheckDimensions, tipToTipApplyDimensions, windowgroup.TipToTipType);
                            foreach (Dimension d2 in (ZALDETIAArrayList3)tipToTipApplyDimensions)
                            {
                                // The type test reads the group dimension found above, not each
                                // d2. It chooses for every applied dimension whether the numeric
                                // Value or the CurrentAnswer is recorded.
                                if (checkD.QuestionType == QuestionTypes.FreeNumeric)
                                    windowgroup.TrackDimensionChange(d2, d2.Value, answeredby);
                                else
                                    windowgroup.TrackDimensionChange(d2, d2.CurrentAnswer, answeredby);
                            }
                        }
                        // True is returned once the named dimension is found, even when Proceed
                        // was false and nothing was applied.
                        ret = true;
                        break;
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// Window-set counterpart of the group handler. It builds the same aligned check and apply
        /// lists from the window set's dimensions. Tracking records who answered, and there is no
        /// veto step. The frame is derived through the first mull group's CommonDLL with the window
        /// set passed in. It returns true once the named dimension is found, and false on a failed
        /// or negative parse.
        /// </summary>
        private static bool OnTipToTipDimensionChange(String answer, Dimension dimension, AWindowGroup windowgroup, AWindowset windowset, DimensionList tipToTipDimensions, NumericDisplayParameters NumericDisplayParameters, AnsweredBy answeredby)
        {
            bool ret = false;
            float FloatAnswer = -1;
            try
            {
                FloatAnswer = CommonFunctions.ParseFreeNumeric(answer, dimension.ConvertUOM, NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.DisplayMeasurementType, NumericDisplayParameters.BackendMeasurementType);
            }
            catch { }
            if (FloatAnswer > -1)
            {
                foreach (Dimension checkD in (ZALDETIAArrayList3)windowset.Dimensions)
                {
                    if (checkD.BackendName == dimension.BackendName)
                    {
                        DimensionList tipToTipCheckDimensions = new DimensionList();
                        tipToTipCheckDimensions.Add(dimension);
                        DimensionList tipToTipApplyDimensions = new DimensionList();
                        tipToTipApplyDimensions.Add(checkD);
                        foreach (Dimension d1 in (ZALDETIAArrayList3)tipToTipDimensions)
                        {
                            if (!tipToTipCheckDimensions.Contains(d1))
                            {
                                tipToTipCheckDimensions.Add(d1);
                                tipToTipApplyDimensions.Add(GetDimension(windowset,d1.BackendName));
                            }
                        }
                        windowset.TrackTipToTipDimensionChange(tipToTipCheckDimensions, dimension, FloatAnswer, answeredby);
                        // The tip-to-tip type used is the window set's own, not the group's.
                        windowgroup.mullWindowGroups[0].CommonDLL.GetFrameFromTipToTip(tipToTipCheckDimensions, tipToTipApplyDimensions, windowset.TipToTipType, windowset);
                        foreach (Dimension d2 in (ZALDETIAArrayList3)tipToTipApplyDimensions)
                        {
                            if (checkD.QuestionType == QuestionTypes.FreeNumeric)
                                windowset.TrackDimensionChange(d2, d2.Value, answeredby);
                            else
                                windowset.TrackDimensionChange(d2, d2.CurrentAnswer, answeredby);
                        }
                        ret = true;
                        break;
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// Sets a grille application list answer, by answer ID, on every unit in
        /// the window set at ixWSIn, or on windowList when the index is negative. Questions are
        /// matched by DisplayName. Hidden answers are never applied.
        /// </summary>
        private static bool ApplyGrilleAppQuestionToWS(AWindowGroup windowgroup, Question question, WindowList windowList, List<Guid> windows, int ixWSIn, Guid AnswerID, AnsweredBy answeredby)
        {
            bool ret = false;
            AWindowset windowset = null;
            // An ixWSIn of -1 or below leaves windowset null, so the units come from windowList
            // instead of a single window set.
            if (ixWSIn > -1)
            {
                windowset = windowgroup.WindowSets[ixWSIn];
            }
            WindowList windowsToUpdate;
            if (windowset != null)
                windowsToUpdate = windowset.Windows;
            else
                windowsToUpdate = windowList;
            foreach (AWindow w in windowsToUpdate)
            {
                if (w.Grilleapp != null)
                {
                    // Questions are matched by DisplayName, and each unit's search ends after the
                    // first matching question, whether or not it changed.
                    foreach (Question qcheck in w.Grilleapp.Questions)
                    {
                        if (qcheck.DisplayName == question.DisplayName)
                        {
                            // Only list questions can take an answer ID. A matching question of
                            // any other type is left as is, and the unit is passed over.
                            if (qcheck.QuestionType != QuestionTypes.MultiChoiceNumeric && qcheck.QuestionType != QuestionTypes.MultiChoiceText)
                                break;
                            foreach (Answer a in qcheck.Answers)
                            {
                                if (a.ID == AnswerID && a.Visible)
                                {
                                    // ret is set once any unit that has the question changes, so
                                    // the refill below runs after any change.
                                    if (a == qcheck.CurrentAnswer)
                                        break;
                                    ret = true;
                                    w.Grilleapp.TrackQuestionChange(qcheck, a, answeredby);
                                    break;
                                }
                            }
                            // Stops at the first question with the same display name, so a unit
                            // never gets two grille application questions changed by one call.
                            break;
                        }
                    }
                }
            }
            // The refill runs only when some unit changed. With a window set, only that set
            // refills. Otherwise every window set holding an ID in windows refills; that list, not
            // windowList, decides which sets are refilled.
            if (ret)
            {
                if (windowset != null)
                {
                    windowset.FillWindowsWrap();
                }
                else
                    CallWidowsetFillWindows(windowgroup, windows);
            }
            return ret;
        }

        /// <summary>
        /// String-answer version. It parses free numeric answers, compares free text, and matches
        /// list answers by their DisplayName.
        /// </summary>
        private static bool ApplyGrilleAppQuestionToWS(AWindowGroup windowgroup, Question question, WindowList windowList, List<Guid> windows, int ixWSIn, String sAnswer, NumericDisplayParameters NumericDisplayParameters, AnsweredBy answeredby)
        {
            bool ret = false;
            AWindowset windowset = null;
            if (ixWSIn > -1)
            {
                windowset = windowgroup.WindowSets[ixWSIn];
            }
            WindowList windowsToUpdate;
            if (windowset != null)
                windowsToUpdate = windowset.Windows;
            else
                windowsToUpdate = windowList;
            foreach (AWindow w in windowsToUpdate)
            {
                if (w.Grilleapp != null)
                {
                    foreach (Question qcheck in w.Grilleapp.Questions)
                    {
                        if (qcheck.DisplayName == question.DisplayName)
                        {
                            // The free numeric branch tests the passed question's type, and
                            // compares the parsed value with that question's current value rather
                            // than the unit's. Every unit with the same display name therefore
                            // gets the same decision, and a changed value is tracked on each one.
                            if (question.QuestionType == QuestionTypes.FreeNumeric)
                            {
                                try
                                {
                                    float FloatAnswer = CommonFunctions.ParseFreeNumeric(sAnswer, question.UOMConversion, NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.DisplayMeasurementType, NumericDisplayParameters.BackendMeasurementType);
                                    ret = FloatAnswer != question.CurrentFloatValue;
                                    if (ret)
                                    {
                                        w.Grilleapp.TrackQuestionChange(qcheck, FloatAnswer, answeredby);
                                    }
                                    break;
                                }
                                catch
                                {
                                    ret = true;
                                    w.Grilleapp.TrackQuestionChange(qcheck, question.CurrentFloatValue, answeredby);
                                    break;
                                }
                            }
                            else if (qcheck.QuestionType == QuestionTypes.FreeText)
                            {
                                // Free text is compared by ordinal equality with the unit's
                                // current string. An identical string records nothing for that
                                // unit.
                                if (sAnswer == qcheck.CurrentStringValue)
                                    break;
                                ret = true;
                                w.Grilleapp.TrackQuestionChange(qcheck, sAnswer, answeredby);
                                break;
                            }
                            else
                            {
                                if (qcheck.QuestionType != QuestionTypes.MultiChoiceNumeric && qcheck.QuestionType != QuestionTypes.MultiChoiceText)
                                    break;
                                foreach (Answer a in qcheck.Answers)
                                {
                                    // List answers are matched by ordinal DisplayName equality and
                                    // must be visible. An answer equal to the current one records
                                    // nothing for that unit.
                                    if (a.DisplayName.Equals(sAnswer) && a.Visible)
                                    {
                                        if (a == qcheck.CurrentAnswer)
                                            break;
                                        ret = true;
                                        w.Grilleapp.TrackQuestionChange(qcheck, a, answeredby);
                                        break;
                                    }
                                }
                                break;
                            }
                        }
                    }
                }
            }
            if (ret)
            {
                if (windowset != null)
                {
                    windowset.FillWindowsWrap();
                }
                else
                    CallWidowsetFillWindows(windowgroup, windows);
            }
            return ret;
        }

        /// <summary>
        /// Grille pattern counterpart of the string version above. Questions are found on every
        /// glass of each unit that has a grille pattern, and changes go through that unit's
        /// pattern. The inner breaks leave only one glass's question loop, so every glass of the
        /// unit is still visited. The same free numeric, free text and list rules apply, and so
        /// does the refill at the end.
        /// </summary>
        private static bool ApplyGrillePatternQuestionToWS(AWindowGroup windowgroup, Question question, WindowList windowList, List<Guid> windows, int ixWSIn, String sAnswer, NumericDisplayParameters NumericDisplayParameters, AnsweredBy answeredBy)
        {
            bool ret = false;
            AWindowset windowset = null;
            if (ixWSIn > -1)
            {
                windowset = windowgroup.WindowSets[ixWSIn];
            }
            WindowList windowsToUpdate;
            if (windowset != null)
                windowsToUpdate = windowset.Windows;
            else
                windowsToUpdate = windowList;
            foreach (AWindow w in windowsToUpdate)
            {
                if (w.Grillepattern != null)
                {
                    // Each glass is searched by question DisplayName in turn, so one call can
                    // change the same question on several glasses of one unit.
                    foreach (Glass g in w.glass)
                    {
                        foreach (Question qcheck in g.Questions)
                        {
                            if (qcheck.DisplayName == question.DisplayName)
                            {
                                if (question.QuestionType == QuestionTypes.FreeNumeric)
                                {
                                    try
                                    {
                                        float FloatAnswer = CommonFunctions.ParseFreeNumeric(sAnswer, question.UOMConversion, NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.DisplayMeasurementType, NumericDisplayParameters.BackendMeasurementType);
                                        ret = FloatAnswer != question.CurrentFloatValue;
                                        if (ret)
                                        {
                                            w.Grillepattern.TrackQuestionChange(qcheck, FloatAnswer, answeredBy);
                                        }
                                        break;
                                    }
                                    catch
                                    {
                                        ret = true;
                                        w.Grillepattern.TrackQuestionChange(qcheck, question.CurrentFloatValue, answeredBy);
                                        break;
                                    }
                                }
                                else if (qcheck.QuestionType == QuestionTypes.FreeText)
                                {
                                    if (sAnswer == qcheck.CurrentStringValue)
                                        break;
                                    ret = true;
                                    w.Grillepattern.TrackQuestionChange(qcheck, sAnswer, answeredBy);
                                    break;
                                }
                                else
                                {
                                    if (qcheck.QuestionType != QuestionTypes.MultiChoiceNumeric && qcheck.QuestionType != QuestionTypes.MultiChoiceText)
                                        break;
                                    foreach (Answer a in qcheck.Answers)
                                    {
                                        if (a.DisplayName.Equals(sAnswer) && a.Visible)
                                        {
                                            if (a == qcheck.CurrentAnswer)
                                                break;
                                            ret = true;
                                            w.Grillepattern.TrackQuestionChange(qcheck, a, answeredBy);
                                            break;
                                        }
                                    }
                                    break;
                                }
                            }
                        }
                    }
                }
            }
            if (ret)
            {
                if (windowset != null)
                {
                    windowset.FillWindowsWrap();
                }
                else
                    CallWidowsetFillWindows(windowgroup, windows);
            }
            return ret;
        }

        /// <summary>
        /// Refills every window set that holds at least one of the given unit IDs, in the order
        /// GetWindowSets returns them.
        /// </summary>
        private static void CallWidowsetFillWindows(AWindowGroup windowgroup, List<Guid> windows)
        {
            foreach (AWindowset ws in GetWindowSets(windowgroup, windows))
            {
                ws.FillWindowsWrap();
            }
        }

        /// <summary>
        /// Collects the group's window sets that contain any unit whose ID is in windows, in group
        /// order. Each set is added at most once, because the unit loop stops at the first hit. The
        /// units checked are those yielded by EnumerateThroughUnits with true.
        /// </summary>
        private static WindowSetList GetWindowSets(AWindowGroup windowgroup, List<Guid> windows)
        {
            WindowSetList wsList = new WindowSetList();
            foreach (AWindowset ws in windowgroup.WindowSets)
            {
                foreach (AWindow w in EnumerateThroughUnits(ws, true))
                {
                    if (windows.Contains(w.ID))
                    {
                        wsList.Add(ws);
                        break;
                    }
                }
            }
            return wsList;
        }

        /// <summary>
        /// Builds a fresh Applicator for the group and returns whether it applied the answer ID for
        /// this question to windowList.
        /// </summary>
        private static bool ApplyQuestionToWS(AWindowGroup windowgroup, QuestionGroup questionGroup, Question question, WindowList windowList, int ixWSIn, Guid AnswerID, AnsweredBy answeredBy)
        {
            Applicator applicator = new Applicator(windowgroup);
            return applicator.ApplyQuestionToWindowList(questionGroup, question, AnswerID, windowList, answeredBy);
        }

        /// <summary>
        /// Only free text and free numeric answers are applied. List answers
        /// given as strings return false, and any other type also returns false.
        /// </summary>
        private static bool ApplyQuestionToWS(AWindowGroup windowgroup, QuestionGroup questionGroup, Question question, WindowList windowList, int ixWSIn, String sAnswer, NumericDisplayParameters NumericDisplayParameters, AnsweredBy answeredBy)
        {
            bool ret = false;
            Applicator applicator = new Applicator(windowgroup);
            switch (question.QuestionType)
            {
                case QuestionTypes.FreeText:
                    ret = applicator.ApplyQuestionToWindowList(questionGroup, question, sAnswer, windowList, answeredBy);
                    break;

                // Parses the answer; on success the applicator runs only if the parsed value
                // differs from the passed question's CurrentFloatValue. An equal value returns
                // false without touching any unit.
                case QuestionTypes.FreeNumeric:
                    {
                        float FloatAnswer = 0;
                        bool belongs = false;
                        try
                        {
                            FloatAnswer = CommonFunctions.ParseFreeNumeric(sAnswer, question.UOMConversion, NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.DisplayMeasurementType, NumericDisplayParameters.BackendMeasurementType);
                            belongs = true;
                        }
                        catch
                        {
                            // A failed parse applies nothing but still returns true.
                            ret = true;
                        }
                        if (belongs)
                        {
                            if (FloatAnswer != question.CurrentFloatValue)
                            {
                                ret = applicator.ApplyQuestionToWindowList(questionGroup, question, FloatAnswer, windowList, answeredBy);
                            }
                        }
                    }
                    break;

                case QuestionTypes.MultiChoiceText:
                case QuestionTypes.MultiChoiceNumeric:
                    break;
            }
            return ret;
        }

        /// <summary>
        /// Applies a list answer ID to a dimension. With a valid index, the answer goes to
        /// windowList within that window set. Otherwise it goes to each window-set group built from
        /// the selected IDs. In the second case every group is visited even after one succeeds, and
        /// the result is true when any group reported a change.
        /// </summary>
        private static bool ApplyDimensionToWS(AWindowGroup windowgroup, Dimension dimension, WindowList windowList, List<Guid> windows, int ixWSIn, Guid AnswerID, AnsweredBy answeredBy)
        {
            Applicator applicator = new Applicator(windowgroup);
            if (ixWSIn > -1)
            {
                AWindowset windowset = windowgroup.WindowSets[ixWSIn];
                return applicator.ApplyDimensionToWindowList(dimension, AnswerID, windowList, windowset, answeredBy);
            }
            else
            {
                bool ret = false;
                foreach (WindowAndWindowset windowandwindowset in windowgroup.GetWindowSetGroup(windows))
                {
                    if (applicator.ApplyDimensionToWindowList(dimension, AnswerID, windowandwindowset.Windows, windowandwindowset.Windowset, answeredBy))
                        ret = true;
                }
                return ret;
            }
        }

        /// <summary>
        /// Free numeric counterpart for typed dimension answers. List dimension types, and any type
        /// without a case, return false without change.
        /// </summary>
        private static bool ApplyDimensionToWS(AWindowGroup windowgroup, Dimension dimension, WindowList windowList, List<Guid> windows, int ixWSIn, String sAnswer, NumericDisplayParameters NumericDisplayParameters, AnsweredBy answeredBy)
        {
            bool ret = false;
            Applicator applicator = new Applicator(windowgroup);
            AWindowset windowset = null;
            if (ixWSIn > -1)
            {
                windowset = windowgroup.WindowSets[ixWSIn];
            }
            switch (dimension.QuestionType)
            {
                case QuestionTypes.FreeNumeric:
                    {
                        float FloatAnswer = 0;
                        bool belongs = false;
                        try
                        {
                            FloatAnswer = CommonFunctions.ParseFreeNumeric(sAnswer, dimension.ConvertUOM, NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.DisplayMeasurementType, NumericDisplayParameters.BackendMeasurementType);
                            belongs = true;
                        }
                        catch
                        {
                            // A failed parse applies nothing but still returns true.
                            ret = true;
                        }
                        if (belongs)
                        {
                            // Nothing is applied when the parsed value equals the dimension's
                            // current Value. Otherwise it goes to the chosen window set, or to
                            // every selected window-set group, with true returned if any group
                            // changed.
                            if (FloatAnswer != dimension.Value)
                            {
                                if (windowset != null)
                                {
                                    ret = applicator.ApplyDimensionToWindowList(dimension, FloatAnswer, windowList, windowset, answeredBy);
                                }
                                else
                                {
                                    foreach (WindowAndWindowset windowandwindowset in windowgroup.GetWindowSetGroup(windows))
                                    {
                                        if (applicator.ApplyDimensionToWindowList(dimension, FloatAnswer, windowandwindowset.Windows, windowandwindowset.Windowset, answeredBy))
                                            ret = true;
                                    }
                                }
                            }
                        }
                    }
                    break;
                case QuestionTypes.MultiChoiceNumeric:
                case QuestionTypes.MultiChoiceText:
                    break;
            }
            return ret;
        }

        /// <summary>
        /// Limits a proposed window set start so the set stays within its neighbouring mulls.
        /// Moving left raises the start to the largest StartX among left mulls above it. For
        /// example, left mulls at 4 and 6 with a new start of 2 give 6. Moving right or staying put
        /// pulls the right edge back to the smallest EndX among right mulls.
        /// </summary>
        private static float BoundsCheckStartX(AWindowset windowset, float NewStartX)
        {
            if (NewStartX < windowset.StartX)
            {
                foreach (Mull m in (ArrayList)windowset.LeftMulls)
                {
                    if (m.StartX > NewStartX)
                        NewStartX = m.StartX;
                }
            }
            else
            {
                // An unchanged start also takes this branch. Example: Width 20, a right mull
                // ending at 35 and a new start of 20 give an edge of 40, which is cut to 35, so
                // the start becomes 15.
                float EndX = NewStartX + windowset.Width;
                foreach (Mull m in (ArrayList)windowset.RightMulls)
                {
                    if (m.EndX < EndX)
                    {
                        EndX = m.EndX;
                        NewStartX = EndX - windowset.Width;
                    }
                }
            }
            return NewStartX;
        }

        /// <summary>
        /// Vertical counterpart: moving down is limited by bottom mulls, and moving up is limited
        /// by top mulls with the window set's Height. For example, Height 30, a top mull ending at
        /// 50 and a new start of 25 give a start of 20.
        /// </summary>
        private static float BoundsCheckStartY(AWindowset windowset, float NewStartY)
        {
            if (NewStartY < windowset.StartY)
            {
                foreach (Mull m in (ArrayList)windowset.BottomMulls)
                {
                    if (m.StartY > NewStartY)
                        NewStartY = m.StartY;
                }
            }
            else
            {
                float EndY = NewStartY + windowset.Height;
                foreach (Mull m in (ArrayList)windowset.TopMulls)
                {
                    if (m.EndY < EndY)
                    {
                        EndY = m.EndY;
                        NewStartY = EndY - windowset.Height;
                    }
                }
            }
            return NewStartY;
        }


        /// <summary>
        /// Forwards to CommonFunctions.TryParseFreeNumeric with the conversion and measurement
        /// settings taken from NumericDisplayParameters. It returns that call's success flag and
        /// leaves the parsed value in FloatAnswer.
        /// </summary>
        private static bool TryParseFreeNumeric(string Answer, bool ConvertUOM, out float FloatAnswer
            , NumericDisplayParameters NumericDisplayParameters)
        {
            return CommonFunctions.TryParseFreeNumeric(out FloatAnswer, Answer, ConvertUOM, NumericDisplayParameters.ConvertMeasurementValues,
                     NumericDisplayParameters.DisplayMeasurementType, NumericDisplayParameters.BackendMeasurementType);
        }

        #endregion
    }
}
