/*
 * Applies stored preset answers to window configuration objects: window questions, dimensions,
 * wrapping questions, grille type and pattern choices, and grille app questions. The public entry
 * points gather the targets of a unit, window set or window group into three lists (units,
 * wrappings and grille units) and then handle each preset according to its Level. For each preset,
 * a processor finds the matching question instances and gives up if their count is wrong.
 * Otherwise it sorts each instance into already set, changed or could not change, and applies the
 * lock and hide actions. AfterAppliedPreset then refills and redraws the window sets that changed.
 * Flags in PresetProcessingSettings decide which visibility and lock checks are skipped, which
 * actions run, and whether answers are written directly or through the tracking calls.
 */
using System.Collections;
using System.Collections.Generic;
using WeltaRia;
using DPWd = WeltaRia;

namespace WeltaRia.DoorModels
{
    /// <summary>
    /// Every member is static and there are no fields, so each call works only on the preset list,
    /// the settings and the objects reachable from the target passed in.
    /// </summary>
    public static class PresetsHelper
    {
        /// <summary>
        /// Single-unit entry point: only this unit is searched for window questions and dimensions,
        /// while grille presets go to its topmost parent unit. Its parent wrapping is included only
        /// when it has one.
        /// </summary>
        public static PresetProcessingResults ProcessAllPresets(PresetList presets, PresetProcessingSettings settings, DPWd.AWindow unit)
        {
            List<DPWd.AWindow> units = new List<DPWd.AWindow>(1) { unit };
            List<DPWd.MIREVELWrapping> wraps = new List<DPWd.MIREVELWrapping>(1);
            // The list holds the topmost ParentWindow, or is empty when that base unit is a nested
            // subunit, so grille presets can then find no instance.
            List<DPWd.AWindow> grilleUnits = GetGrilleUnit(unit);

            // Our current DLLs won't skip an undrawn wrapping,
            // so:
            if (unit.ParentWrapping != null) wraps.Add(unit.ParentWrapping);

            // The private overload below runs every preset against the three lists built here.
            return ProcessAllPresets(presets, settings, units, wraps, grilleUnits);
        }

        /// <summary>
        /// Group entry point: subunits and windows of every window set are searched for questions,
        /// but only the Windows become grille units. Wrappings are added only when
        /// aMullWindowGroups is not null.
        /// </summary>
        public static PresetProcessingResults ProcessAllPresets(PresetList presets, PresetProcessingSettings settings, DPWd.AWindowGroup windowGroup)
        {
            // Build lists of objects to pass to ProcessAllPresets.

            List<DPWd.AWindow> units = new List<DPWd.AWindow>();
            List<DPWd.MIREVELWrapping> wraps = new List<DPWd.MIREVELWrapping>();
            List<DPWd.AWindow> grilleUnits = new List<DPWd.AWindow>();

            foreach (DPWd.AWindowset windowSet in windowGroup.WindowSets)
            {
                // Subunits are added before windows, and this order is the order in which
                // instances are processed and counted.
                foreach (DPWd.AWindow subunit in windowSet.SubUnits) units.Add(subunit);
                foreach (DPWd.AWindow window in windowSet.Windows)
                {
                    units.Add(window);
                    grilleUnits.Add(window);
                }
            }

            // Our current DLLs won't skip an undrawn wrapping,
            // so:
            if (windowGroup.aMullWindowGroups != null)
                foreach (DPWd.AMullWindowGroup mullWindowGroup in windowGroup.aMullWindowGroups)
                    wraps.Add(mullWindowGroup.WrappingDLL);

            return ProcessAllPresets(presets, settings, units, wraps, grilleUnits);
        }

        /// <summary>
        /// Same gathering as the group overload for a single window set. Here ParentWrapping is
        /// enumerated as a collection of wrappings, unlike the single-unit overload.
        /// </summary>
        public static PresetProcessingResults ProcessAllPresets(PresetList presets, PresetProcessingSettings settings, DPWd.AWindowset windowSet)
        {
            // Build lists of objects to pass to ProcessAllPresets.

            List<DPWd.AWindow> units = new List<DPWd.AWindow>();
            List<DPWd.MIREVELWrapping> wraps = new List<DPWd.MIREVELWrapping>();
            List<DPWd.AWindow> grilleUnits = new List<DPWd.AWindow>();

            foreach(DPWd.AWindow subunit in windowSet.SubUnits) units.Add(subunit);
            foreach (DPWd.AWindow window in windowSet.Windows)
            {
                units.Add(window);
                grilleUnits.Add(window);
            }

            // Our current DLLs won't skip an undrawn wrapping,
            // so:
            foreach (DPWd.MIREVELWrapping wrap in windowSet.ParentWrapping) wraps.Add(wrap);

            return ProcessAllPresets(presets, settings, units, wraps, grilleUnits);
        }
        /// <summary>
        /// Produces exactly one result per preset, in list order, so the result count always equals
        /// presets.Count, whatever the levels.
        /// </summary>
        private static PresetProcessingResults ProcessAllPresets(PresetList presets, PresetProcessingSettings settings, List<DPWd.AWindow> units, List<DPWd.MIREVELWrapping> wraps, List<DPWd.AWindow> grilleUnits)
        {
            // The capacity matches the count because every preset adds one result, including the
            // ones that are skipped.
            List<PresetProcessingSingleResult> results = new List<PresetProcessingSingleResult>(presets.Count);

            foreach (Preset preset in presets)
            {
                switch (preset.Level)
                {
                case PresetQuestionLevels.WindowQuestion:
                    results.Add(ProcessPresetForWindowQuestion(preset, settings, units));
                    break;
                case PresetQuestionLevels.WindowDimension:
                    results.Add(ProcessPresetForWindowDimension(preset, settings, units));
                    break;
                case PresetQuestionLevels.WrappingQuestion:
                    results.Add(ProcessPresetForWrappingQuestion(preset, settings, wraps));
                    break;
                case PresetQuestionLevels.GrilleType:
                    results.Add(ProcessPresetForGrilleTypeOrPattern(preset, settings, grilleUnits, false));
                    break;
                case PresetQuestionLevels.GrillePattern:
                    results.Add(ProcessPresetForGrilleTypeOrPattern(preset, settings, grilleUnits, true));
                    break;
                case PresetQuestionLevels.GrilleAppQuestion:
                    results.Add(ProcessPresetForGrilleAppQuestion(preset, settings, grilleUnits));
                    break;
                case PresetQuestionLevels.NotSet:
                default:
                    // An unset or unknown level still yields a result, built only from the preset,
                    // with no search and no change.
                    results.Add(new PresetProcessingSingleResult(preset));
                    break;
                }
            }

            // The settings are returned along with the results so callers can see which actions
            // produced these counts.
            return new PresetProcessingResults(results, settings);
        }

