/*
 * Builds the QuestionInformation records for window grille pattern and grille type answers,
 * general window questions and extensible mull questions. Each builder fills in the question text,
 * answer text, target windows or mulls, lock state and stop type. Where a window set has a stored
 * preference in generateDECParams.NonDimensionPreferences, the builder compares the current answer
 * with it. Preferences are keyed as name + "|" + the upper-cased set group name. Differs breakout
 * variants put a per-window or per-mull visual indicator in front of the text. Window question
 * identifiers stay distinct only across calls that share one UsedQuestionIDs Hashtable, and mull
 * identifiers stay stable only across calls that share one cache dictionary.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using WeltaRia.BusinessLogic.Resources;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Timers;
using System.Xml.Serialization;
using static System.Windows.Forms.LinkLabel;
using WeltaRia.BusinessLogic;

namespace WeltaRia.BusinessLogic
{
    public partial class BusinessLogicQandA
    {
        /// <summary>
        /// Builds the grille pattern question for one window. The preference check sets
        /// MatchesPreference or DoesNotMatchPreference only when the window has a parent set and a
        /// "GRILLE PATTERN|&lt;GROUP&gt;" preference exists. Otherwise both flags are left unset.
        /// </summary>
        static QuestionInformation AddGrillePatternQuestion(GenerateDecModeQandAParams generateDECParams, AWindow nextWindow,
            string currentGrillePattern, string grillePatternQuestionName, GrilleQuestion grilleQuestion, bool forDiffers = false)
        {
            var ret = new QuestionInformation();
            ret.BrandID = generateDECParams.WindowGroup.DataAccess.CurrentBrandID;
            if (nextWindow.ParentWindowset != null)
            {
                clsPreferences p;
                // A null group name stays null, and concatenating null yields an empty string, so
                // the key becomes "GRILLE PATTERN|".
                string preferenceKey = nextWindow.ParentWindowset.GroupName;
                if (preferenceKey != null)
                {
                    preferenceKey = preferenceKey.ToUpper();
                }
                if (generateDECParams.NonDimensionPreferences.TryGetValue(
                    "GRILLE PATTERN" + "|" + preferenceKey, out p))
                {
                    // The answer matches if it equals either the preference's name or its value,
                    // ignoring case and surrounding whitespace. For example, " Colonial " matches
                    // an AnswerName of "colonial".
                    if (currentGrillePattern.Trim().Equals(p.AnswerName.Trim(), StringComparison.CurrentCultureIgnoreCase) ||
                        currentGrillePattern.Trim().Equals(p.AnswerValue.Trim(), StringComparison.CurrentCultureIgnoreCase))
                    {
                        ret.MatchesPreference = true;
                    }
                    else
                    {
                        ret.DoesNotMatchPreference = true;
                    }
                }
            }
            if (forDiffers)
            {
                // For a differs breakout the caller's question name is used instead of the group's
                // display name, with the window's indicator and a space in front of it.
                ret.DiffersVisualIndicator = generateDECParams.WindowVisualIndicators[nextWindow].Indicator;
                ret.QuestionText = ret.DiffersVisualIndicator + " " + grillePatternQuestionName;
                ret.IsDiffersBreakoutQuestion = true;
            }
            else
            {
                // Falls back to the resource text when the window has no grille question group.
                ret.QuestionText = nextWindow.GrilleQuestionGroup != null ? nextWindow.GrilleQuestionGroup.GrillePatternQuestion.DisplayName : Strings.GrillePattern;
            }
            ret.AnswerText = currentGrillePattern;
            ret.GrillePatterns = nextWindow.AllGrillePatterns;
            ret.SelectedGrillePattern = nextWindow.Grillepattern;
            ret.SourceWindowGuids = new List<Guid>() { nextWindow.ID };
            ret.TargetWindows = new WindowList() { nextWindow };
            ret.QuestionClass = QuestionClass.WindowGrillePattern;
            // Every grille pattern question gets the same constant identifier rather than one
            // taken from the question list.
            ret.UniqueIdentifier = GRILLE_PATTERN_ID;
            // With no grille question group there is no source for a stop type, so Unset is used.
            ret.StopType = nextWindow.GrilleQuestionGroup == null ? StopTypeEnum.Unset : nextWindow.GrilleQuestionGroup.GrillePatternQuestion.StopType;
            ret.GrilleQuestion = grilleQuestion;
            return ret;
        }

        /// <summary>
        /// Same construction as AddGrillePatternQuestion, but for the grille type. The preference
        /// key uses "GRILLE TYPE", and the window's grille app list and current grille app are
        /// used.
        /// </summary>
        static QuestionInformation AddGrilleAppQuestion(GenerateDecModeQandAParams generateDECParams, AWindow window,
            string currentGrilleApp, string grilleAppQuestionName, GrilleQuestion grilleQuestion, bool forDiffers = false)
        {
            var ret = new QuestionInformation();
            ret.BrandID = generateDECParams.WindowGroup.DataAccess.CurrentBrandID;
            if (window.ParentWindowset != null)
            {
                clsPreferences p;
                string preferenceKey = window.ParentWindowset.GroupName;
                if (preferenceKey != null)
                {
                    preferenceKey = preferenceKey.ToUpper();
                }
                // Looks up the preference for this window set's group name, upper-cased to match
                // how keys are built here.
                if (generateDECParams.NonDimensionPreferences.TryGetValue(
                    "GRILLE TYPE" + "|" + preferenceKey, out p))
                {
                    // The comparison trims both sides and ignores case, and accepts either the
                    // preference's name or its value.
                    if (currentGrilleApp.Trim().Equals(p.AnswerName.Trim(), StringComparison.CurrentCultureIgnoreCase) ||
                        currentGrilleApp.Trim().Equals(p.AnswerValue.Trim(), StringComparison.CurrentCultureIgnoreCase))
                    {
                        ret.MatchesPreference = true;
                    }
                    else
                    {
                        ret.DoesNotMatchPreference = true;
                    }
                }
            }
            if (forDiffers)
            {
                ret.DiffersVisualIndicator = generateDECParams.WindowVisualIndicators[window].Indicator;
                ret.QuestionText = ret.DiffersVisualIndicator + " " + grilleAppQuestionName;
                ret.IsDiffersBreakoutQuestion = true;
            }
            else
            {
                // The text is the group's grille type display name, or the resource text when the
                // window has no grille question group.
                ret.QuestionText = window != null && window.GrilleQuestionGroup != null ? window.GrilleQuestionGroup.GrilleTypeQuestion.DisplayName : Strings.GrilleType;
            }
            ret.AnswerText = currentGrilleApp;
            ret.GrilleApps = window.AllGrilleApps;
            ret.SelectedGrilleApp = window.Grilleapp;
            ret.SourceWindowGuids = new List<Guid>() { window.ID };
            ret.TargetWindows = new WindowList() { window };
            ret.QuestionClass = QuestionClass.WindowGrilleType;
            // A fixed identifier shared by all grille type questions, like GRILLE_PATTERN_ID for
            // patterns.
            ret.UniqueIdentifier = GRILLE_TYPE_ID;
            ret.StopType = window.GrilleQuestionGroup == null ? StopTypeEnum.Unset : window.GrilleQuestionGroup.GrilleTypeQuestion.StopType;
            ret.GrilleQuestion = grilleQuestion;
            return ret;
        }

        /// <summary>
        /// Builds one window question entry, or returns null when GetQuestionAnswerString reports
        /// no answer through noAnswer. UsedQuestionIDs is both read and extended here, so its
        /// contents decide whether this call claims the template QuestionID or gets a derived one.
        /// </summary>
        internal static QuestionInformation AddWindowQuestion(AWindow oW,
            List<Guid> WindowGuidInList,
            WindowList WindowInList,
            Question oQ,
            QuestionGroup oQG,
            QuestionClass QuestionClass,
            WindowList SubUnitsForCommon,
            bool ForDiffersBreakout,
            Hashtable UsedQuestionIDs,
            GenerateDecModeQandAParams generateDECParams
            )
        {
            string strAnswer;
            bool noAnswer = false;
            QuestionInformation ret = null;

            // For the common question class, answers that differ between units are shown as the
            // AnswersDiffer text instead of a single value.
            strAnswer = GetQuestionAnswerString(oQ, Strings.AnswersDiffer,
                (QuestionClass == QuestionClass.WindowCommonQuestion),
                ref noAnswer,
                generateDECParams.NumericDisplayParameters);

            if (!noAnswer)
            {
                string strDisplayName = oQ.DisplayName;
                string strDisplayNameWithIndicator = strDisplayName;
                bool bLock = false;

                // Locks when the question must cover every unit of a multi-unit window and more
                // than one unit in the set carries it. The "select all units" hint tells the user
                // why. A window without a parent set does not lock here.
                if (oQ.RequireAllUnitsInWindowSetSelected && oW.NumberOfUnits > 1 && oW.ParentWindowset != null && oW.ParentWindowset.WindowQuestionCount(oQ.BackendName, false) > 1)
                {
                    bLock = true;
                    strDisplayNameWithIndicator += " " + Strings.SelectAllUnits;
                }
                else if (QuestionClass != QuestionClass.WindowCommonQuestion &&
                         oQ.Locked && oQ.CommonLocked == CommonLock.LockCommon)
                {
                    // The hint only goes on the text. Whether the question is locked still comes
                    // from oQ.Locked below.
                    strDisplayNameWithIndicator += " " + Strings.ChangeOnCommon;
                }

                // The lock is the OR of three things: the multi-unit rule above, the question's
                // own lock, and a hidden question shown in a differs breakout.
                bLock |= oQ.Locked;
                bLock |= (ForDiffersBreakout && !oQ.Visible);

                ret = new QuestionInformation();

                // The first time a QuestionID is seen in this pass, it is used as-is and recorded.
                if (!UsedQuestionIDs.ContainsKey(oQ.QuestionID))
                {
                    ret.UniqueIdentifier = oQ.QuestionID;
                    UsedQuestionIDs.Add(oQ.QuestionID, null);
                }
                else
                {
                    // This condition occurs most often when a single
                    // window is split into multiple window sets.
                    // Creating a new guid based on
                    // the template QuestionID preserves this unique ID
                    // so that when something is altered in one window
                    // set it will alter it in all window sets in which
                    // the host window resides.
                    if (NeedToGenerateUniqueGuidFromSource(generateDECParams.WindowGroup.WebContext))
                    {
                        // The derived guid is recorded as well, so a third occurrence of the same
                        // question steps past it to the next free value.
                        ret.UniqueIdentifier = CreateNewGuidFromSource(oQ.QuestionID, UsedQuestionIDs);
                        UsedQuestionIDs.Add(ret.UniqueIdentifier, null);
                    }
                }

                if (ForDiffersBreakout)
                {
                    // The indicator goes in front of the whole text, including any hint already
                    // added. The result reads as indicator, space, name, space, hint.
                    ret.DiffersVisualIndicator = generateDECParams.WindowVisualIndicators[oW].Indicator;
                    strDisplayNameWithIndicator = ret.DiffersVisualIndicator + " " + strDisplayNameWithIndicator;
                }

                ret.BrandID = generateDECParams.WindowGroup.DataAccess.CurrentBrandID;
                ret.QuestionText = strDisplayNameWithIndicator;
                ret.AnswerText = strAnswer;
                // The alternate display text is looked up only when alternate values are enabled.
                // Otherwise it is an empty string.
                ret.AnswerOverrideDisplayText = generateDECParams.ConfiguratorConfig.AlternateValuesEnabled ?
                    generateDECParams.WindowGroup.LibraryObject.GetWindowQuestionAttributeValue(
                    strAnswer, oW, oQ)
                    : string.Empty;
                ret.Question = oQ;
                ret.QuestionGroup = oQG;
                ret.IsLocked = bLock;
                // The lists are stored by reference, not copied, so a caller that reuses a list
                // shares it with this entry.
                ret.SourceWindowGuids = WindowGuidInList;
                ret.TargetWindows = WindowInList;
                ret.QuestionClass = QuestionClass;
                ret.SubUnitsForCommon = SubUnitsForCommon;

                if (oW.ParentWindowset != null && generateDECParams.NonDimensionPreferences != null)
                {
                    clsPreferences p;
                    string preferenceKey = oW.ParentWindowset.GroupName;
                    if (preferenceKey != null)
                    {
                        preferenceKey = preferenceKey.ToUpper();
                    }

                    // The key uses the plain display name, without the indicator or hint, trimmed
                    // and upper-cased. For example, " Width " in group "north" gives
                    // "WIDTH|NORTH".
                    if (generateDECParams.NonDimensionPreferences.TryGetValue(strDisplayName.Trim().ToUpper() + "|" + preferenceKey, out p))
                    {
                        // A null result from MatchesPreference means the preference cannot be
                        // judged, and then neither flag is set.
                        bool? matches = oQ.MatchesPreference(p);
                        if (matches.HasValue)
                        {
                            if (matches.Value)
                            {
                                ret.MatchesPreference = true;
                            }
                            else
                            {
                                ret.DoesNotMatchPreference = true;
                            }
                        }
                    }
                }
                ret.IsDiffersBreakoutQuestion = ForDiffersBreakout;
                ret.StopType = oQ.StopType;
            }
            return ret;
        }

        /// <summary>
        /// Derives a guid that is not in UsedQuestionIDs from a template guid. Bytes 4 to 15 are
        /// kept, and only the first four bytes, read as an int, are stepped upward until the result
        /// is unused. For example, if the first int is 41 and the guid with 42 is already used, the
        /// guid with 43 is returned.
        /// </summary>
        private static Guid CreateNewGuidFromSource(Guid source, Hashtable UsedQuestionIDs)
        {
            var returnMyGuid = Guid.Empty;

            int[] arrayGuid = new int[4];
            // Splits the 16 guid bytes into four 32-bit ints in machine byte order. BitConverter
            // writes them back in the same order.
            Buffer.BlockCopy(source.ToByteArray(), 0, arrayGuid, 0, 16);
            var myNewGuidBytes = new byte[16];
            // Ints 1 to 3 are copied once before the loop. Only bytes 0 to 3 change on each try.
            BitConverter.GetBytes(arrayGuid[1]).CopyTo(myNewGuidBytes, 4);
            BitConverter.GetBytes(arrayGuid[2]).CopyTo(myNewGuidBytes, 8);
            BitConverter.GetBytes(arrayGuid[3]).CopyTo(myNewGuidBytes, 12);
            bool foundUnUsed = false;
            bool wrapped = false;

            while (!foundUnUsed)
            {
                // Add 1 to "low order order" bucket of first doublet
                if (arrayGuid[0] != Int32.MaxValue)
                {
                    // The step happens before the first check, so the template guid itself is
                    // never returned.
                    arrayGuid[0] = arrayGuid[0] + 1;
                }
                else
                {
                    // ----- rollover condition, wrap things (Looks like it can only wrap once - whehter this is correct or not would need proof)
                    if (wrapped)
                        throw new Exception("Unable to generate a new GUID based on : " + source.ToString() + " and with a used GUID count of : " + UsedQuestionIDs.Count.ToString());
                    // Jumping from Int32.MaxValue to Int32.MinValue continues the search over the
                    // negative range. A second wrap throws, naming the template guid and the size
                    // of the used-ID table.
                    arrayGuid[0] = int.MinValue;
                    wrapped = true;
                }

                // Write back to the GUID byte array
                BitConverter.GetBytes(arrayGuid[0]).CopyTo(myNewGuidBytes, 0);
                // A new Guid is built from the updated bytes on each try, then checked against the
                // table.
                returnMyGuid = new Guid(myNewGuidBytes);

                if (!UsedQuestionIDs.ContainsKey(returnMyGuid))
                    foundUnUsed = true;
            }
            return returnMyGuid;            
        }

        /// <summary>
        /// Returns the alternate display text for a mull answer, or an empty string when alternate
        /// values are disabled. A single mull uses the per-mull lookups, and any other count,
        /// including zero, uses the common lookups. A null Question selects the value-based lookup
        /// instead of the question-based one.
        /// </summary>
        private static string GetMullAlternateAttribute(string AnswerValue, ExtensibleMullQuestion Question,
            MullList Mulls, ParadigmPlusAppConfig ConfiguratorConfig, AWindowGroup WindowGroup)
        {
            var returnAlternateAttribute = string.Empty;
            if (ConfiguratorConfig.AlternateValuesEnabled)
            {
                if (Mulls.Count == 1)
                {
                    returnAlternateAttribute = Question == null
                        ? WindowGroup.LibraryObject.GetMullValueAttributeValue(AnswerValue, Mulls[0])
                        : WindowGroup.LibraryObject.GetMullQuestionAttributeValue(AnswerValue,
                            Mulls[0], Question);
                }
                else
                {
                    returnAlternateAttribute = Question == null ?
                        WindowGroup.LibraryObject.GetMullCommonValueAttributeValue(AnswerValue, Mulls)
                        : WindowGroup.LibraryObject.GetMullCommonQuestionAttributeValue(AnswerValue, Mulls,
                            Question);
                }
            }
            return returnAlternateAttribute;
        }

        /// <summary>
        /// Builds an extensible mull question entry. It returns null when oQ is null or its type is
        /// not Choice, Float, Integer or String. Its identifier is shared through
        /// MullExtensibleQuestionsCache by every call that passes the same cache and question ID.
        /// </summary>
        private static QuestionInformation AddExtensibleMullQuestion(ExtensibleMullQuestion oQ, bool AllMullsInWSSelected,
            bool IsCommonQuestion, MullList Mulls, bool AllLocked, bool ForHorizontalMull, bool ForDiffersBreakout,
            Dictionary<int, Guid> MullExtensibleQuestionsCache, GenerateDecModeQandAParams generateDECParams, string PrependMullOrientation)
        {
            QuestionInformation ret = null;

            if (oQ != null)
            {
                ret = new QuestionInformation();
                ret.BrandID = generateDECParams.WindowGroup.DataAccess.CurrentBrandID;
                ret.SourceMulls = Mulls;
                // The orientation prefix is joined without a separator, so any spacing must
                // already be inside PrependMullOrientation.
                ret.QuestionText = PrependMullOrientation + oQ.DisplayName;
                ret.ExtensibleMullQuestion = oQ;
                ret.QuestionClass = QuestionClass.MullExtensibleQuestion;

                if (ForDiffersBreakout)
                {
                    // The indicator is looked up by the first mull's ID only, and it is placed
                    // before the orientation prefix.
                    ret.DiffersVisualIndicator = generateDECParams.MullVisualIndicators[Mulls[0].MullID].Indicator;
                    ret.QuestionText = ret.DiffersVisualIndicator + " " + ret.QuestionText;
                }

                Guid myMullGuid;
                // The first call for a given IntQuestionID stores a fresh random guid. Later calls
                // with the same cache reuse it, so the same question across mulls has one
                // identifier.
                if (MullExtensibleQuestionsCache.ContainsKey(oQ.IntQuestionID))
                {
                    myMullGuid = MullExtensibleQuestionsCache[oQ.IntQuestionID];
                }
                else
                {
                    myMullGuid = Guid.NewGuid();
                    MullExtensibleQuestionsCache[oQ.IntQuestionID] = myMullGuid;
                }
                ret.UniqueIdentifier = myMullGuid;


                string strAnswer = null;

                switch (oQ.QuestionType)
                {
                    case QuestionTypes.Choice:
                        // For a common question, no current choice means the mulls answer
                        // differently. For a single mull it means the answer is blank.
                        if (oQ.CurrentAnswer == null)
                        {
                            strAnswer = IsCommonQuestion ? BusinessLogicMulls.ANSWERS_DIFFER : string.Empty;
                        }
                        else
                        {
                            // The choice's display name goes through the measurement conversion,
                            // using the question's unit-of-measure setting and the display
                            // fraction tolerance.
                            strAnswer = GeneralMath.DoFrontEndConversion(
                                generateDECParams.NumericDisplayParameters.ConvertMeasurementValues,
                                generateDECParams.NumericDisplayParameters.BackendMeasurementType,
                                generateDECParams.NumericDisplayParameters.DisplayMeasurementType,
                                oQ.UOMConversion,
                                generateDECParams.NumericDisplayParameters.FractionTolerance,
                                oQ.CurrentAnswer.DisplayName);
                        }
                        break;
                    case QuestionTypes.Float:
                        // For a common question, a float value of exactly -666.666f is shown as
                        // ANSWERS_DIFFER. For a non-common question the same value is converted
                        // like any other number.
                        if (IsCommonQuestion && oQ.CurrentFloatValue == -666.666f)
                        {
                            strAnswer = BusinessLogicMulls.ANSWERS_DIFFER;
                        }
                        else
                        {
                            strAnswer = GeneralMath.DoFrontEndConversion(
                                generateDECParams.NumericDisplayParameters.ConvertMeasurementValues,
                                generateDECParams.NumericDisplayParameters.BackendMeasurementType,
                                generateDECParams.NumericDisplayParameters.DisplayMeasurementType,
                                oQ.UOMConversion,
                                generateDECParams.NumericDisplayParameters.FractionTolerance,
                                oQ.CurrentFloatValue);
                        }
                        break;
                    case QuestionTypes.Integer:
                        if (oQ.CurrentAnswer == null)
                        {
                            strAnswer = IsCommonQuestion ? BusinessLogicMulls.ANSWERS_DIFFER : string.Empty;
                        }
                        else
                        {
                            // Integer answers are shown as the choice's display name with no
                            // measurement conversion.
                            strAnswer = oQ.CurrentAnswer.DisplayName;
                        }
                        break;
                    case QuestionTypes.String:
                        strAnswer = oQ.CurrentStringValue;
                        break;
                    default:
                        // An unsupported type discards the partly built entry. A new cache entry
                        // made above for this question ID stays in the cache.
                        return null;
                }
                
                // Locked if any one holds: the caller marks all mulls locked, the question is
                // locked, the question needs every mull in the set selected but not all are, or it
                // is a hidden question in a differs breakout.
                ret.IsLocked = AllLocked
                               || oQ.Locked
                               || (oQ.RequireAllUnitsInWindowSetSelected && !AllMullsInWSSelected)
                               || (ForDiffersBreakout && !oQ.Visible);
                ret.AnswerText = strAnswer;
                // The alternate text uses the answer string as shown, after any conversion or
                // ANSWERS_DIFFER substitution.
                ret.AnswerOverrideDisplayText = GetMullAlternateAttribute(strAnswer, oQ, Mulls,
                    generateDECParams.ConfiguratorConfig, generateDECParams.WindowGroup);
                ret.IsDiffersBreakoutQuestion = ForDiffersBreakout;
                ret.StopType = oQ.StopType;
            }
            return ret;             
        }

    }

}
