/*
 * Holds the result and record types used when global changes are applied to window groups, plus
 * static helpers for copying or mirroring grilles between windows. A GlobalChangeRecord is built
 * for a target window, question and group, then receives its old and new answers through
 * SetAnswer, and later a result code, message and unit. The grille helpers compare the coordinates
 * of a source window and its target windows within ALIGNMENT_TOLERANCE. The alignment test decides
 * the mirror direction and whether the buttons are enabled, while separate checks validate the
 * chosen targets and rebuild a window list from selected IDs.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.BusinessLogic
{
    public class GlobalChangesWindowGroupResult
    {
        public GlobalChangesWindowGroupResult(bool success, bool productChanged)
        {
            Success = success;
            ProductChanged = productChanged;
        }

        public bool Success { get; }
        public bool ProductChanged { get; }
    }

    /* This class keeps track of data associated with a global change including the :
     * targetted group and window and it's new and old answers etc...
     */
    internal class GlobalChangeRecord
    {
        /// <summary>
        /// ResultCode starts as NotChanged and QuestionMessage as empty, so a record that is never
        /// updated reports no change. OldAnsweredBy is read from the question right away, so the
        /// record must be created before the question's answer is altered, and targetQuestion must
        /// not be null.
        /// </summary>
        public GlobalChangeRecord(ITrackQuestionChanges2 targetWindow,
                                  Question targetQuestion,
                                  QuestionGroup targetQuestionGroup)
        {
            this.TargetWindow = targetWindow;
            this.TargetQuestion = targetQuestion;
            this.TargetQuestionGroup = targetQuestionGroup;
            this.QuestionMessage = string.Empty;
            this.ResultCode = GlobalChangeResult.NotChanged;

            this.OldAnsweredBy = TargetQuestion.AnsweredBy;
        }

        /// <summary>
        /// Answer type, old answer and new answer are always set together here, apart from
        /// construction; Unit is left untouched.
        /// </summary>
        public void SetAnswer(AnswerTypes answerType,
                              object oldAnswer,
                              object newAnswer)
        {
            this.AnswerType = answerType;
            this.OldAnswer = oldAnswer;
            this.NewAnswer = newAnswer;
        }

        public AnsweredBy OldAnsweredBy { get; private set; }
        public ITrackQuestionChanges2 TargetWindow { get; private set; }
        public Question TargetQuestion { get; private set; }
        public QuestionGroup TargetQuestionGroup { get; private set; }
        public AnswerTypes AnswerType { get; private set; }
        public object OldAnswer { get; private set; }
        public object NewAnswer { get; private set; }
        public string QuestionMessage { get; set; }
        public GlobalChangeResult ResultCode { get; set; }
        public string Unit { get; set; }
    }

    internal class FindGlobalChangeTarget
    {
        /// <summary>
        /// Pairs a global change with the group, question and stage it targets, under its own Guid.
        /// </summary>
        public FindGlobalChangeTarget(Guid Id, GlobalChange change, QuestionGroup group, Question question, GlobalChangeQuestionStages stage)
        {
            ID = Id;
            Change = change;
            Group = group;
            Question = question;
            Stage = stage;
        }

        public Guid ID { get; }

        public GlobalChange Change { get; }

        public QuestionGroup Group { get; }

        public Question Question { get; }

        public GlobalChangeQuestionStages Stage { get; }

        /// <summary>
        /// The text form of a target is just its change's Name, so two targets for the same change
        /// print identically.
        /// </summary>
        public override string ToString()
        {
            return Change.Name;
        }
    }

    public class ApplyGlobalChangesToProductSelectionResult
    {
        public ApplyGlobalChangesToProductSelectionResult(bool shouldApplyChanges, bool appliedChanges)
        {
            ShouldApplyChanges = shouldApplyChanges;
            AppliedChanges = appliedChanges;
        }

        public bool ShouldApplyChanges { get; private set; }

        public bool AppliedChanges { get; private set; }
    }

    public class BusinessLogicGrilleCopyMirrorForm
    {
        /// <summary>
        /// Applied to both the start delta and the end delta on an axis, using a strict less-than
        /// comparison.
        /// </summary>
        public  const float ALIGNMENT_TOLERANCE = 0.001f;   //1/1000 inch

        public BusinessLogicGrilleCopyMirrorForm()
        {
        }

        /// <summary>
        /// A null source always gives None, while a null target throws. X is tested before Y, so a
        /// target with the same rectangle as the source counts as Vertical. For example, a source
        /// spanning X 10..20 and a target spanning X 10.0005..20 give deltas of 0.0005 and 0, both
        /// under 0.001, so the result is Vertical.
        /// </summary>
        public static MirroringAlignmentTypes GetWindowAlignmentType(AWindow TargetWindow, AWindow SourceWindow)
        {
            if (SourceWindow != null)
            {
                var deltaStartX = Math.Abs(SourceWindow.StartX - TargetWindow.StartX);
                var deltaStartY = Math.Abs(SourceWindow.StartY - TargetWindow.StartY);

                var deltaEndX = Math.Abs(SourceWindow.EndX - TargetWindow.EndX);
                var deltaEndY = Math.Abs(SourceWindow.EndY - TargetWindow.EndY);

                // Matching X extents mean the windows share a column, one above the other.
                if (deltaStartX < ALIGNMENT_TOLERANCE && deltaEndX < ALIGNMENT_TOLERANCE)
                    return  MirroringAlignmentTypes.Vertical;

                if (deltaStartY < ALIGNMENT_TOLERANCE && deltaEndY < ALIGNMENT_TOLERANCE)
                    return MirroringAlignmentTypes.Horizontal;
            }

            return MirroringAlignmentTypes.None;
        }

        /// <summary>
        /// The direction comes only from the alignment. For Horizontal, a target with a smaller
        /// StartX is Left, so a source at StartX 30 and a target at 10 give Left, and an equal or
        /// larger StartX gives Right. For Vertical, a smaller StartY is Up, otherwise Down. None
        /// falls through to None.
        /// </summary>
        public static MirrorGrilleDirections GetWindowMirrorDirection(AWindow TargetWindow, AWindow SourceWindow)
        {
            if (SourceWindow != null)
            {
                switch (GetWindowAlignmentType(TargetWindow, SourceWindow))
                {
                    case MirroringAlignmentTypes.Horizontal:
                        if (TargetWindow.StartX < SourceWindow.StartX)
                            return MirrorGrilleDirections.Left;
                        else
                            return   MirrorGrilleDirections.Right;
                    case MirroringAlignmentTypes.Vertical:
                        if (TargetWindow.StartY < SourceWindow.StartY)
                            return   MirrorGrilleDirections.Up;
                        else
                            return   MirrorGrilleDirections.Down;
                }
            }

            return MirrorGrilleDirections.None;
        }

        /// <summary>
        /// Returns true only when a source exists, at least one target is chosen, and no target
        /// shares the source's ID. Every other path adds exactly one message to Errors and returns
        /// false.
        /// </summary>
        public static bool ValidateTargetWindows(
                                    IList<string> Errors, 
                                    WindowList TargetWindows,
                                    AWindow SourceWindow)
        {
            if (SourceWindow != null)
            {
                if (TargetWindows.Count > 0) 
                {
                    // Despite its name, bValid becomes true when the source window is found among
                    // the targets, and that case is reported as an error.
                    bool bValid = false;
                    //ensure that target window isn't a clone of the source window
                    foreach (AWindow win in TargetWindows)
                    {
                        if (win.ID == SourceWindow.ID)
                        {
                            bValid = true;  //found a clone - certainly not valid
                            break;
                        }
                    }

                    if (!bValid)
                        return true;
                    else
                        Errors.Add("The selected windows cannot contain the source window.");
                }
                else
                    Errors.Add("A window was not selected for the target.");
            }
            else
                Errors.Add("There is no source window specified (this shouldn't happen).");

            return false;
        }
        
        //determine whether we *can* enable the "Add" and "Add All" buttons.
        public static bool OnTargetWindowsChanges(WindowList TargetWindows, AWindow SourceWindow)
        {
            //enable the button if all of the windows pass the alignment test:
            bool bEnableButton = true;
            // An empty list leaves the buttons enabled. A null source makes every window fail the
            // alignment test, so any non-empty list disables them.
            foreach (AWindow win in TargetWindows)
            {
                if (GetWindowAlignmentType(win, SourceWindow) == MirroringAlignmentTypes.None)
                {
                    bEnableButton = false;
                    break;
                }
            }
            return bEnableButton;
        }

        public static void OnSelectedIDsChanges(WindowList SelectedWindows,
                                                AWindowGroup SourceWindowGroup,
                                                List<Guid> SelectedIDs)
        {
            // The list is cleared first, so it ends up holding only matches for the current IDs,
            // in SelectedIDs order. An ID with no match is skipped, and a repeated ID adds the
            // same window again.
            SelectedWindows.Clear();
            foreach (Guid windowId in SelectedIDs)
            {
                // GetAllWindows is called again for each ID, and only the first window with a
                // matching ID is taken.
                foreach (AWindow window in SourceWindowGroup.GetAllWindows())
                {
                    if (window.ID == windowId)
                    {
                        SelectedWindows.Add(window);
                        break;
                    }
                }
            }
        }
    }
}