        /// <summary>
        /// Filtered entry point: presets of other levels are skipped and produce no result entry,
        /// so the result list can be shorter than the preset list.
        /// </summary>
        public static PresetProcessingResults ProcessPresetsForWindowQuestions(PresetList presets, PresetProcessingSettings settings, DPWd.AWindow unit)
        {
            List<DPWd.AWindow> units = new List<DPWd.AWindow>(1) { unit };
            List<PresetProcessingSingleResult> results = new List<PresetProcessingSingleResult>(presets.Count);

            foreach (Preset preset in presets)
            {
                if (preset.Level != PresetQuestionLevels.WindowQuestion) continue;
                results.Add(ProcessPresetForWindowQuestion(preset, settings, units));
            }

            return new PresetProcessingResults(results, settings);
        }

        /// <summary>
        /// Only WindowDimension presets are applied, against this single unit and, when a preset is
        /// common, its nested subunits.
        /// </summary>
        public static PresetProcessingResults ProcessPresetsForWindowDimensions(PresetList presets, PresetProcessingSettings settings, DPWd.AWindow unit)
        {
            List<DPWd.AWindow> units = new List<DPWd.AWindow>(1) { unit };
            List<PresetProcessingSingleResult> results = new List<PresetProcessingSingleResult>(presets.Count);

            foreach (Preset preset in presets)
            {
                if (preset.Level != PresetQuestionLevels.WindowDimension) continue;
                results.Add(ProcessPresetForWindowDimension(preset, settings, units));
            }

            return new PresetProcessingResults(results, settings);
        }

        /// <summary>
        /// GrilleType and GrillePattern presets are applied in their list order, and each runs its
        /// own AfterAppliedPreset. A later preset therefore sees the state left by an earlier one.
        /// </summary>
        public static PresetProcessingResults ProcessPresetsForGrilleTypeAndPattern(PresetList presets, PresetProcessingSettings settings, DPWd.AWindow unit)
        {
            List<DPWd.AWindow> grilleUnits = GetGrilleUnit(unit);
            List<PresetProcessingSingleResult> results = new List<PresetProcessingSingleResult>(presets.Count);

            foreach (Preset preset in presets)
            {
                if (preset.Level == PresetQuestionLevels.GrilleType)
                    results.Add(ProcessPresetForGrilleTypeOrPattern(preset, settings, grilleUnits, false));
                else if (preset.Level == PresetQuestionLevels.GrillePattern)
                    results.Add(ProcessPresetForGrilleTypeOrPattern(preset, settings, grilleUnits, true));
            }

            return new PresetProcessingResults(results, settings);
        }

        /// <summary>
        /// Grille app questions are read from the base unit's Grilleapp. A base unit without one
        /// yields NumberFound 0.
        /// </summary>
        public static PresetProcessingResults ProcessPresetsForGrilleAppQuestions(PresetList presets, PresetProcessingSettings settings, DPWd.AWindow unit)
        {
            List<DPWd.AWindow> grilleUnits = GetGrilleUnit(unit);
            List<PresetProcessingSingleResult> results = new List<PresetProcessingSingleResult>(presets.Count);

            foreach (Preset preset in presets)
            {
                if (preset.Level != PresetQuestionLevels.GrilleAppQuestion) continue;
                results.Add(ProcessPresetForGrilleAppQuestion(preset, settings, grilleUnits));
            }

            return new PresetProcessingResults(results, settings);
        }

        /// <summary>
        /// The wrapping is searched directly, so any preset here can reach only this one wrapping.
        /// </summary>
        public static PresetProcessingResults ProcessPresetsForWrappingQuestions(PresetList presets, PresetProcessingSettings settings, DPWd.MIREVELWrapping wrap)
        {
            List<DPWd.MIREVELWrapping> wraps = new List<DPWd.MIREVELWrapping>(1) { wrap };
            List<PresetProcessingSingleResult> results = new List<PresetProcessingSingleResult>(presets.Count);

            foreach (Preset preset in presets)
            {
                if (preset.Level != PresetQuestionLevels.WrappingQuestion) continue;
                results.Add(ProcessPresetForWrappingQuestion(preset, settings, wraps));
            }

            return new PresetProcessingResults(results, settings);
        }

