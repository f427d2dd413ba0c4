/*
 * Flags for which preset steps to perform, combined with bitwise OR.
 */
using System;

namespace WeltaRia.DoorModels
{
    /// <summary>
    /// Every named value is a distinct single bit from 1 to 1024, so combinations never collide.
    /// For example, SetCurrentAnswer | LockQuestion is 3.
    /// </summary>
    [Flags]
    public enum PresetProcessingActions
    {
        None = 0,
        SetCurrentAnswer = 1 << 0,
        LockQuestion = 1 << 1,
        HideOtherAnswers = 1 << 2,
        SetCurrentFreeTextOnly = 1 << 3,
        // Members the PK libraries name (appended).
        AnswerQuestions = 512,
        ChangeAllLockStates = 1024,
        ChangeVisibility = 16,
        FilterDimensions = 32,
        FindOnly = 64,
        SetOtherQuestionValues = 128,
        SetWindowQuestionValues = 256,
    }
}
