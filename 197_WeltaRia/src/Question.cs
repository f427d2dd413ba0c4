/*
 * Holds one question's configuration and its current answer, which is stored as a float, a string
 * or a selected Answer depending on QuestionType, together with the source that set it.
 * ResetAnswer applies answers in order of precedence: the stored preference (resolved by
 * GetPreferredAnswerValue), then the default (TrySetDefaultAnswer), and otherwise it clears the
 * answer. Changes to the current value go through setters or ClearAnswer, which take a Clone
 * snapshot first and then raise QuestionChange with that snapshot and the live object, so Clone
 * also serves as the "before" image for listeners. FilterType overrides what Visible and
 * CommonLogicValue report, and SyncQuestions copies this question's answer onto other question
 * objects.
 */
using System;
using System.Text;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    public class Question : ICloneable, ProductGroupInterface, IInfoLinkEntity, ICommonQAndA2, ICommonQAndA
    {
        /// <summary>
        /// Each new question starts with this tolerance, and Clone copies whatever value is
        /// current.
        /// </summary>
        public const float COMPARE_VALUE_TOLERANCE_DEFAULT = 0.0001f;
        private float m_fCompareValueTolerance = COMPARE_VALUE_TOLERANCE_DEFAULT;

        private bool visible;
        /// <summary>
        /// Captures the visibility the question was built with. The Visible setter never touches
        /// it; only DefaultVisible writes it after construction.
        /// </summary>
        private bool m_DefaultVisible;
        private string displayName;
        private QuestionTypes questionType;
        private WindowAndStandardList alIDs;
        private bool uomConversion;
        private AnsweredBy answeredBy;
        private bool causesRedraw;
        private bool callQuestionChangeLogic;
        private AnswerList answers;
        /// <summary>
        /// The current answer lives in whichever of the next four fields fits QuestionType. Free
        /// text uses the string and free numeric uses the float. Multi-choice questions keep the
        /// selected Answer, and the CurrentAnswer setter mirrors its float or string value and its
        /// report value into these fields.
        /// </summary>
        private string m_sCurrentStringValue;
        private string m_sCurrentCustomReportValue;
        /// <summary>
        /// -1 marks a free-numeric question as unanswered. IsNotAnswered compares against exactly
        /// -1, and both the constructor and ClearAnswer reset the field to it.
        /// </summary>
        private float m_fCurrentFloatValue;
        private Answer m_CurrentAnswer;
        private bool locked;
        private Guid questionid;
        private int leadtime;
        private LayoutQuestionTypes layoutquestiontype;
        private string backendname;
        private CommonLogicValues commonlogicvalue;
        private bool bDeleteGlass;
        private bool bHasHelp;
        private string sDefaultAnswer;
        private bool bSerialized;
        private bool m_bRequireAllUnitsInWindowSetSelected;
        private bool bDefinesStandard;
        private CommonLock commonLocked;
        private int iQuestionOrder;
        private Guid gGroupID;
        private bool bExcludeFromHash;
        private StopTypeEnum m_eStopType;
        private StopTypeEnum m_eUnansweredStopType;
        private FilteringTypes m_eFilterType;
        private bool m_PreserveOnTransform;
        private clsProductGroup m_oActiveProductGroup;
        /// <summary>
        /// Preferred answer name and value strings, resolved against this question's answers by
        /// GetPreferredAnswerValue; a new question starts with an empty name and a null value.
        /// </summary>
        private string m_sPreferredAnswer;
        private string m_sPreferredAnswerValue;
        private string m_sCommonDescriptor;
        private bool m_bCheckConsistency;
        private bool m_bInconCheckLocked;

        // Question Constructors
        public Question()
            : this("Unassigned", QuestionTypes.FreeText, true, false, false)
        { }

        public Question(string displayname)
            : this(displayname, QuestionTypes.FreeText, true, false, false)
        { }

        public Question(string displayname, QuestionTypes questiontype)
            : this(displayname, questiontype, true, false, false)
        { }

        /// <summary>
        /// All other constructors funnel here, and Clone calls it before overwriting the rest of
        /// the state, so every answer-related field starts in its unanswered form.
        /// </summary>
        public Question(string displayname, QuestionTypes questiontype,
                    bool bvisible, bool causesredraw, bool callquestionchangelogic)
        {
            answers = new AnswerList();
            visible = bvisible;
            m_DefaultVisible = visible;

            // A null name is replaced, so DisplayName is never null straight after construction.
            if (displayname == null) displayName = "Unassigned";
            else displayName = displayname;

            questionType = questiontype;
            answeredBy = AnsweredBy.UnAnswered;
            causesRedraw = causesredraw;
            callQuestionChangeLogic = callquestionchangelogic;

            m_CurrentAnswer = null;
            // The string is set to null here and to an empty string further down, so a new
            // question ends up with an empty string, which IsNotAnswered still counts as
            // unanswered for free text.
            m_sCurrentStringValue = null;
            m_sCurrentCustomReportValue = null;
            m_fCurrentFloatValue = -1.0f;

            locked = false;
            layoutquestiontype = LayoutQuestionTypes.Other;

            commonlogicvalue = CommonLogicValues.Normal;
            commonLocked = CommonLock.Unlocked;

            bShowInDEC = true;
            bDeleteGlass = false;

            bHasHelp = false;


            // Both sync flags default on, so a new question takes part in stacking and series
            // syncing unless it is switched off.
            bSyncWhenStacking = true;
            bSyncOnSeriesChange = true;
            bExcludeFromHash = false;

            sDefaultAnswer = "";

            bSerialized = true;
            IncludeInAttributeDisplay = false;

            m_sPreferredAnswer = "";
            m_sPreferredAnswerValue = null;
            m_sCurrentStringValue = "";

            iQuestionOrder = 0;

            m_eStopType = StopTypeEnum.None;
            m_eUnansweredStopType = StopTypeEnum.None;

            m_eFilterType = FilteringTypes.NotFiltered;
            m_PreserveOnTransform = false;

            // backendname has not been assigned yet, so the descriptor starts out null; the
            // BackendName setter later keeps both in step.
            m_sCommonDescriptor = backendname;

            m_bRequireAllUnitsInWindowSetSelected = false;

            m_bCheckConsistency = false;
            m_bInconCheckLocked = false;
        }

        /// <summary>
        /// Provides access to the backend name which serves as the 'unique' identifier
        /// of the question
        /// </summary>
        /// <returns>String value of BackendName</returns>
        public override string ToString()
        {
            // Can return null when BackendName was never assigned.
            return backendname;
        }

        // Boolean variables / properties
        public bool IncludeInAttributeDisplay
        {
            set { m_bIncludeInAttributeDisplay = value; }
            get { return m_bIncludeInAttributeDisplay; }
        }
        bool m_bIncludeInAttributeDisplay = false;

        public bool RequireAllUnitsInWindowSetSelected
        {
            get { return m_bRequireAllUnitsInWindowSetSelected; }
            set { m_bRequireAllUnitsInWindowSetSelected = value;}
        }
        /// <summary>
        /// Serialized field indicates if this item should normally be serialized   
        /// </summary>
        public bool Serialized
        {
            set { bSerialized = value; }
            get { return bSerialized; }
        }
        public WindowAndStandardList IDs
        {
            // The list is created on first read, so the getter never hands out null; assigning
            // null simply re-arms the lazy creation.
            get { return alIDs == null ? alIDs = new WindowAndStandardList() : alIDs; }
            set { alIDs = value; }
        }

        public clsProductGroup ActiveProductGroup
        {
            get { return m_oActiveProductGroup; }
            set { m_oActiveProductGroup = value; }
        }

        /// <summary>
        /// Method used to apply the default answer to the question. This method should not be
        /// called if the question is answered and does not have control over the answered by state.
        /// That is the responsibility of the caller.
        /// </summary>
        public void SetDefaultAnswer()
        {
            // Discards the success flag. Callers that need to know whether a default was applied
            // call TrySetDefaultAnswer instead.
            TrySetDefaultAnswer();
        }

        /// <summary>
        /// Method used to apply the default answer to the question. This method should not be
        /// called if the question is answered and does not have control over the answered by state.
        /// That is the responsibility of the caller.
        /// </summary>
        public void SetDefaultAnswer(bool applyUnansweredInsteadOfDefaultAnswer)
        {
            TrySetDefaultAnswer(applyUnansweredInsteadOfDefaultAnswer);
        }

        /// <summary>
        /// Method used to apply the default answer to the question. 
        /// This method should not be called if the question is answered and does not have 
        /// control over the answered by state.
        /// That is the responsibility of the caller.
        /// </summary>
        /// <returns>True if default answer was successfully applied, false otherwise</returns>
        public bool TrySetDefaultAnswer()
        {
            return TrySetDefaultAnswer(false);
        }

        /// <summary>
        /// Method used to apply the default answer to the question. 
        /// This method should not be called if the question is answered and does not have 
        /// control over the answered by state.
        /// That is the responsibility of the caller.
        /// </summary>
        /// <returns>True if default answer was successfully applied, false otherwise</returns>
        public bool TrySetDefaultAnswer(bool applyUnansweredInsteadOfDefaultAnswer)
        {
            // When asked to apply "unanswered", a multi-choice question selects the first visible
            // blank answer and stops there. Other types, or a list with no visible blank answer,
            // fall through to the normal default handling below.
            if (applyUnansweredInsteadOfDefaultAnswer)
            {
                if (QuestionType == QuestionTypes.MultiChoiceNumeric ||
                    QuestionType == QuestionTypes.MultiChoiceText)
                {
                    foreach (Answer answer in Answers)
                    {
                        if (answer.Visible && answer.IsBlankAnswer())
                        {
                            SetCurrentAnswerAndAnsweredBy(answer, AnsweredBy.UnAnswered);
                            return true;
                        }
                    }

                }
            }

            // Placeholder before parsing; TryParse overwrites it, and the value is read only after
            // a successful parse.
            float valueAsFloat = Int32.MinValue;
            bool isDefaultAnswerPartOfAnswers = false;
            // A null or empty default means nothing can be applied, so the method ends with false.
            if (DefaultAnswer != null && DefaultAnswer.Length > 0)
            {
                switch (QuestionType)
                {
                    // Parsed with the invariant culture, so a default stored as "2.5" is read the
                    // same way under any user locale; text that fails to parse ends in false.
                    case QuestionTypes.FreeNumeric:
                        if (float.TryParse(DefaultAnswer, System.Globalization.NumberStyles.Float,
                                 System.Globalization.CultureInfo.InvariantCulture, out valueAsFloat))
                        {
                            // The helper writes only when the value differs, but success is
                            // reported either way, including when the default was already the
                            // current value.
                            SetCurrentFloatValueAndAnsweredBy(valueAsFloat, AnsweredBy.Initialization);
                            return true;
                        }
                        break;

                    case QuestionTypes.FreeText:
                        // Free text takes the default verbatim and always reports success.
                        SetCurrentStringValueAndAnsweredBy(DefaultAnswer, AnsweredBy.Initialization);
                        return true;

                    // Tries a numeric match first, using the five-decimal comparison against each
                    // answer's FloatValue; for example, default "3" selects the answer whose
                    // FloatValue is 3. If parsing fails or no value matches, it falls back to
                    // matching the default text against BackendName.
                    case QuestionTypes.MultiChoiceNumeric:
                        if (float.TryParse(DefaultAnswer, System.Globalization.NumberStyles.Float,
                                                        System.Globalization.CultureInfo.InvariantCulture, out valueAsFloat))
                        {

                            foreach (Answer answer in Answers)
                            {
                                if (GeneralMath.EqualWithinFiveDecimals(answer.FloatValue, valueAsFloat))
                                {
                                    SetCurrentAnswerAndAnsweredBy(answer, AnsweredBy.Initialization);
                                    return true;
                                }
                            }
                        }

                        foreach (Answer answer in Answers)
                        {
                            if (answer.BackendName == DefaultAnswer)
                            {
                                SetCurrentAnswerAndAnsweredBy(answer, AnsweredBy.Initialization);
                                return true;
                            }
                        }
                        break;

                    // Matches on StringValue first and then on BackendName, so a default stored in
                    // either form is found; the first match in list order wins.
                    case QuestionTypes.MultiChoiceText:
                        foreach (Answer answer in Answers)
                        {
                            if (answer.StringValue == DefaultAnswer)
                            {
                                SetCurrentAnswerAndAnsweredBy(answer, AnsweredBy.Initialization);
                                return true;
                            }
                        }

                        if (!isDefaultAnswerPartOfAnswers)
                        {
                            foreach (Answer answer in Answers)
                            {
                                if (answer.BackendName == DefaultAnswer)
                                {
                                    SetCurrentAnswerAndAnsweredBy(answer, AnsweredBy.Initialization);
                                    return true;
                                }
                            }
                        }
                        break;
                }
            }
            // Reached when the default is empty, cannot be parsed, matches no answer, or the
            // question type is not one of the four handled above.
            return false;
        }

        public void ResetAnswer()
        {
            ResetAnswer(false);
        }

        /// <summary>
        /// The flag reaches only the default step; preferences are applied the same way either way,
        /// and the answer is cleared only after both other steps fail.
        /// </summary>
        public void ResetAnswer(bool applyUnansweredInsteadOfDefaultAnswer)
        {
            // Try to apply preferences first. If Preferences can not be applied (or if there
            // is no default answer either) then the answer is cleared.
            if (!SetPreferredAnswer() && !TrySetDefaultAnswer(applyUnansweredInsteadOfDefaultAnswer))
            {
                ClearAnswer();
            }
        }

        public void ClearAnswer()
        {
            // The snapshot is taken only when there is a subscriber, because Clone copies the
            // whole question including its answers.
            Question orig = QuestionChange == null ? null : (Question)Clone();

            // Fields are written directly rather than through the setters, so listeners get one
            // change event for the whole reset instead of one per field. The event fires even when
            // the question was already empty.
            answeredBy = AnsweredBy.UnAnswered;
            m_CurrentAnswer = null;
            m_fCurrentFloatValue = -1.0f;
            m_sCurrentStringValue = null;
            m_sCurrentCustomReportValue = null;

            raiseChangeEvent(orig);
        }

        /// <summary>
        /// Marked obsolete with the error flag, so any call site fails to compile; the body exists
        /// only to satisfy the signature.
        /// </summary>
        [Obsolete("This has been replaced with binary serialization", true)]
        public string GetVSAScript(string ObjectName, bool ObjectAlreadyDeclared,
                                    string CollectionName, bool AddToCollection, ref int Counter,
                                    Translator oTranslator, TranslationTables eQuestionsTable,
                                    TranslationTables eAnswersTable, StringBuilder subFunctions)
        {
               return string.Empty;
        }

        public override int GetHashCode()
        {
            // The hash depends only on BackendName, so questions that share a backend name hash
            // alike, and renaming a question changes its hash.
            return BackendName.GetHashCode();
        }

        // Boolean variables
        public bool SyncWhenStacking
        {
            get { return bSyncWhenStacking; }
            set { bSyncWhenStacking = value; }
        }
        bool bSyncWhenStacking;

        public bool SyncOnSeriesChange
        {
            get { return bSyncOnSeriesChange; }
            set { bSyncOnSeriesChange = value; }
        }
        bool bSyncOnSeriesChange;

        /// <summary>
        /// Copies this question's answer and AnsweredBy onto each target. What gets copied is
        /// chosen by this question's type, not the target's. Returns -1 when nothing was copied,
        /// otherwise the number of copies made: three free-text targets give 3, a null or empty
        /// list gives -1, and a multi-choice target with no answer of the same backend name adds
        /// nothing.
        /// </summary>
        public int SyncQuestions(params Question[] questionlist)
        {
            int i = -1;
            if (questionlist != null)
            {
                for (int iLoopy = 0; iLoopy < questionlist.Length; iLoopy++)
                {
                    // Assigned first. For a multi-choice target, the CurrentAnswer setter then
                    // replaces it with the chosen answer's own report value whenever the selection
                    // changes.
                    questionlist[iLoopy].CurrentCustomReportValue = m_sCurrentCustomReportValue;
                    switch (QuestionType)
                    {
                        case QuestionTypes.FreeNumeric:
                            questionlist[iLoopy].CurrentFloatValue = CurrentFloatValue;
                            if (i < 0)
                                i = 1;
                            else
                                i++;
                            break;
                        case QuestionTypes.FreeText:
                            questionlist[iLoopy].CurrentStringValue = CurrentStringValue;
                            if (i < 0)
                                i = 1;
                            else
                                i++;
                            break;
                        case QuestionTypes.MultiChoiceNumeric:
                        case QuestionTypes.MultiChoiceText:
                            // Answers are matched by backend name rather than by reference because
                            // each question owns its own Answer objects. Every match is counted,
                            // so duplicate names in a target raise the count, and the last match
                            // stays current.
                            foreach (Answer THEAnswer in questionlist[iLoopy].Answers)
                            {
                                if (m_CurrentAnswer != null && THEAnswer.BackendName == m_CurrentAnswer.BackendName)
                                {
                                    questionlist[iLoopy].CurrentAnswer = THEAnswer;
                                    if (i < 0)
                                        i = 1;
                                    else
                                        i++;
                                }
                            }
                            break;
                    }
                    // AnsweredBy is copied to every target, including a multi-choice one where no
                    // answer matched.
                    questionlist[iLoopy].AnsweredBy = this.AnsweredBy;
                }
            }
            return i;
        }

        public void ShowAllAnswers()
        {
            // A null answer list is tolerated here and the call does nothing.
            if (answers != null)
                answers.ShowAllAnswers();
        }

        public void HideAllAnswers()
        {
            if (answers != null)
                answers.HideAllAnswers();
        }

        public int VisibleAnswerCount()
        {
            return answers.VisibleAnswerCount();
        }

        public AnswerList GetVisibleAnswers()
        {
            return answers.GetVisibleAnswers();
        }


        public bool ShowInDEC
        {
            get { return bShowInDEC; }
            set { bShowInDEC = value; }
        }
        bool bShowInDEC;

        /// <summary>
        /// Raised by the value setters and by ClearAnswer, with a pre-change Clone as the first
        /// argument and this instance as the second.
        /// </summary>
        public event QuestionChangedHandler QuestionChange;

        /// <summary>
        /// Builds a standalone copy. The constructor gets the raw visible flag rather than the
        /// filter-adjusted Visible, answers are cloned one by one, and the current answer is
        /// re-pointed into the copy's own list by ID. Event subscribers are not copied, so changing
        /// the clone notifies no one.
        /// </summary>
        public object Clone()
        {
            Question newQuestion = new Question(displayName, questionType, visible,
                                                causesRedraw, callQuestionChangeLogic);
            newQuestion.uomConversion = uomConversion;
            newQuestion.locked = locked;
            newQuestion.DefaultVisible = m_DefaultVisible;

            // A null string here leaves the clone with the empty string its constructor set, so a
            // cleared question clones with "" rather than null.
            if (CurrentStringValue != null)
                newQuestion.m_sCurrentStringValue = m_sCurrentStringValue;

            if (CurrentCustomReportValue != null)
                newQuestion.m_sCurrentCustomReportValue = m_sCurrentCustomReportValue;

            newQuestion.m_fCurrentFloatValue = m_fCurrentFloatValue;
            newQuestion.GroupID = GroupID;
            newQuestion.answeredBy = answeredBy;
            newQuestion.layoutquestiontype = layoutquestiontype;

            if (backendname != null)
                newQuestion.backendname = backendname;

            // Copies the raw stored value rather than the filter-adjusted getter; the clone
            // reports NeverDisplay only because its FilterType is copied as well.
            newQuestion.CommonLogicValue = commonlogicvalue;
            newQuestion.questionid = questionid;
            newQuestion.leadtime = leadtime;
            newQuestion.m_sPreferredAnswer = m_sPreferredAnswer;
            newQuestion.m_sPreferredAnswerValue = m_sPreferredAnswerValue;
            // The clone gets its own list built from the original's instead of sharing the
            // reference.
            if (alIDs != null)
                newQuestion.alIDs = new WindowAndStandardList(alIDs);
            newQuestion.bSerialized = bSerialized;
            newQuestion.CommonLocked = commonLocked;
            newQuestion.ShowInDEC = ShowInDEC;

            newQuestion.DeletesGlass = DeletesGlass;
            newQuestion.HasHelp = HasHelp;
            newQuestion.SyncWhenStacking = bSyncWhenStacking;
            newQuestion.DefinesStandard = bDefinesStandard;
            newQuestion.SyncOnSeriesChange = bSyncOnSeriesChange;

            newQuestion.QuestionOrder = iQuestionOrder;
            newQuestion.ExcludeFromHash = bExcludeFromHash;
            newQuestion.RequireAllUnitsInWindowSetSelected = RequireAllUnitsInWindowSetSelected;
            newQuestion.FilterType = FilterType;

            newQuestion.StopType = m_eStopType;
            newQuestion.UnansweredStopType = m_eUnansweredStopType;
            newQuestion.IncludeInAttributeDisplay = m_bIncludeInAttributeDisplay;
            newQuestion.PreserveOnTransform = m_PreserveOnTransform;

            // Assigned as is, without calling Clone on it.
            newQuestion.ActiveProductGroup = ActiveProductGroup;
            newQuestion.m_sCommonDescriptor = m_sCommonDescriptor;

            newQuestion.CompareValueTolerance = CompareValueTolerance;

            #region Info Link
            newQuestion.InfoLinkURL = InfoLinkURL;
            newQuestion.InfoLinkIconURL = InfoLinkIconURL;
            newQuestion.MarketingText = MarketingText;
            #endregion

            if (sDefaultAnswer != null)
                newQuestion.DefaultAnswer = sDefaultAnswer;

            foreach (Answer answer in answers)
            {
                newQuestion.answers.Add((Answer)answer.Clone());
            }
            // Looks the ID up among the freshly cloned answers. If none has that ID the clone has
            // no current answer, and if several do the last one wins.
            if (m_CurrentAnswer != null)
            {
                foreach (Answer answer in newQuestion.Answers)
                {
                    if (answer.ID == m_CurrentAnswer.ID)
                    {
                        newQuestion.m_CurrentAnswer = answer;
                    }
                }
            }

            #region Inconsistency Checking
            newQuestion.CheckConsistency = CheckConsistency;
            newQuestion.InconsistencyCheckLocked = InconsistencyCheckLocked;
            #endregion

            #region Obscure Answer
            newQuestion.ObscureAnswer = ObscureAnswer;
            newQuestion.ObscureAnswerCharacter = ObscureAnswerCharacter;
            #endregion
            
            newQuestion.AllowDrawingPreview = AllowDrawingPreview;

            return newQuestion;
        }

        public bool PreserveOnTransform
        {
            get { return m_PreserveOnTransform; }
            set { m_PreserveOnTransform = value; }
        }

        /// <summary>
        /// False when no answer is selected or the selected answer is hidden.
        /// </summary>
        public bool IsAssignedAnswerValid()
        {
            bool Fine = true;
            if (CurrentAnswer == null)
            {
                Fine = false;
            }
            else
            {
                if (CurrentAnswer.Visible == false)
                    Fine = false;
            }

            return Fine;
        }

        public bool IsMultiChoice()
        {
            return (this.QuestionType == QuestionTypes.MultiChoiceNumeric ||
                    this.QuestionType == QuestionTypes.MultiChoiceText);
        }

        /// <summary>
        /// Despite the local's name, true means the question still needs an answer. A hidden
        /// question counts as answered unless the caller skips the visibility check, and so does
        /// any type outside the four handled. Free numeric is unanswered only at exactly -1, so 0
        /// counts as an answer. Free text also treats whitespace as unanswered, and multi-choice
        /// treats a null or blank answer as unanswered.
        /// </summary>
        public bool IsNotAnswered(bool SkipVisibilityCheck)
        {
            bool Answered = false;
            if (SkipVisibilityCheck || Visible == true)
            {
                // 1) Standard question
                switch (this.QuestionType)
                {
                    case QuestionTypes.FreeNumeric:
                        if (this.CurrentFloatValue == -1)
                        {
                            Answered = true;
                        }
                        break;
                    case QuestionTypes.FreeText:
                        if (string.IsNullOrWhiteSpace(this.CurrentStringValue))
                        {
                            Answered = true;
                        }
                        break;
                    case QuestionTypes.MultiChoiceNumeric:
                        if (this.CurrentAnswer == null || this.CurrentAnswer.IsBlankAnswer())
                        {
                            Answered = true;
                        }
                        break;
                    case QuestionTypes.MultiChoiceText:
                        if (this.CurrentAnswer == null || this.CurrentAnswer.IsBlankAnswer())
                        {
                            Answered = true;
                        }
                        break;
                }                
            }
            return Answered;
        }

        public bool IsNotAnswered()
        {
            return IsNotAnswered(false);
        }

        /// <summary>
        /// Only multi-choice questions are checked. A null or hidden selection is replaced by the
        /// first visible answer and marked as set by code. Returns false only when a multi-choice
        /// question has no visible answer at all, and then the selection is left as it was.
        /// </summary>
        public bool ValidateCurrentAnswer()
        {
            switch (QuestionType)
            {
                case QuestionTypes.MultiChoiceNumeric:
                case QuestionTypes.MultiChoiceText:
                    if (IsAssignedAnswerValid() == false)
                    {
                        foreach (Answer quizanswer in Answers)
                        {
                            if (quizanswer.Visible == true)
                            {
                                SetCurrentAnswerAndAnsweredBy(quizanswer, AnsweredBy.Code);
                                return true;
                            }
                        }
                        return false;
                    }
                    break;
            }
            return true;
        }

        /// <summary>
        /// Leaves AnsweredBy unchanged, and returns true even when the named answer was already
        /// current.
        /// </summary>
        [Obsolete("You may use SetCurrentAnswerByAnswerNameAndAnsweredBy(string, AnsweredBy) method which forces you to set AnsweredBy property.")]
        public bool SetCurrentAnswer(String SourceAnswerName)
        {
            Answer answer = Answers[SourceAnswerName];
            if (answer != null)
            {
                CurrentAnswer = answer;
                return true;
            }
            return false;
        }
        
        /// <summary>
        /// Makes the named answer the default by rewriting DefaultAnswer in the form
        /// TrySetDefaultAnswer matches on: StringValue for text, or the invariant-culture float
        /// string for numeric, so FloatValue 2.5 becomes "2.5". Returns whether the name was found,
        /// even when the answer was not made current.
        /// </summary>
        public bool SetDefaultAndCurrentAnswer(String sourceAnswerName, bool applyUnansweredInsteadOfDefaultAnswer)
        {
            bool isDefaultAnsweredUnasnwered = false;
            // Unlike TrySetDefaultAnswer, this scan runs for every question type and does not stop
            // at the first hit. The last visible blank answer therefore ends up current, and the
            // named answer is then not selected.
            if (applyUnansweredInsteadOfDefaultAnswer)
            {
                foreach (Answer answer in Answers)
                {
                    if (answer.Visible && answer.IsBlankAnswer())
                    {
                        SetCurrentAnswerAndAnsweredBy(answer, AnsweredBy.UnAnswered);
                        isDefaultAnsweredUnasnwered = true;
                    }
                }
            }

            Answer answerToSet = Answers[sourceAnswerName];
            bool foundIt = answerToSet != null;
            if (answerToSet != null)
            {
                // Question types other than the two multi-choice kinds keep their existing
                // DefaultAnswer.
                if (QuestionType == QuestionTypes.MultiChoiceText)
                    DefaultAnswer = answerToSet.StringValue;
                else if (QuestionType == QuestionTypes.MultiChoiceNumeric)
                    DefaultAnswer = answerToSet.FloatValue.ToString(System.Globalization.CultureInfo.InvariantCulture);
                if (!isDefaultAnsweredUnasnwered)
                {
                    SetCurrentAnswerAndAnsweredBy(answerToSet, AnsweredBy.Initialization);
                }
            }
            return foundIt;
        }

        // Object variables / properties / methods
        public Guid GroupID
        {
            get { return gGroupID; }
            set { gGroupID = value; }
        }


        public String DefaultAnswer
        {
            get { return sDefaultAnswer; }
            set { sDefaultAnswer = value; }
        }

        public bool ExcludeFromHash
        {
            get { return bExcludeFromHash; }
            set { bExcludeFromHash = value; }
        }

        // Preferred Answer
        public string PreferredAnswer
        {
            get { return m_sPreferredAnswer; }
            set { m_sPreferredAnswer = value; }
        }
        public string PreferredAnswerValue
        {
            get { return m_sPreferredAnswerValue; }
            set { m_sPreferredAnswerValue = value; }
        }

        /// <summary>
        /// AnsweredBy is set to Preferences before the value, so listeners fired by the setters
        /// already see it. The Set...AndAnsweredBy helpers differ: they update AnsweredBy after the
        /// event. AnsweredBy is set even when the value was already equal and no event fires.
        /// </summary>
        public bool SetPreferredAnswer()
        {
            Answer PrefAnswer;
            string PrefStringValue;
            float PrefFloatValue;

            bool success = GetPreferredAnswer(out PrefAnswer, out PrefStringValue, out PrefFloatValue);

            if (success == true)
            {
                this.answeredBy = AnsweredBy.Preferences;
                switch (this.questionType)
                {
                    case QuestionTypes.FreeNumeric:
                        this.CurrentFloatValue = PrefFloatValue;
                        break;
                    case QuestionTypes.FreeText:
                        this.CurrentStringValue = PrefStringValue;
                        break;
                    case QuestionTypes.MultiChoiceNumeric:
                    case QuestionTypes.MultiChoiceText:
                        this.CurrentAnswer = PrefAnswer;
                        break;
                }
            }
            return success;
        }

        /// <summary>
        /// Returns null for a type outside the four handled. The numeric comparison is exact rather
        /// than using CompareValueTolerance. Multi-choice answers match by backend name, and two
        /// nulls count as a match.
        /// </summary>
        public bool? MatchesPreference(Answer PrefAnswer, string PrefStringValue, float PrefFloatValue)
        {
            bool? match = null;
            switch (this.questionType)
            {
                case QuestionTypes.FreeNumeric:
                    match = (CurrentFloatValue == PrefFloatValue);
                    break;
                case QuestionTypes.FreeText:
                    match = (CurrentStringValue == PrefStringValue);
                    break;
                case QuestionTypes.MultiChoiceNumeric:
                case QuestionTypes.MultiChoiceText:
                    if (CurrentAnswer == null || PrefAnswer == null)
                    {
                        match = (CurrentAnswer == null) && (PrefAnswer == null);
                    }
                    else
                    {
                        match = (CurrentAnswer.BackendName == PrefAnswer.BackendName);
                    }
                    break;
            }
            return match;
        }
        /// <summary>
        /// A null result also means the preference could not be resolved against this question's
        /// answers or values.
        /// </summary>
        public bool? MatchesPreference(clsPreferences Preference)
        {
            bool? match = null;
            Answer PrefAnswer;
            string PrefStringValue;
            float PrefFloatValue;
            bool success = GetPreferredAnswerValue(Preference.AnswerName, Preference.AnswerValue, 
                out PrefAnswer, out PrefStringValue, out PrefFloatValue);
            if (success == true)
            {
                match = MatchesPreference(PrefAnswer, PrefStringValue, PrefFloatValue);
            }
            return match;
        }

        /// <summary>
        /// Resolves a stored preference, given as name and value strings, into the form this
        /// question's type uses. It fails early only when both strings are null or empty; after
        /// that, success depends on the type.
        /// </summary>
        public bool GetPreferredAnswerValue(string PreferredAnswer, string PreferredAnswerValue,
                                out Answer PrefAnswer, out string PrefStringValue, out float PrefFloatValue)
        {
            bool success = false;
            PrefAnswer = null;
            PrefStringValue = null;
            PrefFloatValue = -1.0f;

            if (PreferredAnswerValue == null || PreferredAnswerValue.Length == 0)
            {
                if (PreferredAnswer == null || PreferredAnswer.Length == 0)
                {
                    return false;
                }
            }

            switch (this.questionType)
            {
                case QuestionTypes.FreeNumeric:
                    try
                    {
                        // float.Parse without a culture uses the current culture and throws on
                        // null, so the value is tried first and the name is the fallback. If both
                        // fail, success stays false and the float stays -1.
                        PrefFloatValue = float.Parse(PreferredAnswerValue);
                        success = true;
                    }
                    catch
                    {
                        try
                        {
                            PrefFloatValue = float.Parse(PreferredAnswer);
                            success = true;
                        }
                        catch
                        {
                        }
                    }
                    break;
                case QuestionTypes.FreeText:
                    // Free text takes the name as given and reports success even when only the
                    // value was supplied; the returned string is then null.
                    PrefStringValue = PreferredAnswer;
                    success = true;
                    break;
                case QuestionTypes.MultiChoiceNumeric:
                    //for backward compatibility.... found some instances having the FloatValue equals to
                    //the DisplayName, so I need to set both conditions.
                    string sPreferredAnswer = string.Empty;
                    if (PreferredAnswer != null)
                    {
                        sPreferredAnswer = PreferredAnswer.Trim().ToUpper();
                    }

                    string sPreferredAnswerValue = string.Empty;
                    if (PreferredAnswerValue != null)
                    {
                        sPreferredAnswerValue = PreferredAnswerValue.Trim().ToUpper();
                    }

                    float fPrefValue = 0;
                    bool fPrefSuccess = false;
                    try
                    {
                        fPrefValue = float.Parse(PreferredAnswerValue);
                        fPrefSuccess = true;
                    }
                    catch
                    {
                        try
                        {
                            fPrefValue = float.Parse(PreferredAnswer);
                            fPrefSuccess = true;
                        }
                        catch
                        {
                        }
                    }

                    // The first answer in list order that matches either way wins, and the numeric
                    // test is exact. For example, with value "2.5" and answers A (FloatValue 1,
                    // display "2.5") then B (FloatValue 2.5), A is chosen through its display name
                    // before B is reached.
                    foreach (Answer eachanswer in Answers)
                    {
                        if (fPrefSuccess == true && eachanswer.FloatValue == fPrefValue)
                        {
                            PrefAnswer = eachanswer;
                            success = true;
                            break;
                        }
                        else
                        {
                            // Display names are compared trimmed and upper-cased against both the
                            // name and the value, so " small " matches "SMALL".
                            string eachanswertoupper = eachanswer.DisplayName.Trim().ToUpper();
                            if (eachanswertoupper == sPreferredAnswer || eachanswertoupper == sPreferredAnswerValue)
                            {
                                PrefAnswer = eachanswer;
                                success = true;
                                break;
                            }
                        }

                        
                    }
                    break;
                case QuestionTypes.MultiChoiceText:
                    //for backward compatibility.... found some instances having the StringValue equals to
                    //the DisplayName, so I need to set both conditions.
                    string sPreferredAnswer1 = string.Empty;
                    if (PreferredAnswer != null)
                    {
                        sPreferredAnswer1 = PreferredAnswer.Trim().ToUpper();
                    }

                    string sPreferredAnswerValue2 = string.Empty;
                    if (PreferredAnswerValue != null)
                    {
                        sPreferredAnswerValue2 = PreferredAnswerValue.Trim().ToUpper();
                    }

                    // Text questions compare only display names; the answers' StringValue is not
                    // consulted here.
                    foreach (Answer eachanswer in Answers)
                    {
                        string eachanswertoupper = eachanswer.DisplayName.Trim().ToUpper();
                        if (eachanswertoupper == sPreferredAnswer1 || eachanswertoupper == sPreferredAnswerValue2)
                        {
                            PrefAnswer = eachanswer;
                            success = true;
                            break;
                        }
                    }
                    break;
            }
            return success;
        }

        /// <summary>
        /// Resolves using the preference fields stored on this question.
        /// </summary>
        public bool GetPreferredAnswer(out Answer PrefAnswer, out string PrefStringValue, out float PrefFloatValue)
        {
            return this.GetPreferredAnswerValue(m_sPreferredAnswer, m_sPreferredAnswerValue, out PrefAnswer, out PrefStringValue, out PrefFloatValue);
        }

        /// <summary>
        /// Stops at the first answer that reports itself as the default for the current
        /// DefaultAnswer and type; an empty answer list gives false.
        /// </summary>
        public bool HasDefaultAnswer()
        {
            bool hasDefaultAnswer = false;
            foreach (Answer answer in Answers)
            {
                hasDefaultAnswer |= answer.IsDefaultAnswer(DefaultAnswer, this.QuestionType);

                if (hasDefaultAnswer)
                {
                    break;
                }
            }
            return hasDefaultAnswer;
        }

        //General variables
        public int QuestionOrder
        {
            get { return iQuestionOrder; }
            set { iQuestionOrder = value; }
        }

        public bool Locked
        {
            get { return locked; }
            set { locked = value; }
        }

        public bool HasHelp
        {
            get { return bHasHelp; }
            set { bHasHelp = value; }
        }

        /// <summary>
        /// Any filter type other than NotFiltered or Expression forces NeverDisplay, whatever value was
        /// stored. The stored value is still kept and comes back once the filter is cleared.
        /// </summary>
        public CommonLogicValues CommonLogicValue
        {
            get
            {
                CommonLogicValues CLV = commonlogicvalue;
                // Do not let a filtered question display
                if(FilterType != FilteringTypes.NotFiltered && FilterType != FilteringTypes.Expression)
                {
                    CLV = CommonLogicValues.NeverDisplay;
                }
                return CLV;
            }
            set { commonlogicvalue = value; }
        }

        public bool DefinesStandard
        {
            get { return bDefinesStandard; }
            set { bDefinesStandard = value; }
        }

        public CommonLock CommonLocked
        {
            get { return commonLocked; }
            set { commonLocked = value; }
        }

        /// <summary>
        /// String != compares contents, so assigning an equal string raises no event. The snapshot
        /// is cloned before the write, so listeners see the old value; AnsweredBy is not touched.
        /// </summary>
        public string CurrentStringValue
        {
            get { return m_sCurrentStringValue; }
            set
            {
                if (m_sCurrentStringValue != value)
                {
                    Question orig = QuestionChange == null ? null : (Question)Clone();

                    m_sCurrentStringValue = value;

                    if (QuestionChange != null)
                    {
                        QuestionChange(orig, this);
                    }
                }
            }
        }

        /// <summary>
        /// Null when no answer is selected.
        /// </summary>
        public string CurrentAnswerBackendName
        {
            get
            {
                if (m_CurrentAnswer == null)
                    return null;
                else
                    return m_CurrentAnswer.BackendName;
            }
        }
        /// <summary>
        /// Follows the same compare, snapshot and notify steps as CurrentStringValue; selecting an
        /// answer through CurrentAnswer also overwrites this value without passing through here.
        /// </summary>
        public string CurrentCustomReportValue
        {
            get { return m_sCurrentCustomReportValue; }
            set
            {
                if (m_sCurrentCustomReportValue != value)
                {
                    Question orig = QuestionChange == null ? null : (Question)Clone();
                    m_sCurrentCustomReportValue = value;

                    if (QuestionChange != null)
                    {
                        QuestionChange(orig, this);
                    }
                }
            }
        }

        /// <summary>
        /// Compared exactly, so even a change smaller than CompareValueTolerance counts and raises
        /// the event.
        /// </summary>
        public float CurrentFloatValue
        {
            get { return m_fCurrentFloatValue; }
            set
            {
                if (m_fCurrentFloatValue != value)
                {
                    Question orig = QuestionChange == null ? null : (Question)Clone();
                    m_fCurrentFloatValue = value;

                    if (QuestionChange != null)
                        QuestionChange(orig, this);
                }
            }
        }

        /// <summary>
        /// Sets the value first, which fires the change event while AnsweredBy still holds its old
        /// source, and then records the new source. When the value is already equal, neither is
        /// changed.
        /// </summary>
        public void SetCurrentFloatValueAndAnsweredBy(float answer, AnsweredBy answeredBy)
        {
            if (CurrentFloatValue != answer)
            {
                CurrentFloatValue = answer;
                this.AnsweredBy = answeredBy;
            }
        }

        /// <summary>
        /// Calls SetCurrentAnswerAndAnsweredBy(Answer, AnsweredBy) while assigning Answer
        /// by looking up the one with the specified BackendName.
        /// </summary>
        /// <param name="sourceAnswerName">Backend name of the answer. Only answer with this name is assigned as CurrentAnswer</param>
        /// <param name="answeredBy"> Value assigned to AnsweredBy when the answer is set.</param>
        /// <returns> true if found and set. Else false. </returns>
        public bool SetCurrentAnswerByAnswerNameAndAnsweredBy(string sourceAnswerName, AnsweredBy answeredBy)
        {
            // Returns false both when the name is unknown and when that answer is already current,
            // so false does not by itself mean "not found".
            Answer answer = Answers[sourceAnswerName];
            if(answer != null && answer != this.CurrentAnswer)
            {
                CurrentAnswer = answer;
                this.AnsweredBy = answeredBy;
                return true;
            }
            return false;
        }

        /// <summary>
        /// Answers are compared by reference; otherwise this follows the same order as the float
        /// helper.
        /// </summary>
        public void SetCurrentAnswerAndAnsweredBy(Answer answer, AnsweredBy answeredBy)
        {
            if (this.CurrentAnswer != answer)
            {
                this.CurrentAnswer = answer;
                this.AnsweredBy = answeredBy;
            }
        }

        public void SetCurrentStringValueAndAnsweredBy(string value, AnsweredBy answeredBy)
        {
            if (CurrentStringValue != value)
            {
                CurrentStringValue = value;
                this.AnsweredBy = answeredBy;
            }
        }


        /// <summary>
        /// Selecting a non-null answer also copies its CustomReportValue, and its FloatValue or
        /// StringValue depending on QuestionType, into the cached fields before notifying, so those
        /// getters agree with the selection. Setting null only drops the reference: no event is
        /// raised, and the cached values keep what the last answer put there.
        /// </summary>
        public Answer CurrentAnswer
        {
            get
            {
                return m_CurrentAnswer;
            }
            set
            {
                if (m_CurrentAnswer != value)
                {
                    if (value == null)
                    {
                        m_CurrentAnswer = value;
                    }
                    else
                    {
                        Question orig = QuestionChange == null ? null : (Question)Clone();

                        m_CurrentAnswer = value;
                        if (m_CurrentAnswer != null)
                        {
                            m_sCurrentCustomReportValue = m_CurrentAnswer.CustomReportValue;
                            switch (QuestionType)
                            {
                                case QuestionTypes.MultiChoiceNumeric:
                                    m_fCurrentFloatValue = m_CurrentAnswer.FloatValue;
                                    break;

                                case QuestionTypes.MultiChoiceText:
                                    m_sCurrentStringValue = m_CurrentAnswer.StringValue;
                                    break;
                            }
                        }

                        if (QuestionChange != null)
                            QuestionChange(orig, this);
                    }
                }
            }
        }

        public string BackendName
        {
            get { return backendname; }
            set 
            { 
                // CommonDescriptor follows the backend name on every set. Assigning
                // CommonDescriptor directly afterwards lets the two differ until BackendName is
                // set again.
                backendname = value;
                m_sCommonDescriptor = value;
            }
        }

        public LayoutQuestionTypes LayoutQuestionType
        {
            get { return layoutquestiontype; }
            set { layoutquestiontype = value; }
        }

        public Guid QuestionID
        {
            get { return questionid; }
            set { questionid = value; }
        }

        public int LeadTime
        {
            get { return leadtime; }
            set { leadtime = value; }
        }

        /// <summary>
        /// A FilterType of Expression always reports visible and ignores the stored flag. Any other
        /// filter type other than NotFiltered always reports hidden. Only an unfiltered question uses the
        /// stored visible flag.
        /// </summary>
        public bool Visible
        {
            get 
            {
                //semi temporary code to allow for unchangeable legacy questions without added
                //complexity within the question object or the answer object
                if(m_eFilterType == FilteringTypes.Expression)
                {
                    //if the question is control by and expression..throw it to the return so the
                    //expression handles its visibility logic
                    return true;
                }
                else
                {
                    return (visible && m_eFilterType == FilteringTypes.NotFiltered);
                }
            }
            set { visible = value; }
        }

        public bool DefaultVisible
        {
            get { return m_DefaultVisible; }
            set { m_DefaultVisible = value; }
        }

        public AnswerList Answers
        {
            get { return answers; }
            // The list is swapped by reference; ShowAllAnswers and HideAllAnswers tolerate a null
            // list.
            set { answers = value; }
        }

        public String DisplayName
        {
            get { return displayName; }
            set { displayName = value; }
        }

        public QuestionTypes QuestionType
        {
            get { return questionType; }
            set { questionType = value; }
        }

        public bool UOMConversion
        {
            get { return uomConversion; }
            set { uomConversion = value; }
        }

        /// <summary>
        /// A plain field write, so changing only the source raises no QuestionChange event.
        /// </summary>
        public AnsweredBy AnsweredBy
        {
            get { return answeredBy; }
            set { answeredBy = value; }
        }

        public bool CausesRedraw
        {
            get { return causesRedraw; }
            set { causesRedraw = value; }
        }

        public bool CallQuestionChangeLogic
        {
            get { return callQuestionChangeLogic; }
            set { callQuestionChangeLogic = value; }
        }

        /// <summary>
        /// Field indicates if the current answer will delete a glass.
        /// This field is not persisted or serialized. It is set as rows are read from the database.
        /// This is done so as to reuse the EditPane interface for determining which questions to display for a new glass.
        /// </summary>
        public bool DeletesGlass
        {
            get { return bDeleteGlass; }
            set { bDeleteGlass = value; }
        }

        public ZALDETIA.CommonLibrary.StopTypeEnum StopType
        {
            get { return m_eStopType; }
            set { m_eStopType = value; }
        }

        public ZALDETIA.CommonLibrary.StopTypeEnum UnansweredStopType
        {
            get { return m_eUnansweredStopType; }
            set { m_eUnansweredStopType = value; }
        }

        /// <summary>
        /// Skips the call when nothing is subscribed. ClearAnswer uses this helper, while the
        /// property setters inline the same check.
        /// </summary>
        private void raiseChangeEvent(Question orig)
        {
            if (QuestionChange != null)
                QuestionChange(orig, this);
        }

        public string CommonDescriptor
        {
            get { return m_sCommonDescriptor; }
            set { m_sCommonDescriptor = value; }
        }


        #region Filtering / Product Groups

        public FilteringTypes FilterType
        {
            get { return m_eFilterType; }
            set { m_eFilterType = value; }
        }

        [Obsolete("The boneyard feature has been removed. This property is no longer populated from the database and should not be used.", true)]
        public int BoneyardMatchingLevelID { get; set; }

        [Obsolete("The boneyard feature has been removed. This property is no longer populated from the database and should not be used.", true)]
        public int BoneyardMatchingLevel { get; set; }

        #endregion

        #region Inconsistency Checking

        /// <summary>
        /// Property indicates if the question is to be checked during inconsistency checking.
        /// </summary>
        public bool CheckConsistency
        {
            get { return m_bCheckConsistency; }
            set { m_bCheckConsistency = value; }
        }

        /// <summary>
        /// Property indicates if the question is to be locked during inconsistency checking. NOTE does nothing
        /// within the logic as this is exclusively used to maintain the expected behavior based on the old
        /// inconsistency check data.
        /// </summary>
        public bool InconsistencyCheckLocked
        {
            get { return m_bInconCheckLocked; }
            set { m_bInconCheckLocked = value; }
        }

        #endregion

        #region Comparison Tolerance

        /// <summary>
        /// The tolerance travels with the question and is copied by Clone; the equality checks in
        /// this class compare exactly.
        /// </summary>
        public float CompareValueTolerance
        {
            get { return m_fCompareValueTolerance; }
            set 
            {
                if (m_fCompareValueTolerance != value)
                {
                    m_fCompareValueTolerance = value;
                }
            }
        }

        #endregion

        #region Info Link

        public string InfoLinkURL { get; set; }
        public string InfoLinkIconURL { get; set; }
        [Obsolete("Question info link tooltip now serves as question marketing text.", false)]
        /// <summary>
        /// Info link tooltip now serves as question marketing text.
        /// </summary>
        public string InfoLinkToolTipMessage 
        {
            get { return MarketingText; }
            set { MarketingText = value; }
        }
        

        public bool AllowDrawingPreview { get; set; }

        /// <summary>
        /// True for any non-empty URL; a whitespace-only URL still counts as defined.
        /// </summary>
        public bool InfoLinkDefined()
        {
            if(!string.IsNullOrEmpty(InfoLinkURL))
            {
                return true;
            }
            return false;
        }

        public bool InfoLinkIconDefined()
        {
            if (!string.IsNullOrEmpty(InfoLinkIconURL))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Always false now that the tooltip text is carried by MarketingText.
        /// </summary>
        [Obsolete("Question info link tooltip now serves as question marketing text.", false)]
        public bool InfoLinkToolTipMessageDefined()
        {
            return false;
        }

        public string MarketingText { get; set; }

        #endregion

        #region Obscure Answer Property and Method

        public const char OBSCURE_ANSWER_CHARACTER_DEFAULT = '●'; //● U+25CF
        private char m_cObscureAnswerCharactor = OBSCURE_ANSWER_CHARACTER_DEFAULT;
        private bool m_bObscureAnswer = false;

        public bool ObscureAnswer 
        {
            get { return m_bObscureAnswer; }
            set { m_bObscureAnswer = value; }
        }

        public char ObscureAnswerCharacter
        {
            get { return m_cObscureAnswerCharactor; }
            set { m_cObscureAnswerCharactor = value; }
        }

        #endregion

        /// <summary>
        /// Handlers get the pre-change clone first and the live question second. The clone has no
        /// subscribers, so changing it triggers no further events.
        /// </summary>
        public delegate void QuestionChangedHandler(Question originalquestion, Question changedquestion);
    }
}