        // Presets Processing Methods

        private static PresetProcessingSingleResult ProcessPresetForWindowQuestion(Preset preset, PresetProcessingSettings settings, List<DPWd.AWindow> units)
        {
            // The subunit path is resolved from each unit, the named question is collected from
            // there, the instance count is validated, and then each instance is classified and
            // acted on.
            PresetProcessingSingleResult result = new PresetProcessingSingleResult(preset);

            // Find all the questions to use.
            List<System.Tuple<DPWd.AWindow, DPWd.Question>> questions = new List<System.Tuple<DPWd.AWindow, DPWd.Question>>();
            // Units where the subunit path does not resolve are dropped here, so they add nothing
            // to NumberFound.
            List<DPWd.AWindow> subunits = FindSubunits(preset, units);
            // IsCommonQuestion doubles as the recursion switch, so a common question is also
            // collected from every nested subunit below each resolved unit.
            FindQuestions(preset, settings, subunits, preset.IsCommonQuestion, questions);

            // On a wrong count the result keeps only NumberFound. No answer, lock, hide or redraw
            // action runs.
            if (IncorrectNumberOfQuestionInstances(preset, result, questions))
                return result;

            List<DPWd.AWindowset> changedWindowsets = new List<DPWd.AWindowset>();

            // Apply the preset
            foreach (System.Tuple<DPWd.AWindow, DPWd.Question> questionFound in questions)
            {
                // Each instance hits at most one counter. When the answer differs and may be
                // applied but the action does not set it, no counter moves. For example, under
                // SetCurrentFreeTextOnly a differing allowed multi-choice answer is left
                // uncounted.
                if (AnswerMatchesPreset(preset, questionFound.Item2))
                    ++result.NumberAnswersAlreadySet;
                else if (MayApplyPresetAnswer(preset, settings, questionFound.Item2))
                { 
                    if (ActionShouldSetQuestion(settings, questionFound.Item2))
                    {
                        ApplyPresetCurrentAnswer(preset, settings, questionFound.Item1, questionFound.Item2);
                        // A null ParentWindowset or a repeated one is harmless here, because
                        // AfterAppliedPreset skips nulls and removes duplicates.
                        changedWindowsets.Add(questionFound.Item1.ParentWindowset);
                        ++result.NumberAnswersChanged;
                    }
                }
                else
                    ++result.NumberAnswersCouldNotChange;

                // Lock and hide run for every found instance, whether its answer was already set,
                // changed or refused.
                ApplyLockAndHideActions(preset, settings, questionFound.Item2);
            }

            // Refill and redraw happen once per preset, after all instances, and only when at
            // least one answer changed.
            AfterAppliedPreset(preset, settings, changedWindowsets);

            return result;
        }

        private static PresetProcessingSingleResult ProcessPresetForWindowDimension(Preset preset, PresetProcessingSettings settings, List<DPWd.AWindow> units)
        {
            // Mirrors the window-question flow but looks up a Dimension by name on each window
            // instead of searching question groups.
            PresetProcessingSingleResult result = new PresetProcessingSingleResult(preset);

            // Find all the questions to use.
            List<System.Tuple<DPWd.AWindow, DPWd.Dimension>> dimensions = new List<System.Tuple<DPWd.AWindow, DPWd.Dimension>>();
            List<DPWd.AWindow> subunits = FindSubunits(preset, units);
            // Dimensions use the same rules: recursion into subunits only for common presets, then
            // the same count check.
            FindQuestions(preset, settings, subunits, preset.IsCommonQuestion, dimensions);

            if (IncorrectNumberOfQuestionInstances(preset, result, dimensions))
                return result;

            List<DPWd.AWindowset> changedWindowsets = new List<DPWd.AWindowset>();

            // Apply the preset
            foreach (var dimensionFound in dimensions)
            {
                if (AnswerMatchesPreset(preset, dimensionFound.Item2))
                    ++result.NumberAnswersAlreadySet;
                else if (MayApplyPresetAnswer(preset, settings, dimensionFound.Item2))
                {
                    if (ActionShouldSetQuestion(settings, dimensionFound.Item2))
                    {
                        ApplyPresetCurrentAnswer(preset, settings, dimensionFound.Item1, dimensionFound.Item2);
                        changedWindowsets.Add(dimensionFound.Item1.ParentWindowset);
                        ++result.NumberAnswersChanged;
                    }
                }
                else
                    ++result.NumberAnswersCouldNotChange;

                ApplyLockAndHideActions(preset, settings, dimensionFound.Item2);
            }

            AfterAppliedPreset(preset, settings, changedWindowsets);

            return result;
        }

