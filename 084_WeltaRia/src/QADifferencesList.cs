using System;
using System.Collections.Generic;
using System.Linq;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    /// <summary>
    /// The application logic behind creating the two lists Triggered Changes
    /// and the user changed answers is encapsulated in this file.  Observers 
    /// should call Build with before and after lists of QASnapshot, from 
    /// which the major results (TriggeredChanges and UserChanges) will be 
    /// derived.
    /// </summary>
    public class QADifferencesList
    {
        /// <summary>
        /// Differences on the selected question, the one the user answered; every other difference
        /// goes to TriggeredChanges.
        /// </summary>
        public List<QADifferences> UserChanges;
        public List<QADifferences> TriggeredChanges;

        /// <summary>
        /// Constructor.
        /// </summary>
        public QADifferencesList()
        {
            UserChanges = new List<QADifferences>();
            TriggeredChanges = new List<QADifferences>();
        }

        /// <summary>
        /// Builds the list of user changes and list triggered changes given oldAnswers 
        /// values before user change and the new answers after the user change. 
        /// oldQA and newQA should both be the same length, and this list
        /// returned will also be as long as oldQA and newQA.
        /// </summary>
        ///<param name="oldQASnapshots">The list of QASnapshots prior to the change.</param>
        /// <param name="newQASnapshots">The list of QASnapshots after the change.</param>
        /// <param name="isPrediction">True if change we are auditing is a prediction, false if it was actual..</param>  
        public void Build(List<QASnapshot> oldQASnapshots,
                              List<QASnapshot> newQASnapshots,
                              bool isPrediction)
        {
            Build(oldQASnapshots,
                   newQASnapshots,
                   isPrediction,
                   false);
        }

        /// <summary>
        /// Builds the list of user changes and list triggered changes given oldAnswers 
        /// values before user change and the new answers after the user change. 
        /// oldQA and newQA should both be the same length, and this list
        /// returned will also be as long as oldQA and newQA.
        /// </summary>
        ///<param name="oldQASnapshots">The list of QASnapshots prior to the change.</param>
        /// <param name="newQASnapshots">The list of QASnapshots after the change.</param>
        /// <param name="isPrediction">True if change we are auditing is a prediction, false if it was actual..</param>  
        ///<param name="compareAvailableAnswers">
        ///A value to flag if the list of available answers should be compared. 
        ///The list was added for the request to add the ability to compare non-selected available answers as part of the assualt testing and regression testing processes.
        ///Used for regression testing and assualt testing
        ///</param>  
        public void Build(List<QASnapshot> oldQASnapshots,
                              List<QASnapshot> newQASnapshots,
                              bool isPrediction,
                              bool compareAvailableAnswers)
        {
            // Only the first selected question in the new list is used as the user's change; if
            // there is none, messages are built without naming one.
            QASnapshot selectedQuestionSnapshot = null;
            foreach (var qa in newQASnapshots)
            {
                if (qa.IsSelectedQuestion)
                {
                    selectedQuestionSnapshot = qa;
                    break;
                }
            }

            foreach (var oldQASnapshot in oldQASnapshots)
            {
                // A missing match means the question was removed; it is handled in the else
                // branch.
                var newQASnapshot = oldQASnapshot.FindInList(newQASnapshots);
                if (newQASnapshot != null)
                {
                    if (oldQASnapshot.ValuesDiffer(newQASnapshot))
                    {
                        var differences = new QADifferences(oldQASnapshot,
                                                            newQASnapshot,
                                                            selectedQuestionSnapshot,
                                                            isPrediction);

                        if (differences.IsSelectedQuestion)
                            UserChanges.Add(differences);
                        else
                            TriggeredChanges.Add(differences);

                        // QuestionCount is the number of new snapshots with this QuestionID, e.g.
                        // three sashes sharing one question give 3; an empty ID never counts.
                        foreach (QASnapshot snap in newQASnapshots)
                        {
                            if (newQASnapshot.QuestionID == snap.QuestionID &&
                                snap.QuestionID != Guid.Empty)
                                ++differences.QuestionCount;
                        }
                    }

                    // Available-answer and lock comparisons run even when ValuesDiffer is false,
                    // since they cover changes that value comparison does not see.
                    if (compareAvailableAnswers)
                    {
                        //compare available answers
                        CompareSnapshotAvailableAnswers(oldQASnapshot, newQASnapshot, false);
                        // Running the comparison in both directions finds answers that were
                        // removed (old not in new) and answers that were added (new not in old).
                        CompareSnapshotAvailableAnswers(newQASnapshot, oldQASnapshot, true);

                        //check if the lock state has changed
                        if ((oldQASnapshot.IsLocked && !newQASnapshot.IsLocked) ||
                            (!oldQASnapshot.IsLocked && newQASnapshot.IsLocked))
                        {
                            QADifferences differences = new QADifferences(QADifferenceType.LockedStateChanged,
                                                                          null,
                                                                          null,
                                                                          null,
                                                                          null,
                                                                          null,
                                                                          null,
                                                                          newQASnapshot.QuestionDisplayName,
                                                                          newQASnapshot.QuestionBackendName,
                                                                          newQASnapshot.QuestionSectionName,
                                                                          newQASnapshot.QuestionGroupBackendName,
                                                                          oldQASnapshot.IsLocked,
                                                                          newQASnapshot.IsLocked,
                                                                          newQASnapshot.QuestionType,
                                                                          oldQASnapshot.PrimaryKey.QuestionInformationID,
                                                                          newQASnapshot.PrimaryKey.WindowsetID);

                            TriggeredChanges.Add(differences);
                        }

                    }
                }
                else
                {
                    var differences = new QADifferences(oldQASnapshot,
                                                        null,
                                                        selectedQuestionSnapshot,
                                                        isPrediction);

                    if (differences.IsSelectedQuestion)
                        UserChanges.Add(differences);
                    else
                        TriggeredChanges.Add(differences);

                    foreach (QASnapshot snap in oldQASnapshots)
                    {
                        if (oldQASnapshot.QuestionID == snap.QuestionID &&
                            snap.QuestionID != Guid.Empty)
                            ++differences.QuestionCount;
                    }
                }
            }

            // if there are any snapshots of the new list that are not present
            // in the old list, we need to account for added answers
            foreach (var newQASnapshot in newQASnapshots)
            {
                // An added question is counted in neither direction of the loop above, so it is
                // picked up here; its QuestionCount stays 0.
                if (newQASnapshot.FindInList(oldQASnapshots) == null)
                {
                    var differences = new QADifferences(null,
                                                        newQASnapshot,
                                                        selectedQuestionSnapshot,
                                                        isPrediction);

                    if (differences.IsSelectedQuestion)
                        UserChanges.Add(differences);
                    else
                        TriggeredChanges.Add(differences);
                }
            }

            // this filtering not only takes effect in the user changes but also 
            // changes triggered changes' values because triggered changes are based
            // on two snapshot's that both must be in ascendent dependency order
            // before making the QADifferences comparison
            Filter();
        }

        /// <summary>
        /// Compares the given snapshot available answers and if they are not matching than a triggered change was seen 
        /// In addition to updating the triggered changes list... The totals are considered in addition to the individual 
        /// differences list. Once the total difference list equals a given limit a less specific message to the user
        /// should be sent.
        /// </summary>
        private void CompareSnapshotAvailableAnswers(QASnapshot firstSnapshot, QASnapshot secondSnapshot, bool isAdded)
        {
            List<QADifferences> snapshotAvailableAnswersChanges = new List<QADifferences>();

            if (firstSnapshot.AvailableAnswers != null &&
                firstSnapshot.AvailableAnswers.Count > 0)
            {
                //normal TriggeredChanges generated per changed available answer
                foreach (var firstAnswer in firstSnapshot.AvailableAnswers)
                {
                    bool found = false;

                    if (secondSnapshot.AvailableAnswers != null &&
                        secondSnapshot.AvailableAnswers.Count > 0)
                    {
                        foreach (var secondAnswer in secondSnapshot.AvailableAnswers)
                        {
                            // Grille question answers are matched by backend text, and all others
                            // by AnswerID.
                            switch (firstSnapshot.DifferenceType)
                            {
                                case QADifferenceType.GrilleTypeQuestionAnswerChanged:
                                case QADifferenceType.GrillePatternQuestionAnswerChanged:
                                    found = (firstAnswer.BackendAnswerText == secondAnswer.BackendAnswerText);
                                    break;
                                default:
                                    found = (firstAnswer.AnswerID == secondAnswer.AnswerID);
                                    break;
                            }

                            if (found == true)
                                break;
                        }
                    }

                    if (!found)
                    {
                        // Lock states are taken in time order whichever way the comparison runs:
                        // when isAdded is true, firstSnapshot is the new snapshot.
                        bool oldLockState = (isAdded == true) ? secondSnapshot.IsLocked : firstSnapshot.IsLocked;
                        bool newLockState = (isAdded == true) ? firstSnapshot.IsLocked : secondSnapshot.IsLocked;
                        Guid? oldId = null, newId = null;
                        string oldDisplayValue = null, newDisplayValue = null, oldBackendValue = null, newBackendValue = null;

                        if (isAdded == true)
                        {
                            newId = firstAnswer.AnswerID;
                            newDisplayValue = firstAnswer.AnswerText;
                            newBackendValue = firstAnswer.BackendAnswerText;
                        }
                        else
                        {
                            oldId = firstAnswer.AnswerID;
                            oldDisplayValue = firstAnswer.AnswerText;
                            oldBackendValue = firstAnswer.BackendAnswerText;
                        }
                        QADifferences changes = new QADifferences(firstSnapshot.GetAvailableAnswerDifferenceTypeForSnapshot(isAdded),
                                                                  oldDisplayValue,
                                                                  newDisplayValue,
                                                                  oldBackendValue,
                                                                  newBackendValue,
                                                                  oldId,
                                                                  newId,
                                                                  firstSnapshot.QuestionDisplayName,
                                                                  firstSnapshot.QuestionBackendName,
                                                                  firstSnapshot.QuestionSectionName,
                                                                  firstSnapshot.QuestionGroupBackendName,
                                                                  oldLockState,
                                                                  newLockState,
                                                                  firstSnapshot.QuestionType,
                                                                  firstSnapshot.PrimaryKey.QuestionInformationID,
                                                                  firstSnapshot.PrimaryKey.WindowsetID);

                        snapshotAvailableAnswersChanges.Add(changes);
                    }
                }

                //if more than 10 available answers differ, report a single summary change instead
                if (snapshotAvailableAnswersChanges.Count > 10)
                {
                    QADifferenceType diffType = QADifferenceType.TooManyAvailableAnswersRemoved;
                    if (isAdded == true)
                        diffType = QADifferenceType.TooManyAvailableAnswersAdded;

                    bool oldLockState = (isAdded == true) ? secondSnapshot.IsLocked : firstSnapshot.IsLocked;
                    bool newLockState = (isAdded == true) ? firstSnapshot.IsLocked : secondSnapshot.IsLocked;
                    QADifferences changes = new QADifferences(diffType,
                                                              null,
                                                              null,
                                                              null,
                                                              null,
                                                              null,
                                                              null,
                                                              firstSnapshot.QuestionDisplayName,
                                                              firstSnapshot.QuestionBackendName,
                                                              firstSnapshot.QuestionSectionName,
                                                              firstSnapshot.QuestionGroupBackendName,
                                                              oldLockState,
                                                              newLockState,
                                                              firstSnapshot.QuestionType,
                                                              firstSnapshot.PrimaryKey.QuestionInformationID,
                                                              firstSnapshot.PrimaryKey.WindowsetID);

                    TriggeredChanges.Add(changes);
                }
                else
                {
                    TriggeredChanges.AddRange(snapshotAvailableAnswersChanges);
                }
            }
        }

        /// <summary>
        /// Filters down the list by suppressing cases where a second message
        /// on a consistent user triggered change is stated.
        /// The cases are:
        /// 1)  Specified in the QASnapshot documentation as the list that is output
        ///     from Query
        /// 2)  If the consistent triggered change changes the value back to what
        ///     it was, or to a new value.  An observer is still notified
        ///     that the value has changed, but the observer does not recieve
        ///     a list of limitations.
        /// </summary>
        private void Filter()
        {
            // if a dimension is user changed, suppress triggered dimension changes
            if (UserChanges != null &&
                UserChanges.Count > 0)
            {
                // Only the first user change decides whether triggered dimension changes are
                // suppressed.
                switch (UserChanges[0].DifferenceType)
                {
                    case QADifferenceType.WindowDimensionAnswerChanged:
                    case QADifferenceType.WindowsetDimensionAnswerChanged:
                    case QADifferenceType.WindowgroupDimensionAnswerChanged:
                        foreach (var triggeredChange in TriggeredChanges)
                        {
                            if (triggeredChange.DifferenceType == QADifferenceType.WindowgroupDimensionAnswerChanged ||
                                triggeredChange.DifferenceType == QADifferenceType.WindowsetDimensionAnswerChanged ||
                                triggeredChange.DifferenceType == QADifferenceType.WindowDimensionAnswerChanged)
                                triggeredChange.SuppressMessage = true;
                        }
                        break;
                    default:
                        break;
                }
            }

            // if grille is user changed, suppress associated grille triggered changes
            foreach (var userChange in UserChanges)
            {
                switch (userChange.DifferenceType)
                {
                    case QADifferenceType.GrilleTypeChanged:
                        foreach (var triggeredChange in TriggeredChanges)
                        {
                            switch (triggeredChange.DifferenceType)
                            {
                                case QADifferenceType.GrilleTypeQuestionAnswerChanged:
                                case QADifferenceType.GrillePatternChanged:
                                    triggeredChange.SuppressMessage = true;
                                    break;
                                default:
                                    break;
                            }
                        }
                        break;
                    default:
                        break;
                }
            }

            foreach (var triggeredChange in TriggeredChanges)
            {
                // suppress consistent predicted changes
                if (triggeredChange.WasUnanswered)
                    triggeredChange.SuppressMessage = true;

                // suppress consistent lock states
                if (triggeredChange.WasLocked && triggeredChange.IsLocked &&
                    triggeredChange.WasVisible && triggeredChange.IsVisible)
                    triggeredChange.SuppressMessage = true;

                // Changes caused by a removed target or question are suppressed, because the
                // removal explains them.
                if (triggeredChange.RemovedQuestion ||
                    triggeredChange.RemoveAffectedWindowset ||
                    triggeredChange.RemovedAffectedMull ||
                    triggeredChange.RemovedAffectedWindow ||
                    triggeredChange.RemovedAffectedWrapping)
                {
                    triggeredChange.SuppressMessage = true;
                }

                // suppress differences without a type
                if (triggeredChange.DifferenceType == QADifferenceType.None)
                {
                    triggeredChange.SuppressMessage = true;
                }
            }
        }

        /// <summary>
        /// Turns foo and foo (N qs) into foo (N qs) and
        /// foo (fail) and foo (success)
        /// into foo (fail, success)
        /// </summary>
        public void SupressDuplicateMessages()
        {
            var seenMessageStrings = new List<string>();
            var limitationsToVisualIndicatorsDic = new Dictionary<string, List<string>>();

            // turn foo and foo into foo
            foreach (
                QADifferences qaDifferences in
                    TriggeredChanges.Where(
                        qaDifferences =>
                        !string.IsNullOrEmpty(qaDifferences.VisualIndicator) &&
                            !string.IsNullOrEmpty(qaDifferences.Limitation.Message)))
            {
                if (!seenMessageStrings.Contains(qaDifferences.Limitation.Message))
                {
                    seenMessageStrings.Add(qaDifferences.Limitation.Message);
                    if (!string.IsNullOrEmpty(qaDifferences.VisualIndicator))
                    {
                        var vizIndList = new List<string> { qaDifferences.VisualIndicator };
                        limitationsToVisualIndicatorsDic.Add(qaDifferences.Limitation.Message, vizIndList);
                    }
                }
                else
                {
                    qaDifferences.SuppressMessage = true;
                    // This check always passes because the filter above already requires a visual
                    // indicator; the first message's list always exists because it was added the
                    // first time.
                    if (!string.IsNullOrEmpty(qaDifferences.VisualIndicator))
                        limitationsToVisualIndicatorsDic[qaDifferences.Limitation.Message].Add
                            (qaDifferences.VisualIndicator);
                }
            }

            // turn foo (1 q) and foo (13 qs) into foo (1, 13)
            foreach (
                QADifferences qaDifferences in TriggeredChanges)
            {
                if (!string.IsNullOrEmpty(qaDifferences.Limitation.Message) &&
                    qaDifferences.SuppressMessage == false &&
                    limitationsToVisualIndicatorsDic.ContainsKey(qaDifferences.Limitation.Message))
                {
                    var visualIndicatorList = limitationsToVisualIndicatorsDic[qaDifferences.Limitation.Message];
                    // only one window, but applies to more than one door/lite/what-have-you
                    if (visualIndicatorList.Count == 1 && qaDifferences.QuestionCount > 1)
                    {
                        qaDifferences.Limitation.Message =
                            System.String.Format(InterfaceResources.Strings.LimitationForSingleUnit,
                                                 qaDifferences.Limitation.Message,
                                                 qaDifferences.VisualIndicator);
                    }
                    else if (visualIndicatorList.Count > 1)
                    {
                        // Indicators are joined with UnitDelimiter, e.g. "A", "B" and "C" become
                        // "A" + delimiter + "B" + delimiter + "C", in the order they were first
                        // seen.
                        int index = 1;
                        var appendedVisIndicators = new System.Text.StringBuilder();
                        foreach (string visualIndicator in visualIndicatorList)
                        {
                            if (index > 1)
                                appendedVisIndicators.Append(InterfaceResources.Strings.UnitDelimiter);
                            appendedVisIndicators.Append(visualIndicator);
                            ++index;
                        }
                        qaDifferences.Limitation.Message =
                            System.String.Format(InterfaceResources.Strings.LimitationForMultipleUnits,
                                                 qaDifferences.Limitation.Message,
                                                 appendedVisIndicators);
                    }
                }
            }
        }

        /// <summary>
        /// Builds an array of PKErrors from the QADifferences completely for the 
        /// QAErrorApp
        /// </summary>
        public HashSet<PKTestingQAError> ConvertToPKTestQAErrors()
        {
            // Suppressed differences are converted as well; SuppressMessage only affects messages,
            // not the errors for testing.
            HashSet<PKTestingQAError> pkErrors = new HashSet<PKTestingQAError>();

            if (UserChanges != null &&
                UserChanges.Count > 0)
            {
                foreach (var userChange in UserChanges)
                {
                    foreach (var pkError in userChange.ConvertToPKTestingQAErrors())
                    {
                        pkErrors.Add(pkError);
                    }
                }
            }
            if (TriggeredChanges != null &&
                TriggeredChanges.Count > 0)
            {
                foreach (var triggeredChange in TriggeredChanges)
                {
                    foreach (var pkError in triggeredChange.ConvertToPKTestingQAErrors())
                    {
                        pkErrors.Add(pkError);
                    }
                }
            }
            return pkErrors;
        }
    }
}
