/*
 * Holds one recorded question-and-answer item, tagged with a difference type, and checks it
 * against the live window model. The constructor gives most strings empty text and the object
 * links null, so a fresh instance can be compared and searched at once. FindInList and IsInList
 * locate an item in a list by its PrimaryKey. ValuesDiffer compares answers by text, backend name
 * or answer ID, depending on difference type and question type. DoTargetAndQuestionStillExist
 * picks a target from the Affected links by difference type and runs one of the private
 * FindQuestionIn searches, each of which builds a throwaway snapshot when it finds a match.
 * GetAvailableAnswerDifferenceTypeForSnapshot turns a Changed type into its Added or Removed form.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using System.Xml.Serialization;
using System.Runtime.InteropServices;
using System.Drawing;

namespace WeltaRia
{
    /// <summary>
    /// The Affected links, ReferenceObject and ReferenceType are marked XmlIgnore, so an XML
    /// round-trip keeps AffectedWrappingID and the plain values but leaves the links null from the
    /// constructor; while AffectedWindowgroup is null, every branch of
    /// DoTargetAndQuestionStillExist reports the target as gone.
    /// </summary>
    public class QASnapshot
    {
        /// <summary>
        /// Type of difference that this item represents (added, removed, etc.)
        /// </summary>
        public QADifferenceType DifferenceType { get; set; }

        /// <summary>
        /// Definitive list of properties that can be used as a field key
        /// </summary>
        public QASnapshotUniqueKey PrimaryKey { get; set; }

        /// <summary>
        /// ID of the question
        /// </summary>
        public Guid QuestionID { get; set; }

        /// <summary>
        /// Name of Question Section
        /// </summary>
        public string QuestionSectionName { get; set; }

        /// <summary>
        /// Name of Question Group in System
        /// </summary>
        public string QuestionGroupBackendName { get; set; }

        /// <summary>
        /// Display Name of Question
        /// </summary>
        public string QuestionDisplayName { get; set; }

        /// <summary>
        /// Name of Question in System
        /// </summary>
        public string QuestionBackendName { get; set; }

        /// <summary>
        /// Common Descriptor of Question
        /// </summary>
        public string QuestionCommonDescriptor { get; set; }

        /// <summary>
        /// Name of Answer in System
        /// </summary>
        public string AnswerBackendName { get; set; }

        /// <summary>
        /// Answer Text
        /// </summary>
        public string AnswerText { get; set; }

        /// <summary>
        /// ID of the Answer
        /// </summary>
        public Guid? AnswerID { get; set; }

        /// <summary>
        /// How was the Question Answered
        /// </summary>
        public AnsweredBy AnsweredBy { get; set; }

        /// <summary>
        /// IAffectedWindow
        /// </summary>
        [XmlIgnore]
        public AWindow AffectedWindow { get; set; }

        /// <summary>
        /// Effected Wrapper
        /// </summary>
        public Guid AffectedWrappingID { get; set; }

        /// <summary>
        /// IAffectedGlass
        /// </summary>
        [XmlIgnore]
        public Glass AffectedGlass { get; set; }

        /// <summary>
        /// IAffectedWindowSet
        /// </summary>
        [XmlIgnore]
        public AWindowset AffectedWindowset { get; set; }

        /// <summary>
        /// IAffectedWindowGroup
        /// </summary>
        [XmlIgnore]
        public AWindowGroup AffectedWindowgroup { get; set; }

        /// <summary>
        /// IAffectedMull
        /// </summary>
        [XmlIgnore]
        public Mull AffectedMull { get; set; }

        /// <summary>
        /// Item is locked
        /// </summary>
        public bool IsLocked { get; set; }

        /// <summary>
        /// Item is selected question
        /// </summary>
        public bool IsSelectedQuestion { get; set; }

        /// <summary>
        /// Item is Unanswered
        /// </summary>
        public bool IsUnanswered { get; set; }

        /// <summary>
        /// Get/Set the reference object
        /// </summary>
        [XmlIgnore]
        public object ReferenceObject { get; set; }

        /// <summary>
        /// Get/Set reference type
        /// </summary>
        [XmlIgnore]
        public LimitationTypes ReferenceType { get; set; }

        /// <summary>
        /// Color that indicates the change type on tooltips
        /// </summary>
        public string VisualIndicator { get; set; }

        /// <summary>
        /// Available Answers
        /// </summary>
        public List<QAAnswer> AvailableAnswers { get; set; }

        /// <summary>
        /// Type of Question
        /// </summary>
        public QuestionTypes QuestionType { get; set; }

        /// <summary>
        /// Constructor
        /// </summary>
        public QASnapshot()
        {
            // With None, ValuesDiffer takes its default branch,
            // GetAvailableAnswerDifferenceTypeForSnapshot returns None and
            // DoTargetAndQuestionStillExist reports both target and question as gone.
            DifferenceType = QADifferenceType.None;

            // A fresh key object means PrimaryKey is not null after construction, so FindInList
            // can call IsEqual on it straight away.
            PrimaryKey = new QASnapshotUniqueKey();

            // Empty strings rather than null: a search run with these defaults matches only model
            // items whose names are also empty text, because null and empty text are not equal
            // under ==.
            QuestionSectionName = string.Empty;
            QuestionGroupBackendName = string.Empty;
            QuestionDisplayName = string.Empty;
            QuestionBackendName = string.Empty;
            QuestionCommonDescriptor = string.Empty;
            // AnswerBackendName alone starts as null, so in ValuesDiffer's grille branch a fresh
            // snapshot differs from one whose backend name is empty text, since null != "" is
            // true.
            AnswerBackendName = null;
            AnswerText = string.Empty;
            AnsweredBy = AnsweredBy.BACKEND;
            AffectedWindow = null;
            // Guid.Empty is the unset wrapping ID; the wrapping, grille and mull branches of
            // DoTargetAndQuestionStillExist use this value as the key into mullWindowGroups.
            AffectedWrappingID = Guid.Empty;
            AffectedGlass = null;
            AffectedWindowset = null;
            AffectedWindowgroup = null;
            AffectedMull = null;
            IsLocked = false;
            IsSelectedQuestion = false;
            IsUnanswered = false;
            // ReferenceType is not assigned here and keeps its enum default until a FindQuestionIn
            // search sets it on the snapshot it returns; QuestionType likewise keeps its default.
            ReferenceObject = null;
            VisualIndicator = string.Empty;
            QuestionID = Guid.Empty;
            // Set to Guid.Empty, not null, so HasValue is true by default. ValuesDiffer treats
            // Guid.Empty as unassigned and compares AnswerText instead.
            AnswerID = Guid.Empty;
            // An empty list rather than null, so AvailableAnswers can be added to or looped over
            // without a null check.
            AvailableAnswers = new List<QAAnswer>();
        }

        /// <summary>
        /// Determine if this Item is already in a list
        /// </summary>
        /// <param name="snapshotList">List to search</param>
        public bool IsInList(List<QASnapshot> snapshotList)
        {
            // Runs the same search as FindInList and keeps only whether a match came back.
            if (FindInList(snapshotList) != null)
                return true;

            return false;
        }

        /// <summary>
        /// Find the Item in a list, return null if not found
        /// </summary>
        /// <param name="snapshotList"></param>
        /// <returns></returns>
        public QASnapshot FindInList(List<QASnapshot> snapshotList)
        {
            // Linear scan in list order: with duplicate keys the first match wins, and the list
            // itself must not be null because foreach over null throws.
            foreach (QASnapshot spot in snapshotList)
            {
                // Only the keys are compared, so DifferenceType and the answer fields play no part
                // in finding an item.
                if (this.PrimaryKey.IsEqual(spot.PrimaryKey))
                    return spot;
            }

            // Null means no item has an equal key, which is also the result for an empty list.
            return null;
        }

        /// <summary>
        /// Compares the unique value of two QASnapshots to see if the underlying data is different.
        /// </summary>
        /// <param name="compareItem"></param>
        /// <returns></returns>
        public bool ValuesDiffer(QASnapshot compareItem)
        {
            bool valuesDiffer = false;
            
            // The branch is chosen by this item's DifferenceType and QuestionType only;
            // compareItem's own types are not read. Free-text and free-numeric answers compare
            // AnswerText as strings, so "5" and "5.0" count as different.
            switch (this.DifferenceType)
            {
                // For grille type and grille pattern answer changes, listed answers are compared
                // by AnswerBackendName rather than by ID or display text.
                case QADifferenceType.GrilleTypeQuestionAnswerChanged:
                case QADifferenceType.GrillePatternQuestionAnswerChanged:
                    switch (this.QuestionType)
                    {
                        case QuestionTypes.FreeNumeric:
                        case QuestionTypes.FreeText:
                            valuesDiffer = (this.AnswerText != compareItem.AnswerText);
                            break;
                        default:
                            // Backend names "A" and "B" differ here even when the display texts
                            // match, while two null backend names count as equal.
                            valuesDiffer = (this.AnswerBackendName != compareItem.AnswerBackendName);
                            break;
                    }
                    break;
                default:
                    // Worked case for the listed-answer path: this.AnswerID is some nonzero X,
                    // compareItem.AnswerID is Guid.Empty and both texts are "Red"; the ID test
                    // fails, the text test gives false, and no difference is reported.
                    switch (this.QuestionType)
                    {
                        case QuestionTypes.FreeNumeric:
                        case QuestionTypes.FreeText:
                            valuesDiffer = (this.AnswerText != compareItem.AnswerText);
                            break;
                        default:
                            // The ID is preferred only when both sides have one. If either is
                            // null or Guid.Empty, the comparison falls back to display text.
                            if (this.AnswerID.HasValue && compareItem.AnswerID.HasValue
                                && this.AnswerID.Value != Guid.Empty && compareItem.AnswerID.Value != Guid.Empty)
                                valuesDiffer = (this.AnswerID.Value != compareItem.AnswerID.Value);
                            else
                                valuesDiffer = (this.AnswerText != compareItem.AnswerText);
                            break;
                    }
                    break;
            }

            return valuesDiffer;
        }

        /// <summary>
        /// Find the Question in a window (or its subWindows)
        /// </summary>
        /// <param name="window"></param>
        /// <returns></returns>
        private QASnapshot FindQuestionInWindow(AWindow window)
        {
            // The search goes through the window's question groups, then its dimensions, then its
            // sub-units, and the first hit at any stage ends it; a match needs both BackendName
            // and CommonDescriptor to equal this item's values.
            QASnapshot returnVal = null;

            //Find the question
            foreach (QuestionGroup qg in window.QuestionGroups)
            {
                // Only the first group whose BackendName matches is searched: the break after the
                // inner loop leaves the group loop whether or not a question matched, so a later
                // group with the same name is never examined.
                if (qg.BackendName == this.QuestionGroupBackendName)
                {
                    foreach (Question q in qg.Questions)
                    {
                        if (q.BackendName == this.QuestionBackendName && q.CommonDescriptor == this.QuestionCommonDescriptor)
                        {
                            // The result carries only the live answer text, the lock state and a
                            // link to the matched question; its other fields keep constructor
                            // defaults, and AnswerText stays empty when the question has no
                            // CurrentAnswer.
                            returnVal = new QASnapshot();

                            if (q.CurrentAnswer != null)
                                returnVal.AnswerText = q.CurrentAnswer.StringValue;

                            returnVal.IsLocked = q.Locked;
                            returnVal.ReferenceType = LimitationTypes.Window;
                            returnVal.ReferenceObject = q;

                            break;
                        }
                    }

                    break;
                }
            }

            // Dimensions are checked only when no question matched, so a question takes precedence
            // over a dimension with the same names.
            if (returnVal == null)
            {
                //Find it as a dimension for the window
                foreach (Dimension d in window.Dimensions)
                {
                    if (d.BackendName == this.QuestionBackendName && d.CommonDescriptor == this.QuestionCommonDescriptor)
                    {
                        returnVal = new QASnapshot();

                        if (d.CurrentAnswer != null)
                            returnVal.AnswerText = d.CurrentAnswer.StringValue;

                        // Dimension matches are also tagged Window, so ReferenceType alone does
                        // not separate a question from a dimension; the type of ReferenceObject
                        // does.
                        returnVal.IsLocked = d.Locked;
                        returnVal.ReferenceType = LimitationTypes.Window;
                        returnVal.ReferenceObject = d;

                        break;
                    }
                }
            }

            if (returnVal == null)
            {
                // Sub-units shown separately are skipped; the others are searched depth-first by
                // this same method, and the first one that yields a match stops the loop.
                foreach (AWindow w in window.SubUnits)
                {
                    if (!w.SubUnitShownSeparate)
                    {
                        returnVal = FindQuestionInWindow(w);
                        if (returnVal != null)
                            break;
                    }
                }
            }

            return returnVal;
        }

        /// <summary>
        /// Find the Question in a window set
        /// </summary>
        /// <param name="windowSet"></param>
        /// <returns></returns>
        private QASnapshot FindQuestionInWindowset(AWindowset windowSet)
        {
            // Searches this set's dimensions first, then each sub-set recursively, depth-first;
            // there are no question groups here and no separately shown sub-units to skip.
            QASnapshot returnVal = null;

            //Find the question
            foreach (Dimension d in windowSet.Dimensions)
            {
                if (d.BackendName == this.QuestionBackendName && d.CommonDescriptor == this.QuestionCommonDescriptor)
                {
                    // The result is tagged Windowset and linked to the matched dimension, in the
                    // same way the window search links its match.
                    returnVal = new QASnapshot();

                    if (d.CurrentAnswer != null)
                        returnVal.AnswerText = d.CurrentAnswer.StringValue;

                    returnVal.IsLocked = d.Locked;
                    returnVal.ReferenceType = LimitationTypes.Windowset;
                    returnVal.ReferenceObject = d;

                    break;
                }
            }

            if (returnVal == null)
            {
                foreach (AWindowset w in windowSet.SubUnits)
                {
                    returnVal = FindQuestionInWindowset(w);
                    if (returnVal != null)
                        break;
                }
            }

            return returnVal;
        }

        /// <summary>
        /// Find the Question in a windowgroup
        /// </summary>
        /// <param name="windowGroup"></param>
        /// <returns></returns>
        private QASnapshot FindQuestionInWindowgroup(AWindowGroup windowGroup)
        {
            // Same order as the windowset search (own dimensions, then sub-groups depth-first),
            // but the result sets only AnswerText and IsLocked, leaving ReferenceType and
            // ReferenceObject at their defaults.
            QASnapshot returnVal = null;

            //Find the question
            foreach (Dimension d in windowGroup.Dimensions)
            {
                if (d.BackendName == this.QuestionBackendName && d.CommonDescriptor == this.QuestionCommonDescriptor)
                {
                    returnVal = new QASnapshot();

                    if (d.CurrentAnswer != null)
                        returnVal.AnswerText = d.CurrentAnswer.StringValue;

                    returnVal.IsLocked = d.Locked;
                    break;
                }
            }

            if (returnVal == null)
            {
                foreach (AWindowGroup wg in windowGroup.SubUnits)
                {
                    returnVal = FindQuestionInWindowgroup(wg);
                    if (returnVal != null)
                        break;
                }
            }

            return returnVal;
        }

        /// <summary>
        /// Find the Question in a winow group wrapping
        /// </summary>
        /// <param name="windowGroup"></param>
        /// <returns></returns>
        private QASnapshot FindQuestionInWrapping(AWindowGroup windowGroup)
        {
            // The question groups come from the wrapping stored in mullWindowGroups under
            // AffectedWrappingID, an entry the caller checks for null before calling. A question
            // matches on BackendName alone, without CommonDescriptor, and as in the window search
            // only the first group with a matching name is searched.
            QASnapshot returnVal = null;

            //Find the question
            foreach (QuestionGroup qg in windowGroup.mullWindowGroups[this.AffectedWrappingID].WrappingDLL.QuestionGroups)
            {
                if (qg.BackendName == this.QuestionGroupBackendName)
                {
                    foreach (Question q in qg.Questions)
                    {
                        if (q.BackendName == this.QuestionBackendName)
                        {
                            returnVal = new QASnapshot();

                            if (q.CurrentAnswer != null)
                                returnVal.AnswerText = q.CurrentAnswer.StringValue;

                            returnVal.IsLocked = q.Locked;
                            break;
                        }
                    }

                    break;
                }
            }

            return returnVal;
        }

        /// <summary>
        /// Find the Question in a mull
        /// </summary>
        /// <param name="mull"></param>
        /// <returns></returns>
        private QASnapshot FindQuestionInMull(Mull mull)
        {
            // Mull questions match on BackendName alone and the first hit wins; the result is
            // tagged Mull and linked to the matched question.
            QASnapshot returnVal = null;

            foreach (ExtensibleMullQuestion emq in mull.Questions)
            {
                if (emq.BackendName == this.QuestionBackendName)
                {
                    returnVal = new QASnapshot();

                    if (emq.CurrentAnswer != null)
                        returnVal.AnswerText = emq.CurrentAnswer.StringValue;

                    returnVal.IsLocked = emq.Locked;
                    returnVal.ReferenceType = LimitationTypes.Mull;
                    returnVal.ReferenceObject = emq;

                    break;
                }
            }

            return returnVal;
        }

        /// <summary>
        /// Find Question in a Grille App's or Grille Pattern's questions
        /// </summary>
        /// <param name="questions"></param>
        /// <returns></returns>
        private QASnapshot FindQuestionInGrilleQuestions(QuestionList questions)
        {
            // Serves both grille app and grille pattern questions, with the caller choosing the
            // list; matching is on BackendName alone and the first hit wins.
            QASnapshot returnVal = null;

            foreach (Question q in questions)
            {
                if (q.BackendName == this.QuestionBackendName)
                {
                    returnVal = new QASnapshot();

                    if (q.CurrentAnswer != null)
                        returnVal.AnswerText = q.CurrentAnswer.StringValue;

                    returnVal.IsLocked = q.Locked;
                    returnVal.ReferenceType = LimitationTypes.Grille;
                    returnVal.ReferenceObject = q;

                    break;
                }
            }

            return returnVal;
        }

        /// <summary>
        /// Determine if the target and Question still exist
        /// </summary>
        public void DoTargetAndQuestionStillExist(out bool targetStillExists, out bool questionStillExists)
        {
            // Apart from the window group case, each case looks up the current target in
            // AffectedWindowgroup by the ID of the stored link and then runs the matching
            // FindQuestionIn search on what it finds; only whether a snapshot came back is used.
            AWindow foundWindow = null;
            AWindowset foundWindowset = null;            
            Mull foundMull = null;
            QASnapshot foundQuestion = null;

            // Both outputs start false, so a difference type with no case below, such as None or
            // any Added or Removed type, reports target and question as gone.
            targetStillExists = false;
            questionStillExists = false;

            //Find the target and the question in the target based upon the difference type
            switch (this.DifferenceType)
            {
                //This is NOT in the Grille Window Set ---------------------------------
                case QADifferenceType.WindowgroupDimensionAnswerChanged:
                    // The window group is itself the target, so a non-null link is enough for the
                    // target to count as present.
                    if (AffectedWindowgroup != null)
                    {
                        targetStillExists = true;
                        // This is the only branch that searches the group's own dimensions and its
                        // sub-groups.
                        foundQuestion = FindQuestionInWindowgroup(this.AffectedWindowgroup);
                    }
                    break;

                case QADifferenceType.WindowQuestionAnswerChanged:
                case QADifferenceType.WindowDimensionAnswerChanged:
                    if (AffectedWindowgroup != null)
                    {
                        // The window is fetched from the group by ID, and a null result counts the
                        // target as gone.
                        foundWindow = AffectedWindowgroup.GetWindow(AffectedWindow.ID);
                        if (foundWindow != null)
                        {
                            targetStillExists = true;
                            foundQuestion = FindQuestionInWindow(foundWindow);
                        }
                    }
                    break;

                case QADifferenceType.WindowsetDimensionAnswerChanged:
                    if (AffectedWindowgroup != null)
                    {
                        // WindowSets is indexed by the stored set's ID, and the null check below
                        // treats a missing set as a gone target.
                        foundWindowset = AffectedWindowgroup.WindowSets[AffectedWindowset.ID];
                        if (foundWindowset != null)
                        {
                            targetStillExists = true;
                            foundQuestion = FindQuestionInWindowset(foundWindowset);
                        }
                    }
                    break;

                //This is in the Grille Window Set ---------------------------------
                case QADifferenceType.WrappingQuestionAnswerChanged:
                    // The target counts as present when the group has a non-null mullWindowGroups
                    // entry for AffectedWrappingID; FindQuestionInWrapping reads that same entry.
                    if (AffectedWindowgroup != null && AffectedWindowgroup.mullWindowGroups[this.AffectedWrappingID] != null)
                    {
                        targetStillExists = true;
                        foundQuestion = FindQuestionInWrapping(AffectedWindowgroup);                                
                    }
                    break;

                case QADifferenceType.GrilleTypeChanged:
                case QADifferenceType.GrilleTypeQuestionAnswerChanged:
                case QADifferenceType.GrillePatternChanged:
                case QADifferenceType.GrillePatternQuestionAnswerChanged:
                    // Grille cases need the wrapping entry, the window and the window's grille
                    // app; the target counts as present even when the window has no grille
                    // pattern.
                    if (AffectedWindowgroup != null && AffectedWindowgroup.mullWindowGroups[this.AffectedWrappingID] != null)
                    {
                        foundWindow = AffectedWindowgroup.GetWindow(AffectedWindow.ID);

                        if (foundWindow != null && foundWindow.Grilleapp != null)
                        {
                            // For GrillePatternQuestionAnswerChanged on a window with no grille
                            // pattern, this reports the target as present but the question as
                            // gone.
                            targetStillExists = true;
                            // Grille pattern questions belong to the window's grille pattern.
                            if (this.DifferenceType != QADifferenceType.GrillePatternQuestionAnswerChanged)
                                foundQuestion = FindQuestionInGrilleQuestions(foundWindow.Grilleapp.Questions);
                            else if (foundWindow.Grillepattern != null)
                                foundQuestion = FindQuestionInGrilleQuestions(foundWindow.Grillepattern.Questions);
                        }
                    }
                    break;

                //This is in the mull window set ------------------------------------------------
                case QADifferenceType.MullTypeChanged:
                case QADifferenceType.MullOptionChanged:
                case QADifferenceType.MullValueChanged:
                case QADifferenceType.MullQuestionAnswerChanged:
                    // Cleared before the lookup because FindMullByID hands a windowset back
                    // through its out parameter.
                    foundWindowset = null;
                    if (AffectedWindowgroup != null && AffectedWindowgroup.mullWindowGroups[this.AffectedWrappingID] != null)
                    {
                        // The mull is looked up in the group by the stored mull's MullID; in this
                        // branch the wrapping entry is only tested for presence.
                        foundMull = AffectedWindowgroup.FindMullByID(AffectedMull.MullID, out foundWindowset);

                        if (foundMull != null)
                        {
                            targetStillExists = true;
                            // A mull that is found but no longer holds a question with this
                            // backend name gives a present target and a missing question.
                            foundQuestion = FindQuestionInMull(foundMull);
                        }
                    }
                    break;
            }

            //If we found the question, then chage our return value.
            if (foundQuestion != null)
                questionStillExists = true;
        }

       
        /// <summary>
        /// Get the QADifferenceType for this object if it were added or removed
        /// </summary>
        /// <param name="isAdded"></param>
        /// <returns></returns>
        public QADifferenceType GetAvailableAnswerDifferenceTypeForSnapshot(bool isAdded)
        {
            // Maps each Changed type to its Added or Removed counterpart, chosen by isAdded; any
            // type without a case, including None, MullValueChanged and types that are already
            // Added or Removed, comes back as None.
            QADifferenceType returnVal = QADifferenceType.None;

            switch (DifferenceType)
            {
                case QADifferenceType.GrillePatternChanged:
                    if (isAdded)
                        returnVal = QADifferenceType.GrillePatternAdded;
                    else
                        returnVal = QADifferenceType.GrillePatternRemoved;
                    break;

                // GrilleTypeChanged maps to the GrilleTypeAnswer pair, so with isAdded true the
                // result is GrilleTypeAnswerAdded.
                case QADifferenceType.GrilleTypeChanged:
                    if (isAdded)
                        returnVal = QADifferenceType.GrilleTypeAnswerAdded;
                    else
                        returnVal = QADifferenceType.GrilleTypeAnswerRemoved;
                    break;

                case QADifferenceType.GrilleTypeQuestionAnswerChanged:
                    if (isAdded)
                        returnVal = QADifferenceType.GrilleTypeQuestionAnswerAdded;
                    else
                        returnVal = QADifferenceType.GrilleTypeQuestionAnswerRemoved;
                    break;

                case QADifferenceType.MullOptionChanged:
                    if (isAdded)
                        returnVal = QADifferenceType.MullOptionAdded;
                    else
                        returnVal = QADifferenceType.MullOptionRemoved;
                    break;

                case QADifferenceType.MullQuestionAnswerChanged:
                    if (isAdded)
                        returnVal = QADifferenceType.MullQuestionAnswerAdded;
                    else
                        returnVal = QADifferenceType.MullQuestionAnswerRemoved;
                    break;

                case QADifferenceType.MullTypeChanged:
                    if (isAdded)
                        returnVal = QADifferenceType.MullTypeAdded;
                    else
                        returnVal = QADifferenceType.MullTypeRemoved;
                    break;

                case QADifferenceType.WindowDimensionAnswerChanged:
                    if (isAdded)
                        returnVal = QADifferenceType.WindowDimensionAnswerAdded;
                    else
                        returnVal = QADifferenceType.WindowDimensionAnswerRemoved;
                    break;

                case QADifferenceType.WindowgroupDimensionAnswerChanged:
                    if (isAdded)
                        returnVal = QADifferenceType.WindowgroupDimensionAnswerAdded;
                    else
                        returnVal = QADifferenceType.WindowgroupDimensionAnswerRemoved;
                    break;

                case QADifferenceType.WindowQuestionAnswerChanged:
                    if (isAdded)
                        returnVal = QADifferenceType.WindowQuestionAnswerAdded;
                    else
                        returnVal = QADifferenceType.WindowQuestionAnswerRemoved;
                    break;

                case QADifferenceType.WindowsetDimensionAnswerChanged:
                    if (isAdded)
                        returnVal = QADifferenceType.WindowsetDimensionAnswerAdded;
                    else
                        returnVal = QADifferenceType.WindowsetDimensionAnswerRemoved;
                    break;

                case QADifferenceType.WrappingQuestionAnswerChanged:
                    if (isAdded)
                        returnVal = QADifferenceType.WrappingQuestionAnswerAdded;
                    else
                        returnVal = QADifferenceType.WrappingQuestionAnswerRemoved;
                    break;

                // GrillePatternQuestionAnswerChanged with isAdded false gives
                // GrillePatternQuestionAnswerRemoved.
                case QADifferenceType.GrillePatternQuestionAnswerChanged:
                    if (isAdded)
                        returnVal = QADifferenceType.GrillePatternQuestionAnswerAdded;
                    else
                        returnVal = QADifferenceType.GrillePatternQuestionAnswerRemoved;
                    break;
            }

            // None tells the caller that this snapshot's type has no added or removed form.
            return returnVal;
        }
    }
}