        private static PresetProcessingSingleResult ProcessPresetForWrappingQuestion(Preset preset, PresetProcessingSettings settings, List<DPWd.MIREVELWrapping> wraps)
        {
            // Wrapping questions are found through each wrapping's question groups, using the same
            // group and question name lookup as window questions.
            PresetProcessingSingleResult result = new PresetProcessingSingleResult(preset);

            // Find all the questions to use.
            // The preset question path is ignored here, but may contain the name of the wrapping.
            List<System.Tuple<DPWd.MIREVELWrapping, DPWd.Question>> questions = new List<System.Tuple<DPWd.MIREVELWrapping, DPWd.Question>>();
            // Wrappings have no subunits, so any subunit path is rejected with an exception before
            // any search is done.
            if (preset.SubUnitPath != null) throw new System.InvalidOperationException("The Preset.SubUnitPath property cannot be used for wrapping questions.");

            FindQuestions(preset, settings, wraps, questions);

            if (IncorrectNumberOfQuestionInstances(preset, result, questions))
                return result;

            // Apply the preset
            List<DPWd.AWindowset> changedWindowsets = new List<DPWd.AWindowset>();
            foreach (var questionFound in questions)
            {
                if (AnswerMatchesPreset(preset, questionFound.Item2))
                    ++result.NumberAnswersAlreadySet;
                else if (MayApplyPresetAnswer(preset, settings, questionFound.Item2))
                {
                    if (ActionShouldSetQuestion(settings, questionFound.Item2))
                    {
                        ApplyPresetCurrentAnswer(preset, settings, questionFound.Item1, questionFound.Item2);
                        // A changed wrapping marks every window set it holds as changed, so all of
                        // them are refilled afterward.
                        foreach (DPWd.AWindowset windowset in questionFound.Item1.WindowSets)
                            changedWindowsets.Add(windowset);
                        ++result.NumberAnswersChanged;
                    }
                }
                else
                    ++result.NumberAnswersCouldNotChange;

                ApplyLockAndHideActions(preset, settings, questionFound.Item2);
            }

            AfterAppliedPreset(preset, settings, changedWindowsets);

            return result;
        }

        private static PresetProcessingSingleResult ProcessPresetForGrilleTypeOrPattern(Preset preset, PresetProcessingSettings settings, List<DPWd.AWindow> grilleUnits, bool forGrillePattern)
        {
            // There is no question lookup here: each grille unit counts as one instance, and the
            // preset's answer is read as a numeric pattern or app id.
            PresetProcessingSingleResult result = new PresetProcessingSingleResult(preset);

            // Find all the questions to use.
            // The preset question path is ignored here, and the preset question backend name isn't used, because the Grille Type and
            // Grille Pattern questions are always the same.
            if (preset.SubUnitPath != null) throw new System.InvalidOperationException("Presets for Grille Type and Grille Pattern cannot use a subunit path.");

            // The count is checked before the answer value is read. With no grille unit the result
            // reports zero instances and no exception is raised even for a NaN value. With several
            // windows from a set and a preset that is not common, nothing is applied.
            if (IncorrectNumberOfQuestionInstances(preset, result, grilleUnits))
                return result;

            if (float.IsNaN(preset.AnswerFloatValue)) throw new System.InvalidOperationException("Presets for Grille Type and Grille Pattern must use integer answer values.");
            // The float is truncated to an integer id, so a value of 12.7 looks up id 12.
            int presetAnswerID = (int)preset.AnswerFloatValue;

            // Apply the preset
            List<DPWd.AWindowset> changedWindowsets = new List<DPWd.AWindowset>();
            foreach (DPWd.AWindow questionFound in grilleUnits)
            {
                if (AnswerMatchesPreset(preset, questionFound, forGrillePattern, presetAnswerID))
                    ++result.NumberAnswersAlreadySet;
                else if (MayApplyPresetAnswer(preset, settings, questionFound, forGrillePattern, presetAnswerID))
                {
                    // Only the SetCurrentAnswer flag can set a grille choice. The free-text-only
                    // flag never does.
                    if (ActionShouldSetQuestion(settings, questionFound, forGrillePattern))
                    {
                        ApplyPresetCurrentAnswer(preset, settings, questionFound, forGrillePattern, presetAnswerID);
                        changedWindowsets.Add(questionFound.ParentWindowset);
                        ++result.NumberAnswersChanged;
                    }
                }
                else
                    ++result.NumberAnswersCouldNotChange;

                // Grilles have no lock step, so the grille variant of the action only hides other
                // choices.
                ApplyLockAndHideActions(preset, settings, questionFound, forGrillePattern, presetAnswerID);
            }

            AfterAppliedPreset(preset, settings, changedWindowsets);

            return result;
        }

        private static PresetProcessingSingleResult ProcessPresetForGrilleAppQuestion(Preset preset, PresetProcessingSettings settings, List<DPWd.AWindow> grilleUnits)
        {
            // The question is looked up by backend name inside each grille unit's Grilleapp.
            // Subunit paths are refused in the same way as for grille types and patterns.
            PresetProcessingSingleResult result = new PresetProcessingSingleResult(preset);

            // Find all the questions to use.
            // The preset question path is ignored here, but the preset question backend name is used.
            if (preset.SubUnitPath != null) throw new System.InvalidOperationException("Presets for Grille Type and Grille Pattern cannot use a subunit path.");
            List<System.Tuple<DPWd.AGrilleApp, DPWd.Question>> questions = new List<System.Tuple<DPWd.AGrilleApp, DPWd.Question>>();
            FindQuestions(preset, settings, grilleUnits, questions);

            if (IncorrectNumberOfQuestionInstances(preset, result, questions))
                return result;

            // Apply the preset
            List<DPWd.AWindowset> changedWindowsets = new List<DPWd.AWindowset>();
            foreach (var questionFound in questions)
            {
                if (AnswerMatchesPreset(preset, questionFound.Item2))
                    ++result.NumberAnswersAlreadySet;
                else if (MayApplyPresetAnswer(preset, settings, questionFound.Item2))
                {
                    if (ActionShouldSetQuestion(settings, questionFound.Item2))
                    {
                        ApplyPresetCurrentAnswer(preset, settings, questionFound.Item1, questionFound.Item2);
                        // The changed window set is reached through the grille app's window, since
                        // the tuple holds the app and not the unit.
                        changedWindowsets.Add(questionFound.Item1.window.ParentWindowset);
                        ++result.NumberAnswersChanged;
                    }
                }
                else
                    ++result.NumberAnswersCouldNotChange;

                ApplyLockAndHideActions(preset, settings, questionFound.Item2);
            }

            AfterAppliedPreset(preset, settings, changedWindowsets);

            return result;
        }

