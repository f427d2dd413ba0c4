/*
 * Carries the options for applying presets and the per-preset counts that such a run produces. It
 * then folds those counts into one summary. PresetProcessingResults copies the single results and
 * derives two flags from them. AnyAnswersChanged is set when any preset changed at least one
 * answer. AllPresetsMatch is cleared when a preset found nothing, or found more values than were
 * already set plus changed.
 */
using WeltaRia.CommonQAManagement;
using WeltaRia.DoorModels;
using ZALDETIA.User;
using System.Collections.Generic;

namespace WeltaRia.DoorModels
{
    public class PresetProcessingSettings
    {
        /// <summary>
        /// Defaults: every Ignore and Run flag is false, Actions is None, and answers are
        /// attributed to the system.
        /// </summary>
        public PresetProcessingSettings()
        {
            IgnoreAnswerVisibility = false;
            IgnoreQuestionVisibility = false;
            IgnoreQuestionLock = false;

            AnsweredBy = AnsweredBy.System;
            RunQuestionChange = false;
            RunFillWindows = false;
            RunDrawMeAndApplyGrilles = false;
            RunApplyGrilleToWindow = false;
            Actions = PresetProcessingActions.None;
        }

        /// <summary>
        /// Copies all nine properties from original, giving a separate settings object the caller
        /// can change without touching the source.
        /// </summary>
        public PresetProcessingSettings(PresetProcessingSettings original)
        {
            IgnoreAnswerVisibility = original.IgnoreAnswerVisibility;
            IgnoreQuestionVisibility = original.IgnoreQuestionVisibility;
            IgnoreQuestionLock = original.IgnoreQuestionLock;

            AnsweredBy = original.AnsweredBy;
            RunQuestionChange = original.RunQuestionChange;
            RunFillWindows = original.RunFillWindows;
            RunDrawMeAndApplyGrilles = original.RunDrawMeAndApplyGrilles;
            RunApplyGrilleToWindow = original.RunApplyGrilleToWindow;
            Actions = original.Actions;
        }

        public bool IgnoreQuestionVisibility { get; set; }
        public bool IgnoreAnswerVisibility { get; set; }
        public bool IgnoreQuestionLock { get; set; }

        public AnsweredBy AnsweredBy { get; set; }
        public PresetProcessingActions Actions { get; set; }
        public bool RunQuestionChange { get; set; }
        public bool RunFillWindows { get; set; }
        public bool RunDrawMeAndApplyGrilles { get; set; }
        public bool RunApplyGrilleToWindow { get; set; }
    }

    /// <summary>
    /// Counters for one preset. PresetProcessingResults reads only these four counts.
    /// </summary>
    public class PresetProcessingSingleResult
    {
        public PresetProcessingSingleResult(Preset preset)
        {
            this.Preset = preset;
        }

        public Preset Preset { get; private set; }

        /// <summary>
        /// Number of default values located for the preset, which the summary compares against the
        /// already-set and changed counts.
        /// </summary>
        public int NumberFound { get; set; }
        public int NumberAnswersAlreadySet { get; set; }
        public int NumberAnswersChanged { get; set; }
        public int NumberAnswersCouldNotChange { get; set; }
    }

    public class PresetProcessingResults
    {
        public PresetProcessingResults(IEnumerable<PresetProcessingSingleResult> results, PresetProcessingSettings settings)
        {
            // The sequence is copied into a new list, so adding to or removing from the caller's
            // collection afterwards does not change IndividualResults.
            this.IndividualResults = new List<PresetProcessingSingleResult>(results);

            // Starts true and can only be cleared in the loop. An empty result set therefore
            // reports all presets matching, with AnyAnswersChanged left false.
            this.AllPresetsMatch = true;
            foreach (PresetProcessingSingleResult result in this.IndividualResults)
            {
                if (result.NumberAnswersChanged > 0)
                {
                    this.AnyAnswersChanged = true;
                }

                // Example: NumberFound 3, NumberAnswersAlreadySet 1, NumberAnswersChanged 1 gives
                // 2 correct. Since 3 > 2, AllPresetsMatch becomes false.
                int NumberCorrect = result.NumberAnswersAlreadySet + result.NumberAnswersChanged;

                // A preset with no values found counts as a mismatch even though nothing failed.
                if (result.NumberFound == 0)   //if no default values were found
                {
                    this.AllPresetsMatch = false;
                }
                else if (result.NumberFound > NumberCorrect)  //if some default values found could not be set
                {
                    this.AllPresetsMatch = false;
                }
            }
        }

        public List<PresetProcessingSingleResult> IndividualResults { get; private set; }
        /// <summary>
        /// Both flags have public setters, so values computed in the constructor can later be
        /// overwritten.
        /// </summary>
        public bool AllPresetsMatch { get; set; }
        public bool AnyAnswersChanged { get; set; }
    }
}
