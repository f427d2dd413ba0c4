/*
 * Records how one question's answer differs between a before and an after QASnapshot, with the
 * user-facing Limitation message and the flags that decide whether it is shown. One constructor
 * copies explicit values, as used for lock-state and available-answer differences. The other
 * resets defaults through Init, copies question data from whichever snapshot exists, and picks a
 * message by prediction versus actual change, by cleared, changed or removed answer, and by
 * whether a user change caused it. A missing new snapshot sends the old one through
 * SetRemoveAffected to raise removal flags. ConvertToPKTestingQAErrors later maps the finished
 * flags and difference type to testing errors.
 */
using System;
using System.Collections.Generic;
using System.Xml.XPath;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    /// <summary>
    /// Describes how a single question/answer differs between two QASnapshots,
    /// together with the message that should be shown to the user and the
    /// flags that tell whether the message should be suppressed.
    /// </summary>
    public class QADifferences
    {
        /// <summary>
        /// Comes from the template snapshot or from a constructor argument; after Init it is
        /// QADifferenceType.None, which makes Filter in QADifferencesList suppress a triggered
        /// change.
        /// </summary>
        public QADifferenceType DifferenceType { get; private set; }
        public string QuestionGroupBackendName { get; private set; }
        public string QuestionBackendName { get; private set; }
        public string OldAnswerBackendName { get; private set; }
        public string OldAnswerText { get; private set; }
        public Guid? OldAnswerID { get; private set; }
        public AnsweredBy OldAnsweredBy { get; private set; }
        public string NewAnswerBackendName { get; private set; }
        public string NewAnswerText { get; private set; }
        public Guid? NewAnswerID { get; private set; }
        public AnsweredBy NewAnsweredBy { get; private set; }
        public AWindow AffectedWindow { get; private set; }
        public Guid AffectedWrappingID { get; private set; }
        public Glass AffectedGlass { get; private set; }
        public AWindowset AffectedWindowset { get; private set; }
        public AWindowGroup AffectedWindowGroup { get; private set; }
        public Mull AffectedMull { get; private set; }
        /// <summary>
        /// WasLocked and IsLocked hold the lock state before and after; for a LockedStateChanged
        /// difference their mismatch becomes LockedAdded or LockedRemoved, and Filter suppresses a
        /// triggered change that was and is locked while visible in both snapshots.
        /// </summary>
        public bool WasLocked { get; private set; }
        public bool IsLocked { get; private set; }
        /// <summary>
        /// In the snapshot constructor WasVisible is true exactly when the old snapshot exists, and
        /// IsVisible exactly when the new one does; the explicit constructor leaves both false.
        /// ConvertToPKTestingQAErrors reads this pair to detect reset or hidden questions.
        /// </summary>
        public bool WasVisible { get; private set; }
        public bool IsVisible { get; private set; }
        /// <summary>
        /// The removal flags are raised only by SetRemoveAffected, which runs only when the new
        /// snapshot is missing; any raised flag makes Filter suppress the triggered change.
        /// </summary>
        public bool RemovedAffectedWindow { get; private set; }
        public bool RemovedQuestion { get; private set; }
        public bool RemovedAffectedWrapping { get; private set; }
        public bool RemovedAffectedMull { get; private set; }
        public bool RemoveAffectedWindowset { get; private set; }
        /// <summary>
        /// Settable from outside because Filter and SupressDuplicateMessages set it after
        /// construction; the snapshot constructor sets it itself when the old snapshot is missing
        /// or both are missing.
        /// </summary>
        public bool SuppressMessage { get; set; }
        /// <summary>
        /// Copied only from the new snapshot, so a removal (no new snapshot) is always false and
        /// Build files it under triggered changes.
        /// </summary>
        public bool IsSelectedQuestion { get; private set; }
        /// <summary>
        /// Created only by the snapshot constructor, after its early return for two missing
        /// snapshots; in every other case it stays null.
        /// </summary>
        public Limitations Limitation { get; private set; }
        /// <summary>
        /// Taken from the old snapshot; Filter suppresses any triggered change where it is true.
        /// </summary>
        public bool WasUnanswered { get; private set; }
        /// <summary>
        /// SupressDuplicateMessages merges identical messages by this indicator and skips entries
        /// whose indicator is empty.
        /// </summary>
        public string VisualIndicator { get; private set; }
        /// <summary>
        /// Starts at zero and is incremented by Build once for each snapshot sharing a non-empty
        /// QuestionID; a count above 1 with a single indicator gets the single-unit message format.
        /// </summary>
        public int QuestionCount { get; set; }
        public string QuestionDisplayName { get; private set; }
        public Guid QuestionID { get; private set; }
        public string QuestionGroupDisplayName { get; private set; }
        public QuestionTypes QuestionType { get; private set; }
        /// <summary>
        /// In the snapshot constructor this is the template snapshot's PrimaryKey.WindowsetID.
        /// </summary>
        public Guid AffectedWindowsetID { get; set; }

        /// <param name="differenceType">The type of difference between the QA's; for example, window dimension answer added.</param>
        /// <param name="previousAnswerDisplayName">The display name of the previous (also refered to as the old) answer.</param>
        /// <param name="answerDisplayName">The display name of the answer (also refered to as the new answer).</param>
        /// <param name="previousAnswerBackendName">The backend name of the previous (also refered to as the old) answer.</param>
        /// <param name="answerBackendName">The backend name of the answer (also refered to as the new answer).</param>
        /// <param name="previousAnswerID">The noteworthy ID for the previous answer i.e. Window Type ID (also refered to as the old answer ID)</param>
        /// <param name="newAnswerID">The noteworthy ID associated with the new answer (also refered to as the new answer ID)</param>
        /// <param name="questionDisplayName">The display name of the question associated with the answer(s).</param>
        /// <param name="questionBackendName">The backend name of the question associated with the answer(s).</param>
        /// <param name="questionGroupDisplayName">The display name of the group associated with the answer(s).</param>
        /// <param name="questionGroupBackendName">The backend name of the group associated with the answer(s).</param>
        /// <param name="previousLocked">Whether the answer was prelocked.</param>
        /// <param name="locked">Whether the answer is locked.</param>
        /// <param name="questionType">The question type of the question associated with the answer.</param>
        /// <param name="questionID">The question id.</param>
        /// <param name="affectedWindowsetID">The id of the affected windowset.</param>
        public QADifferences(QADifferenceType differenceType,
                             string previousAnswerDisplayName,
                             string answerDisplayName,
                             string previousAnswerBackendName,
                             string answerBackendName,
                             Guid? previousAnswerID,
                             Guid? newAnswerID,
                             string questionDisplayName,
                             string questionBackendName,
                             string questionGroupDisplayName,
                             string questionGroupBackendName,
                             bool previousLocked,
                             bool locked,
                             QuestionTypes questionType,
                             Guid questionID,
                             Guid affectedWindowsetID)
        {
            // Copies each argument into its property without checks. Init is not called, so every
            // property not assigned here keeps its language default: null strings and Limitation,
            // false flags including WasVisible and IsVisible, and zero QuestionCount. With both
            // visibility flags false, ConvertToPKTestingQAErrors goes on to the difference-type
            // and lock-state checks for objects made here.
            this.DifferenceType = differenceType;
            this.OldAnswerText = previousAnswerDisplayName;
            this.OldAnswerBackendName = previousAnswerBackendName;
            this.NewAnswerText = answerDisplayName;
            this.NewAnswerBackendName = answerBackendName;
            this.OldAnswerID = previousAnswerID;
            this.NewAnswerID = newAnswerID;
            this.QuestionDisplayName = questionDisplayName;
            this.QuestionBackendName = questionBackendName;
            this.QuestionGroupDisplayName = questionGroupDisplayName;
            this.QuestionGroupBackendName = questionGroupBackendName;
            this.WasLocked = previousLocked;
            this.IsLocked = locked;
            this.QuestionType = questionType;
            this.QuestionID = questionID;
            this.AffectedWindowsetID = affectedWindowsetID;
        }

        /// <summary>
        /// Determines how two QASnapshots differ, which QASnapshot is the
        /// one whose Q/A the user answered, and an appropriate suggestion 
        /// for things the user should see.
        /// </summary>
        /// <param name="oldSnapshot"></param>
        /// <param name="newSnapshot"></param>
        /// <param name="userChangedSnapshot"></param>
        /// <param name="isPrediction">True for predictions, false for actual changes</param>
        public QADifferences(QASnapshot oldSnapshot,
                             QASnapshot newSnapshot,
                             QASnapshot userChangedSnapshot,
                             bool isPrediction)
        {
            // templateSnapshot supplies the shared question data; the two bools are filled by
            // DoTargetAndQuestionStillExist only when the new snapshot is missing.
            QASnapshot templateSnapshot = null;
            bool targetStillExists = false;
            bool qStillExists = false;
            string tempString = string.Empty;

            // Init runs first so every branch below starts from known defaults; many branches set
            // only some properties, and the early return relies entirely on those defaults.
            this.Init();

            // With neither snapshot there is nothing to compare: the object keeps Init's defaults,
            // DifferenceType None, and Limitation stays null.
            if (oldSnapshot == null &&
                newSnapshot == null)
            {
                SuppressMessage = true;
                return;
            }

            // The old snapshot is preferred, so for a changed or removed answer the question
            // names, affected objects and indicator describe the state before the change; the new
            // snapshot is the template only for additions.
            if (oldSnapshot != null)
                templateSnapshot = oldSnapshot;
            else
                templateSnapshot = newSnapshot;

            // A changed answer therefore keeps the difference type recorded on the old snapshot.
            this.DifferenceType = templateSnapshot.DifferenceType;

            this.QuestionGroupBackendName = templateSnapshot.QuestionGroupBackendName;
            this.QuestionBackendName = templateSnapshot.QuestionBackendName;
            this.QuestionDisplayName = templateSnapshot.QuestionDisplayName;
            this.QuestionGroupDisplayName = templateSnapshot.QuestionSectionName;
            this.QuestionID = templateSnapshot.PrimaryKey.QuestionInformationID;
            this.AffectedWindowsetID = templateSnapshot.PrimaryKey.WindowsetID;

            // These references come from the template, so a removal still points at the window,
            // glass, windowset, group or mull the old answer was attached to.
            this.AffectedWindow = templateSnapshot.AffectedWindow;
            this.AffectedWrappingID = templateSnapshot.AffectedWrappingID;
            this.AffectedGlass = templateSnapshot.AffectedGlass;
            this.AffectedWindowset = templateSnapshot.AffectedWindowset;
            this.AffectedWindowGroup = templateSnapshot.AffectedWindowgroup;
            this.AffectedMull = templateSnapshot.AffectedMull;

            this.VisualIndicator = templateSnapshot.VisualIndicator;

            // Taken from the template here, but overwritten from the new snapshot below whenever
            // one exists.
            this.QuestionType = templateSnapshot.QuestionType;

            // Build increments this afterwards for changed and removed answers, so each object
            // starts from zero.
            this.QuestionCount = 0;

            if (oldSnapshot != null)
            {
                this.OldAnswerBackendName = oldSnapshot.AnswerBackendName;
                this.OldAnswerText = oldSnapshot.AnswerText;
                this.OldAnsweredBy = oldSnapshot.AnsweredBy;
                this.WasUnanswered = oldSnapshot.IsUnanswered;
                this.WasLocked = oldSnapshot.IsLocked;
                // Marks that the question existed before; ConvertToPKTestingQAErrors pairs this
                // with IsVisible.
                this.WasVisible = true;
                this.OldAnswerID = oldSnapshot.AnswerID;
            }
            else
                SuppressMessage = true;

            if (newSnapshot != null)
            {
                this.NewAnswerBackendName = string.Empty;
                this.NewAnswerText = newSnapshot.AnswerText;
                this.NewAnsweredBy = newSnapshot.AnsweredBy;
                this.NewAnswerID = newSnapshot.AnswerID;
                // Only the new snapshot can mark the selected question; Build uses this to split
                // user changes from triggered changes.
                this.IsSelectedQuestion = newSnapshot.IsSelectedQuestion;
                this.IsLocked = newSnapshot.IsLocked;
                this.IsVisible = true;
                this.QuestionType = newSnapshot.QuestionType;
            }
            else
            {
                this.IsVisible = false;

                // oldSnapshot cannot be null here, because the case with both snapshots missing
                // already returned. SetRemoveAffected runs only when the target or the question is
                // gone, so if both still exist every removal flag stays false.
                oldSnapshot.DoTargetAndQuestionStillExist(out targetStillExists, out qStillExists);
                if (!targetStillExists ||
                    !qStillExists)
                    SetRemoveAffected(oldSnapshot, targetStillExists, qStillExists);
            }

            // Every message produced below is informational; when the old snapshot is missing
            // neither branch runs and the message stays unset.
            this.Limitation = new Limitations();
            this.Limitation.LimitationLevel = LimitationLevels.Information;

            if (oldSnapshot != null &&
                newSnapshot != null)
            {
                // question changed
                if (userChangedSnapshot != null)
                {
                    // sameQuestion is true when the user-changed question has the same display
                    // name as this one; the section name is then prefixed to tell them apart, for
                    // example section "Left" and question "Width" give "Left Width".
                    bool sameQuestion = (userChangedSnapshot != null && userChangedSnapshot.QuestionDisplayName == oldSnapshot.QuestionDisplayName);
                    string oldQName = oldSnapshot.QuestionDisplayName;
                    if (sameQuestion == true &&
                        !string.IsNullOrEmpty(oldSnapshot.QuestionSectionName))
                    {
                        oldQName = oldSnapshot.QuestionSectionName + " " + oldQName;
                    }
                    // Prediction messages pass the user's chosen answer, this question's name and,
                    // unless the question is cleared, the new answer, in that order; the resource
                    // string's placeholders must follow this order.
                    if (isPrediction)
                    {
                        if (newSnapshot.IsUnanswered)
                        {
                            tempString = InterfaceResources.Strings.SelectingAnswerWillClearQuestion;
                            Limitation.Message =
                                string.Format(tempString, 
                                              userChangedSnapshot.AnswerText, 
                                              oldQName);
                        }
                        else
                        {
                            tempString = InterfaceResources.Strings.SelectingAnswerWillChangeQuestionAnswer;
                            Limitation.Message =
                                string.Format(tempString,
                                              userChangedSnapshot.AnswerText,
                                              oldQName, 
                                              newSnapshot.AnswerText);
                        }
                    }
                    else
                    {
                        // Actual-change messages also name the question the user changed, with the
                        // same section-name prefix rule, as the first format argument.
                        string usrChangedQName = userChangedSnapshot.QuestionDisplayName;
                        if (sameQuestion == true &&
                            !string.IsNullOrEmpty(userChangedSnapshot.QuestionSectionName))
                        {
                            usrChangedQName = userChangedSnapshot.QuestionSectionName + " " + usrChangedQName;
                        }

                        // IsUnanswered on the new snapshot chooses between the cleared and the
                        // changed wording.
                        if (newSnapshot.IsUnanswered)
                        {
                            tempString = InterfaceResources.Strings.ChangingAnswerClearedQuestion;
                            Limitation.Message =
                                string.Format(tempString,
                                              usrChangedQName,
                                              userChangedSnapshot.AnswerText,
                                              oldQName);
                        }
                        else
                        {
                            tempString = InterfaceResources.Strings.ChangingAnswerChangedQuestionAnswer;
                            Limitation.Message =
                                string.Format(tempString,
                                              usrChangedQName, 
                                              userChangedSnapshot.AnswerText, 
                                              oldQName, 
                                              newSnapshot.AnswerText); 
                        }
                    }
                }
                else if (isPrediction)
                {
                    // Without a user-changed snapshot the message names only this question, using
                    // the new snapshot's display name and, unless cleared, its new answer.
                    if (newSnapshot.IsUnanswered)
                    {
                        tempString = InterfaceResources.Strings.QuestionWillBeCleared;
                        Limitation.Message =
                            string.Format(tempString,
                                          newSnapshot.QuestionDisplayName);
                    }
                    else
                    {
                        tempString = InterfaceResources.Strings.QuestionWillChangeToAnswer;
                        Limitation.Message =
                            string.Format(tempString,
                                          newSnapshot.QuestionDisplayName,
                                          newSnapshot.AnswerText);
                    }
                }
                else
                {
                    if (newSnapshot.IsUnanswered)
                    {
                        tempString = InterfaceResources.Strings.QuestionWasCleared;
                        Limitation.Message =
                            string.Format(tempString, 
                                          newSnapshot.QuestionDisplayName);
                    }
                    else
                    {
                        tempString = InterfaceResources.Strings.QuestionHasChangedToAnswer;
                        Limitation.Message =
                            string.Format(tempString,
                                          newSnapshot.QuestionDisplayName,
                                          newSnapshot.AnswerText);
                    }
                }
                // For a changed answer the message points at the new snapshot's reference object
                // and type.
                Limitation.ReferenceToSource = newSnapshot.ReferenceObject;
                Limitation.LimitationType = newSnapshot.ReferenceType;
            }
            // if new snapshot does not exist, the question was removed
            else if (newSnapshot == null)
            {
                // In removal messages the question name is used as it stands, without the
                // section-name prefix.
                if (userChangedSnapshot != null)  
                {
                    if (isPrediction)
                    {
                        tempString = InterfaceResources.Strings.SelectingAnswerWillRemoveQuestion;
                        Limitation.Message =
                            string.Format(tempString,  
                                          userChangedSnapshot.AnswerText, 
                                          oldSnapshot.QuestionDisplayName);
                    }
                    else
                    {
                        tempString = InterfaceResources.Strings.ChangingAnswerRemovedQuestion;
                        Limitation.Message =
                            string.Format(tempString,
                                          userChangedSnapshot.QuestionDisplayName,
                                          userChangedSnapshot.AnswerText,
                                          oldSnapshot.QuestionDisplayName);
                    }
                    // When the user caused the removal, the message points at the user-changed
                    // snapshot's source rather than at the removed question.
                    Limitation.ReferenceToSource = userChangedSnapshot.ReferenceObject;
                    Limitation.LimitationType = userChangedSnapshot.ReferenceType;
                }
                else
                {
                    if (isPrediction)
                    {
                        tempString = InterfaceResources.Strings.QuestionNameWillBeRemoved;
                        Limitation.Message =
                            string.Format(tempString,
                                          oldSnapshot.QuestionDisplayName);
                    }
                    else
                    {
                        tempString = InterfaceResources.Strings.QuestionNameWasRemoved;
                        Limitation.Message =
                            string.Format(tempString,
                                          oldSnapshot.QuestionDisplayName);
                    }
                    // With no user change, the message points back at the removed question's own
                    // old snapshot.
                    Limitation.ReferenceToSource = oldSnapshot.ReferenceObject;
                    Limitation.LimitationType = oldSnapshot.ReferenceType;
                }
            }
        }

        /// <summary>
        /// Initialize members
        /// </summary>
        public void Init()
        {
            // Resets only the properties below; Limitation, QuestionCount, IsSelectedQuestion,
            // VisualIndicator, the answer and question IDs, the display names, QuestionType and
            // AffectedWindowsetID keep their values, so calling it again on a built object does
            // not clear them.
            this.DifferenceType = QADifferenceType.None;

            this.QuestionGroupBackendName = string.Empty;
            this.QuestionBackendName = string.Empty;

            this.OldAnswerBackendName = string.Empty;
            this.OldAnswerText = string.Empty;
            this.OldAnsweredBy = AnsweredBy.None;

            this.NewAnswerBackendName = string.Empty;
            this.NewAnswerText = string.Empty;
            this.NewAnsweredBy = AnsweredBy.None;

            this.AffectedWindow = null;
            this.AffectedWrappingID = Guid.Empty;
            this.AffectedGlass = null;
            this.AffectedWindowset = null;
            this.AffectedWindowGroup = null;
            this.AffectedMull = null;

            this.WasLocked = false;
            this.IsLocked = false;

            this.WasVisible = false;
            this.IsVisible = false;

            this.WasUnanswered = false;

            this.RemovedAffectedWindow = false;
            this.RemovedQuestion = false;
            this.RemovedAffectedWrapping = false;
            this.RemovedAffectedMull = false;

            this.RemoveAffectedWindowset = false;

            this.SuppressMessage = false;
        }

        /// <summary>
        /// Convert QADifferences object to one or many PKTestingQAErrors
        /// Used when the qa change and pk script (test) are done together
        /// </summary>
        public HashSet<PKTestingQAError> ConvertToPKTestingQAErrors()
        {
            // Returns at most one error: a visibility error skips the later checks, and
            // LockedStateChanged is not among the switch cases, so a difference-type error and a
            // lock error are never both added. An empty set means nothing mapped.
            HashSet<PKTestingQAError> pkErrors = new HashSet<PKTestingQAError>();

            PKTestingQAErrorTypes qAErrorType = PKTestingQAErrorTypes.None;
            qAErrorType = PKTestingQAErrorTypes.None;

            //Check if this difference was caused by a question becoming visible or hidden
            if (!this.WasVisible && this.IsVisible)
            {
                qAErrorType = PKTestingQAErrorTypes.QuestionReset;
            }
            else if (this.WasVisible && !this.IsVisible)
            {
                qAErrorType = PKTestingQAErrorTypes.QuestionHidden;
            }

            if (qAErrorType != PKTestingQAErrorTypes.None)
            {
                // Every error kind receives the same ten values; QuestionType is passed as its
                // integer value.
                var error = new PKTestingQAError(qAErrorType,
                                                    OldAnswerText,
                                                    NewAnswerText,
                                                    OldAnswerID,
                                                    NewAnswerID,
                                                    QuestionDisplayName,
                                                    QuestionID,
                                                    QuestionGroupDisplayName,
                                                    (int)this.QuestionType,
                                                    AffectedWindowsetID);
                pkErrors.Add(error);
            }

            if (qAErrorType == PKTestingQAErrorTypes.None)
            {
                // Types not listed, including None and LockedStateChanged, leave the error type
                // None, so this step adds nothing for them.
                switch (DifferenceType)
                {
                    case QADifferenceType.WindowQuestionAnswerAdded:
                    case QADifferenceType.WrappingQuestionAnswerAdded:
                    case QADifferenceType.GrilleTypeAnswerAdded:
                    case QADifferenceType.GrilleTypeQuestionAnswerAdded:
                    case QADifferenceType.GrillePatternAdded:
                    case QADifferenceType.WindowDimensionAnswerAdded:
                    case QADifferenceType.WindowsetDimensionAnswerAdded:
                    case QADifferenceType.WindowgroupDimensionAnswerAdded:
                    case QADifferenceType.MullTypeAdded:
                    case QADifferenceType.MullOptionAdded:
                    case QADifferenceType.MullQuestionAnswerAdded:
                    case QADifferenceType.GrillePatternQuestionAnswerAdded:
                        qAErrorType = PKTestingQAErrorTypes.AnswerAdded;
                        break;
                    case QADifferenceType.WindowQuestionAnswerRemoved:
                    case QADifferenceType.WrappingQuestionAnswerRemoved:
                    case QADifferenceType.GrilleTypeAnswerRemoved:
                    case QADifferenceType.GrilleTypeQuestionAnswerRemoved:
                    case QADifferenceType.GrillePatternRemoved:
                    case QADifferenceType.WindowDimensionAnswerRemoved:
                    case QADifferenceType.WindowsetDimensionAnswerRemoved:
                    case QADifferenceType.WindowgroupDimensionAnswerRemoved:
                    case QADifferenceType.MullTypeRemoved:
                    case QADifferenceType.MullOptionRemoved:
                    case QADifferenceType.MullQuestionAnswerRemoved:
                    case QADifferenceType.GrillePatternQuestionAnswerRemoved:
                        qAErrorType = PKTestingQAErrorTypes.AnswerDeleted;
                        break;
                    case QADifferenceType.WindowQuestionAnswerChanged:
                    case QADifferenceType.WrappingQuestionAnswerChanged:
                    case QADifferenceType.GrilleTypeChanged:
                    case QADifferenceType.GrilleTypeQuestionAnswerChanged:
                    case QADifferenceType.GrillePatternChanged:
                    case QADifferenceType.WindowDimensionAnswerChanged:
                    case QADifferenceType.WindowsetDimensionAnswerChanged:
                    case QADifferenceType.WindowgroupDimensionAnswerChanged:
                    case QADifferenceType.MullTypeChanged:
                    case QADifferenceType.MullOptionChanged:
                    case QADifferenceType.MullValueChanged:
                    case QADifferenceType.MullQuestionAnswerChanged:
                    case QADifferenceType.GrillePatternQuestionAnswerChanged:
                        qAErrorType = PKTestingQAErrorTypes.AnswerChanged;
                        break;
                    // The summary types used when many available answers differ map to their own
                    // error kinds.
                    case QADifferenceType.TooManyAvailableAnswersAdded:
                        qAErrorType = PKTestingQAErrorTypes.AvailableAnswerAdded;
                        break;
                    case QADifferenceType.TooManyAvailableAnswersRemoved:
                        qAErrorType = PKTestingQAErrorTypes.AvailableAnswerRemoved;
                        break;
                }

                if (qAErrorType != PKTestingQAErrorTypes.None)
                {
                    var error = new PKTestingQAError(qAErrorType,
                                                        OldAnswerText,
                                                        NewAnswerText,
                                                        OldAnswerID,
                                                        NewAnswerID,
                                                        QuestionDisplayName,
                                                        QuestionID,

                                                        QuestionGroupDisplayName,
                                                        (int)this.QuestionType,
                                                        AffectedWindowsetID);

                    pkErrors.Add(error);
                }

                // A LockedStateChanged difference becomes LockedAdded for unlocked to locked and
                // LockedRemoved for locked to unlocked; equal states add nothing.
                if (DifferenceType == QADifferenceType.LockedStateChanged)
                {
                    qAErrorType = PKTestingQAErrorTypes.None;
                    if (!WasLocked && IsLocked)
                        qAErrorType = PKTestingQAErrorTypes.LockedAdded;
                    else if (WasLocked && !IsLocked)
                        qAErrorType = PKTestingQAErrorTypes.LockedRemoved;

                    if (qAErrorType != PKTestingQAErrorTypes.None)
                    {
                        var error = new PKTestingQAError(qAErrorType,
                                                            OldAnswerText,
                                                            NewAnswerText,
                                                            OldAnswerID,
                                                            NewAnswerID,
                                                            QuestionDisplayName,
                                                            QuestionID,
                                                            QuestionGroupDisplayName,
                                                            (int)this.QuestionType,
                                                            AffectedWindowsetID);

                        pkErrors.Add(error);
                    }
                }
            }

            return pkErrors;
        }

        /// <summary>
        /// Sets the removeTargetFlags based on whether the question etc.. still exist
        /// RemovedAffectedWindow, RemovedQuestion, RemovedAffectedWrapping, RemovedAffectedMull, RemoveAffectedWindowset
        /// </summary>
        private void SetRemoveAffected(QASnapshot snapshot, bool targetStillExists, bool questionStillExists)
        {
            // Called only when the target, the question or both are gone. When the target is gone,
            // RemovedQuestion is cleared first and the difference type decides which affected
            // object to flag instead.
            switch (targetStillExists)
            {
                #region Target does not exist
                case false:
                    RemovedQuestion = false;

                    switch (DifferenceType)
                    {
                        #region special cases

                        // A window-group dimension change raises no flag even though its target is
                        // gone.
                        case QADifferenceType.WindowgroupDimensionAnswerChanged:
                            break;
                        case QADifferenceType.WindowQuestionAnswerChanged:
                        case QADifferenceType.WindowDimensionAnswerChanged:
                            RemovedAffectedWindow = true;
                            break;
                        case QADifferenceType.WindowsetDimensionAnswerChanged:
                            RemoveAffectedWindowset = true;
                            break;
                        case QADifferenceType.WrappingQuestionAnswerChanged:
                            RemovedAffectedWrapping = true;
                            break;
                        // Grille changes are treated as their window having been removed.
                        case QADifferenceType.GrilleTypeChanged:
                        case QADifferenceType.GrilleTypeQuestionAnswerChanged:
                        case QADifferenceType.GrillePatternChanged:
                            RemovedAffectedWindow = true;
                            break;
                        // Mull changes flag the mull as removed.
                        case QADifferenceType.MullTypeChanged:
                        case QADifferenceType.MullOptionChanged:
                        case QADifferenceType.MullValueChanged:
                        case QADifferenceType.MullQuestionAnswerChanged:
                            RemovedAffectedMull = true;
                            break;

                        #endregion special cases
                        // Types without a special case fall back to flagging the question, and
                        // only if it is gone as well.
                        default:
                            if (!questionStillExists)
                                RemovedQuestion = true;
                            break;
                    }
                    break;

                #endregion Target does not exist

                // With the target still present, reaching this method means the question is gone,
                // so RemovedQuestion is set.
                case true:
                    if (!questionStillExists)
                        RemovedQuestion = true;
                    break;
            }

            // Example: target present, question gone, MullTypeChanged; the step above sets
            // RemovedQuestion true and this switch clears it, so no flag stays raised and Filter
            // does not suppress the change as a removal.
            if (targetStillExists)
            {
                switch (DifferenceType)
                {
                    // These change to an X so that the line is not moved to the end of the lim list (triggered changes)
                    case QADifferenceType.GrilleTypeChanged:
                    case QADifferenceType.GrillePatternChanged:
                    case QADifferenceType.MullTypeChanged:
                    case QADifferenceType.MullOptionChanged:
                    case QADifferenceType.MullValueChanged:
                        RemovedQuestion = false;
                        break;
                }
            }
        }
    }
}