        // Unit/Question Finding Methods

        private static DPWd.AWindow FindSubunit(Preset preset, DPWd.AWindow root)
        {
            // An unset path means the root itself. An empty path also returns the root, because
            // the loop body never runs.
            if (preset.SubUnitPath == null) return root;

            DPWd.AWindow unit = root;
            // Each name descends one level, taking the first subunit whose SubUnitName equals it.
            // For a path of "A" then "B", the result is the root's child A and then A's child B.
            foreach (string name in preset.SubUnitPath)
            {
                DPWd.AWindow subunitFound = null;
                foreach (DPWd.AWindow maybeUnit in unit.SubUnits)
                {
                    if (maybeUnit.SubUnitName != name) continue;
                    subunitFound = maybeUnit;
                    break;
                }
                // A single missing name makes the whole path fail for this root.
                if (subunitFound == null) return null;
                unit = subunitFound;
            }

            return unit;
        }

        private static List<DPWd.AWindow> FindSubunits(Preset preset, List<DPWd.AWindow> roots)
        {
            // Roots are kept in their order. Roots whose path fails are left out rather than
            // stored as null.
            List<DPWd.AWindow> found = new List<DPWd.AWindow>(roots.Count);
            foreach (DPWd.AWindow root in roots)
            {
                DPWd.AWindow subunit = FindSubunit(preset, root);
                if (subunit != null) found.Add(subunit);
            }
            return found;
        }

        private static List<DPWd.AWindow> GetGrilleUnit(DPWd.AWindow unit)
        {
            // The list holds either zero entries or one.
            List<DPWd.AWindow> grilleUnits = new List<DPWd.AWindow>(1);

            // Grille Type and Grille Pattern questions are always only on the base unit.
            DPWd.AWindow baseUnit = unit;

            // On mullion sides:
            while (baseUnit.ParentWindow != null) baseUnit = baseUnit.ParentWindow;

            // On nested units:
            if (baseUnit.SubUnitType == SubUnitTypes.NotSpecified) grilleUnits.Add(baseUnit);

            return grilleUnits;
        }

        // Presets Processing General Helper Methods

        private static bool IncorrectNumberOfQuestionInstances(Preset preset, PresetProcessingSingleResult result, System.Collections.ICollection questionInstances)
        {
            // NumberFound is recorded even when the method reports a problem, so callers can tell
            // "none found" (0) from "too many" (for example 3 with a preset that is not common).
            // It takes ICollection so lists of tuples and lists of units share it.
            result.NumberFound = questionInstances.Count;
            if (result.NumberFound == 0) return true;
            if (result.NumberFound > 1 && !preset.IsCommonQuestion) return true;

            return false;
        }

        /// <summary>
        /// The checks run in a fixed order: question visibility, then lock, then answer validity by
        /// question type. Each check can be skipped through its Ignore setting, except the type
        /// check.
        /// </summary>
        private static bool MayApplyPresetAnswer(Preset preset, PresetProcessingSettings settings, DPWd.ICommonQAndA question)
        {
            if (!settings.IgnoreQuestionVisibility && !question.Visible) return false;
            if (!settings.IgnoreQuestionLock && question.Locked) return false;

            switch (question.QuestionType)
            {
            case DPWd.QuestionTypes.MultiChoiceNumeric:
            case DPWd.QuestionTypes.MultiChoiceText:
                // Multi-choice presets name the answer by backend name. If the lookup gives null,
                // the preset is refused rather than clearing the answer.
                DPWd.Answer answerToUse = question.Answers[preset.AnswerValue];
                if (answerToUse == null) return false;
                if (!settings.IgnoreAnswerVisibility && !answerToUse.Visible) return false;
                break;

            case DPWd.QuestionTypes.FreeNumeric:
                // A NaN float means the preset carries no numeric value, so a free numeric
                // question cannot take it.
                if (float.IsNaN(preset.AnswerFloatValue)) return false;
                break;

            case DPWd.QuestionTypes.FreeText:
                break;

            default:
                // Question types not listed above are never changed by a preset.
                return false;
            }

            return true;
        }

        private static bool MayApplyPresetAnswer(Preset preset, PresetProcessingSettings settings, DPWd.AWindow grilleUnit, bool forGrillePattern, int presetAnswerID)
        {
            // The question chosen here is used only for its visibility. The answer is checked
            // through the unit's full pattern or app list.
            DPWd.GrilleQuestion questionToUse = forGrillePattern ? grilleUnit.GrilleQuestionGroup.GrillePatternQuestion : grilleUnit.GrilleQuestionGroup.GrilleTypeQuestion;

            // Both the grille question group and the specific question must be visible unless
            // question visibility is ignored. Grilles have no lock check.
            if (!settings.IgnoreQuestionVisibility && !grilleUnit.GrilleQuestionGroup.Visible) return false;
            if (!settings.IgnoreQuestionVisibility && !questionToUse.Visible) return false;
            if (forGrillePattern)
            {
                // The id must match a known grille pattern, and, unless answer visibility is
                // ignored, that pattern must be visible.
                DPWd.AGrillePattern answer = grilleUnit.AllGrillePatterns.FindByGPI(presetAnswerID);
                if (answer == null) return false;
                if (!settings.IgnoreAnswerVisibility && !answer.Visible) return false;
            }
            else
            {
                DPWd.AGrilleApp answer = grilleUnit.AllGrilleApps.FindByGAI(presetAnswerID);
                if (answer == null) return false;
                if (!settings.IgnoreAnswerVisibility && !answer.Visible) return false;
            }

            return true;
        }

        private static bool ActionShouldSetQuestion(PresetProcessingSettings settings, DPWd.ICommonQAndA question)
        {
            // Actions is a flags value: SetCurrentAnswer allows every question type, while
            // SetCurrentFreeTextOnly allows only free numeric and free text questions.
            if (settings.Actions.HasFlag(PresetProcessingActions.SetCurrentAnswer)) return true;
            if (settings.Actions.HasFlag(PresetProcessingActions.SetCurrentFreeTextOnly) &&
                (question.QuestionType == DPWd.QuestionTypes.FreeNumeric || question.QuestionType == DPWd.QuestionTypes.FreeText))
                return true;
            return false;
        }

        private static bool ActionShouldSetQuestion(PresetProcessingSettings settings, DPWd.AWindow grilleUnit, bool forGrillePattern)
        {
            if (settings.Actions.HasFlag(PresetProcessingActions.SetCurrentAnswer)) return true;
            // Grille Type or Pattern is never set when SetCurrentFreeTextOnly.
            return false;
        }

        private static void ApplyLockAndHideActions(Preset preset, PresetProcessingSettings settings, DPWd.ICommonQAndA question)
        {
            // Locking only ever sets the flag and never unlocks.
            if (!question.Locked && settings.Actions.HasFlag(PresetProcessingActions.LockQuestion))
                question.Locked = true;

            // .NET 4.0 Can't make a method that takes IEnumerable<Answer>
            if (settings.Actions.HasFlag(PresetProcessingActions.HideOtherAnswers))
                foreach (DPWd.Answer answer in question.Answers)
                    if (answer.Visible && answer.BackendName != preset.AnswerValue)
                        answer.Visible = false;
        }

        private static void ApplyLockAndHideActions(Preset preset, PresetProcessingSettings settings, DPWd.AWindow grilleUnit, bool forGrillePattern, int presetAnswerID)
        {
            // Grille choices are hidden by id: patterns by GPI and apps by GAI. Choices that are
            // already hidden stay untouched.
            if (settings.Actions.HasFlag(PresetProcessingActions.HideOtherAnswers))
            {
                if (forGrillePattern)
                {
                    foreach (DPWd.AGrillePattern answer in grilleUnit.AllGrillePatterns)
                        if (answer.Visible && answer.GPI != presetAnswerID)
                            answer.Visible = false;
                }
                else
                {
                    foreach (DPWd.AGrilleApp answer in grilleUnit.AllGrilleApps)
                        if (answer.Visible && answer.GAI != presetAnswerID)
                            answer.Visible = false;
                }
            }
        }

        private static void AfterAppliedPreset(Preset preset, PresetProcessingSettings settings, List<DPWd.AWindowset> changedWindowsets)
        {
            // Nothing is refilled or redrawn when no answer changed.
            if (changedWindowsets.Count == 0) return;

            // Find the windowset group and other options.
            DPWd.AWindowGroup windowGroup = null;
            List<DPWd.AWindowset> groupedWindowsets = new List<DPWd.AWindowset>();
            foreach (DPWd.AWindowset targetWindowset in changedWindowsets)
            {
                // Window sets without a parent window set were added as null and are skipped here.
                if (targetWindowset == null) continue;

                // If the changed window sets belong to different groups, only the last group seen
                // is redrawn.
                if (targetWindowset.ParentWindowGroup != null)
                    windowGroup = targetWindowset.ParentWindowGroup;
                // Duplicates are removed so that each window set is filled only once, even when
                // several instances in it changed.
                if (groupedWindowsets.Contains(targetWindowset) == false)
                    groupedWindowsets.Add(targetWindowset);
            }

            // FillWindowsWrap runs on each distinct changed window set, in the order they were
            // first seen.
            if (settings.RunFillWindows)
            {
                foreach (DPWd.AWindowset targetWindowset in groupedWindowsets)
                {
                    targetWindowset.FillWindowsWrap();
                }
            }

            // Redrawing needs a window group, so changes whose window sets have no parent group
            // are never redrawn here.
            if (settings.RunDrawMeAndApplyGrilles && windowGroup != null)
            {
                bool LoadTruncations = false;

                // Grille truncations are loaded only after dimension, grille type or grille
                // pattern presets. Question and wrapping presets pass false.
                switch (preset.Level)
                {
                case PresetQuestionLevels.WindowDimension:
                case PresetQuestionLevels.GrilleType:
                case PresetQuestionLevels.GrillePattern:
                    LoadTruncations = true;
                    break;
                }

                // The sequence is fixed: draw, apply grilles, load truncations, then draw again.
                windowGroup.DrawMe();

                windowGroup.GrilleEngine.ApplyGrilles();
                windowGroup.LoadGrillesTruncations(LoadTruncations);

                windowGroup.DrawMe();
            }
        }

        private static void ApplyPresetCurrentAnswer(Preset preset, PresetProcessingSettings settings, DPWd.ITrackQuestionChanges2 unit, DPWd.Question question)
        {
            // With RunQuestionChange the change goes through the owner's TrackQuestionChange.
            // Otherwise the value and AnsweredBy are written straight onto the question. Windows,
            // wrappings and grille apps all come through here as the owner.
            switch (question.QuestionType)
            {
            case DPWd.QuestionTypes.MultiChoiceNumeric:
            case DPWd.QuestionTypes.MultiChoiceText:
                // The answer is looked up again by backend name. MayApplyPresetAnswer has already
                // refused presets whose lookup gave null.
                DPWd.Answer answerToUse = question.Answers[preset.AnswerValue];
                if (settings.RunQuestionChange)
                    unit.TrackQuestionChange(question, answerToUse, settings.AnsweredBy);
                else
                {
                    question.CurrentAnswer = answerToUse;
                    question.AnsweredBy = settings.AnsweredBy;
                }
                break;

            case DPWd.QuestionTypes.FreeNumeric:
                if (settings.RunQuestionChange)
                    unit.TrackQuestionChange(question, preset.AnswerFloatValue, settings.AnsweredBy);
                else
                {
                    question.CurrentFloatValue = preset.AnswerFloatValue;
                    question.AnsweredBy = settings.AnsweredBy;
                }
                break;

            case DPWd.QuestionTypes.FreeText:
                if (settings.RunQuestionChange)
                    unit.TrackQuestionChange(question, preset.AnswerValue, settings.AnsweredBy);
                else
                {
                    question.CurrentStringValue = preset.AnswerValue;
                    question.AnsweredBy = settings.AnsweredBy;
                }
                break;
            }
        }

        private static void ApplyPresetCurrentAnswer(Preset preset, PresetProcessingSettings settings, DPWd.AWindow unit, DPWd.Dimension question)
        {
            // Dimensions go through TrackDimensionChange, and in direct mode a free numeric value
            // is written to Value rather than to a current float field.
            switch (question.QuestionType)
            {
            case DPWd.QuestionTypes.MultiChoiceNumeric:
            case DPWd.QuestionTypes.MultiChoiceText:
                DPWd.Answer answerToUse = question.Answers[preset.AnswerValue];
                if (settings.RunQuestionChange)
                    unit.TrackDimensionChange(question, answerToUse, settings.AnsweredBy);
                else
                {
                    question.CurrentAnswer = answerToUse;
                    question.AnsweredBy = settings.AnsweredBy;
                }
                break;

            case DPWd.QuestionTypes.FreeNumeric:
                if (settings.RunQuestionChange)
                    unit.TrackDimensionChange(question, preset.AnswerFloatValue, settings.AnsweredBy);
                else
                {
                    question.Value = preset.AnswerFloatValue;
                    question.AnsweredBy = settings.AnsweredBy;
                }
                break;
            }
        }

        private static void ApplyPresetCurrentAnswer(Preset preset, PresetProcessingSettings settings, DPWd.AWindow grilleUnit, bool forGrillePattern, int presetAnswerID)
        {
            // With RunApplyGrilleToWindow, the grille engine applies the pattern or app found by
            // id to the unit. Otherwise a pattern is assigned directly through GetGrillePattern.
            if (forGrillePattern)
            {
                if (settings.RunApplyGrilleToWindow)
                    grilleUnit.GrilleEngine.ApplyGrillePatternToWindow(grilleUnit, grilleUnit.AllGrillePatterns.FindByGPI(presetAnswerID));
                else
                    grilleUnit.Grillepattern = grilleUnit.GetGrillePattern(presetAnswerID);
                grilleUnit.GrillePatternAnsweredBy = settings.AnsweredBy;
            }
            else
            {
                if (settings.RunApplyGrilleToWindow)
                    grilleUnit.GrilleEngine.ApplyGrilleAppToWindow(grilleUnit, grilleUnit.AllGrilleApps.FindByGAI(presetAnswerID));
                else
                    grilleUnit.GrilleAppAnsweredBy = settings.AnsweredBy;
            }
        }

        private static bool AnswerMatchesPreset(Preset preset, DPWd.Question question)
        {
            // The preset is compared with the current answer by type: backend name for
            // multi-choice, float equality for free numeric and string equality for free text.
            // Other types never match.
            switch (question.QuestionType)
            {
            case DPWd.QuestionTypes.MultiChoiceNumeric:
            case DPWd.QuestionTypes.MultiChoiceText:
                return string.Equals(preset.AnswerValue, question.CurrentAnswerBackendName);

            case DPWd.QuestionTypes.FreeNumeric:
                // float.Equals is exact and treats NaN as equal to NaN, so 1.0 against 1.0000001
                // differs, while NaN against NaN counts as already set.
                return preset.AnswerFloatValue.Equals(question.CurrentFloatValue);

            case DPWd.QuestionTypes.FreeText:
                return string.Equals(preset.AnswerValue, question.CurrentStringValue);
            }

            return false;
        }

        private static bool AnswerMatchesPreset(Preset preset, DPWd.Dimension question)
        {
            switch (question.QuestionType)
            {
            case DPWd.QuestionTypes.MultiChoiceNumeric:
            case DPWd.QuestionTypes.MultiChoiceText:
                return string.Equals(preset.AnswerValue, question.CurrentAnswerBackendName);

            case DPWd.QuestionTypes.FreeNumeric:
                // Dimensions compare the free numeric preset with Value. Free text dimensions
                // never match.
                return preset.AnswerFloatValue.Equals(question.Value);
            }

            return false;
        }

        private static bool AnswerMatchesPreset(Preset preset, DPWd.AWindow grilleUnit, bool forGrillePattern, int presetAnswerID)
        {
            // A unit with no pattern or app currently set never matches, so it goes on to the
            // may-apply check.
            if (forGrillePattern) return grilleUnit.Grillepattern != null && grilleUnit.Grillepattern.GPI == presetAnswerID;
            else return grilleUnit.Grilleapp != null && grilleUnit.Grilleapp.GAI == presetAnswerID;
        }

        private static void FindQuestions(Preset preset, PresetProcessingSettings settings, List<DPWd.AWindow> windows, bool checkSubunits, List<System.Tuple<DPWd.AWindow, DPWd.Question>> found)
        {
            // Windows are searched in list order, and the results collect into the shared list.
            foreach (DPWd.AWindow window in windows) FindQuestions(preset, settings, window, checkSubunits, found);
        }

        private static void FindQuestions(Preset preset, PresetProcessingSettings settings, DPWd.AWindow window, bool checkSubunits, List<System.Tuple<DPWd.AWindow, DPWd.Question>> found)
        {
            // Every matching question in the window's groups is paired with its window, so the
            // apply step knows which unit to track the change on.
            foreach (DPWd.Question question in FindQuestions(preset, settings, window.QuestionGroups))
                found.Add(new System.Tuple<DPWd.AWindow, DPWd.Question>(window, question));

            // The search goes depth first: a parent's instances are added before those of its
            // subunits, recursing as deep as the subunit tree goes.
            if (checkSubunits)
                foreach (DPWd.AWindow subunit in window.SubUnits)
                    FindQuestions(preset, settings, subunit, checkSubunits, found);
        }

        /// <summary>
        /// This is a lazy iterator, so the lookups run while the caller enumerates it. Without a
        /// group name the question name is tried in every group. For example, two groups that both
        /// hold the question give two instances from one window, which fails the count check for a
        /// preset that is not common.
        /// </summary>
        private static IEnumerable<DPWd.Question> FindQuestions(Preset preset, PresetProcessingSettings settings, DPWd.QuestionGroupList questionGroups)
        {
            if (preset.QuestionGroupBackendName == null)
            {
                foreach (DPWd.QuestionGroup group in questionGroups)
                {
                    DPWd.Question question = group.Questions[preset.QuestionBackendName];
                    if (FoundQuestion(question, settings)) yield return question;
                }
            }
            else
            {
                // With a group name there is a single lookup, so at most one question per window
                // or wrapping comes from here.
                DPWd.Question question = questionGroups.GetQuestion(preset.QuestionGroupBackendName, preset.QuestionBackendName);
                if (FoundQuestion(question, settings)) yield return question;
            }
        }

        private static void FindQuestions(Preset preset, PresetProcessingSettings settings, List<DPWd.AWindow> windows, bool checkSubunits, List<System.Tuple<DPWd.AWindow, DPWd.Dimension>> found)
        {
            foreach (DPWd.AWindow window in windows) FindQuestions(preset, settings, window, checkSubunits, found);
        }

        private static void FindQuestions(Preset preset, PresetProcessingSettings settings, DPWd.AWindow window, bool checkSubunits, List<System.Tuple<DPWd.AWindow, DPWd.Dimension>> found)
        {
            // A window has at most one dimension of a given name, so each window adds zero or one
            // instance before any recursion.
            DPWd.Dimension dimension = window.Dimensions[preset.QuestionBackendName];
            if (FoundQuestion(dimension, settings)) found.Add(new System.Tuple<DPWd.AWindow, DPWd.Dimension>(window, dimension));

            if (checkSubunits)
                foreach (DPWd.AWindow subunit in window.SubUnits)
                    FindQuestions(preset, settings, subunit, checkSubunits, found);
        }

        private static void FindQuestions(Preset preset, PresetProcessingSettings settings, List<DPWd.MIREVELWrapping> wraps, List<System.Tuple<DPWd.MIREVELWrapping, DPWd.Question>> found)
        {
            // Each wrapping's questions are paired with that wrapping, so a change is tracked on,
            // and refills, the wrapping's window sets.
            foreach (DPWd.MIREVELWrapping wrap in wraps)
            {
                foreach (DPWd.Question question in FindQuestions(preset, settings, wrap.QuestionGroups))
                    found.Add(new System.Tuple<DPWd.MIREVELWrapping, DPWd.Question>(wrap, question));
            }
        }

        private static void FindQuestions(Preset preset, PresetProcessingSettings settings, List<DPWd.AWindow> grilleUnits, List<System.Tuple<DPWd.AGrilleApp, DPWd.Question>> found)
        {
            foreach (DPWd.AWindow unit in grilleUnits)
            {
                // A window without a GrilleApp will be skipped.
                if (unit.Grilleapp == null) continue;

                // Each grille unit contributes at most one question, taken from its grille app's
                // question list by backend name.
                DPWd.Question question = unit.Grilleapp.Questions[preset.QuestionBackendName];
                if (FoundQuestion(question, settings)) found.Add(new System.Tuple<DPWd.AGrilleApp, DPWd.Question>(unit.Grilleapp, question));
            }
        }

        private static bool FoundQuestion(DPWd.ICommonQAndA q, PresetProcessingSettings settings)
        {
            // Hidden questions are left out of the count unless question visibility is ignored, so
            // a hidden duplicate does not make a single visible instance fail the count check.
            return q != null && (q.Visible || settings.IgnoreQuestionVisibility);
        }
    }
}
