using System;
using System.Collections;
using System.Collections.Generic;
using WeltaRia.BusinessLogic.Resources;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// One question of the question and answer display. It holds the text and current answer shown,
    /// what kind of question it is (QuestionClass) and whichever object it asks about: a window
    /// Question, a Dimension, grille apps or patterns, product tree nodes, mulls or an extensible mull
    /// question, with the windows, windowset and mulls it applies to. A common question whose units
    /// differ carries one differs-breakout sub-question per unit (SubQuestions).
    /// </summary>
    public class QuestionInformation
    {
        public QuestionInformation()
        {
            UniqueIdentifier = Guid.NewGuid();
            NomenclatureAnswerBrandIDs = new List<int>();
        }

        #region What the question shows

        public Guid UniqueIdentifier { get; set; }
        public string QuestionText { get; set; }
        public string AnswerText { get; set; }
        /// <summary>The library's alternate display value of the answer, when alternate values are enabled.</summary>
        public string AnswerOverrideDisplayText { get; set; }
        public QuestionClass QuestionClass { get; set; }
        public int BrandID { get; set; }
        public StopTypeEnum StopType { get; set; }
        public bool IsLocked { get; set; }
        /// <summary>Whether the unit is a special order; null when the question is not the special order question.</summary>
        public bool? IsSpecialOrder { get; set; }
        public bool MatchesPreference { get; set; }
        public bool DoesNotMatchPreference { get; set; }
        /// <summary>The answer is the one the assessment's mapping rules give (FlagMatchesAssessment).</summary>
        public bool MatchesAssessment { get; set; }
        /// <summary>Picking an answer previews it on the drawing: the question's own setting, taken by SetEnableDrawingPreview.</summary>
        public bool EnableDrawingPreview { get; private set; }

        public void SetEnableDrawingPreview(WeltaRia.ParadigmPlusAppConfig configuratorAppConfig)
        {
            EnableDrawingPreview = (Question != null && Question.AllowDrawingPreview) || (ExtensibleMullQuestion != null && ExtensibleMullQuestion.AllowDrawingPreview);
        }
        /// <summary>Shows the "answers differ" mark: the units the question covers do not share one answer.</summary>
        public bool DisplayAnswersDiffer { get; set; }
        /// <summary>The answer was typed in rather than picked from the list.</summary>
        public bool EnteredViaTextBox { get; set; }
        public InfoLinkDefaults SpecialInfoLink { get; set; }
        public string UnansweredAnswerImagePath { get; set; }
        /// <summary>The brands offered by the nomenclature brand filter question.</summary>
        public List<int> NomenclatureAnswerBrandIDs { get; set; }

        /// <summary>The answers last worked out for the question, and the selected one among them.</summary>
        public AnswerTagList CachedAnswers { get; set; }
        public AnswerTag CachedSelectedAnswer { get; set; }

        #endregion

        #region What the question asks about

        public Question Question { get; set; }
        public QuestionGroup QuestionGroup { get; set; }
        public Dimension Dimension { get; set; }
        public ExtensibleMullQuestion ExtensibleMullQuestion { get; set; }
        public GrilleQuestion GrilleQuestion { get; set; }
        public GrilleAppList GrilleApps { get; set; }
        public AGrilleApp SelectedGrilleApp { get; set; }
        public GrillePatternList GrillePatterns { get; set; }
        public AGrillePattern SelectedGrillePattern { get; set; }
        public FacingTypes FacingType { get; set; }

        public TreeNode TreeNode { get; set; }
        public IList TreeNodeAnswers { get; set; }
        public ArrayList PartsTreeNodeAnswers { get; set; }
        /// <summary>The product tree answer chosen: its node, its ID and brand.</summary>
        public TreeNode AnswerTreeNode { get; set; }
        public int? AnswerIntID { get; set; }
        public int? AnswerBrandID { get; set; }

        public MullTypeList MullTypes { get; set; }
        public MullTypes CurrentMullType { get; set; }
        public List<MullOption> MullOptions { get; set; }
        public MullOption CurrentMullOption { get; set; }
        public AnswerList MullValues { get; set; }
        public Answer CurrentMullValue { get; set; }
        internal MullValueEditTypes MullValueEditType { get; set; }
        public bool AllowCustomMullValue { get; set; }
        public float? CurrentCustomMullValue { get; set; }
        public CommonMirrorAnswer CurrentMullMirror { get; set; }

        #endregion

        #region Where the question applies

        public List<Guid> SourceWindowGuids { get; set; }
        public WindowList TargetWindows { get; set; }
        public WindowList SubUnitsForCommon { get; set; }
        public MullList SourceMulls { get; set; }
        public AWindowset Windowset { get; set; }
        /// <summary>The wrapping (mull window group) the question belongs to; null or -1 for none.</summary>
        public int? WrappingIndex { get; set; }

        #endregion

        #region Differs breakouts

        /// <summary>The per-unit questions of a common question whose units differ.</summary>
        public List<QuestionInformation> SubQuestions { get; set; }
        public bool IsDiffersBreakoutQuestion { get; set; }
        /// <summary>This question's place among its parent's sub-questions (set by AddSubQuestion).</summary>
        public int DiffersBreakoutIndex { get; set; }
        /// <summary>The visual indicator of the unit a differs-breakout question is for.</summary>
        public string DiffersVisualIndicator { get; set; }

        public bool HasDiffersBreakoutQuestions
        {
            get { return SubQuestions != null && SubQuestions.Count > 0; }
        }

        public void AddSubQuestion(QuestionInformation subQuestion)
        {
            if (SubQuestions == null)
            {
                SubQuestions = new List<QuestionInformation>();
            }
            subQuestion.DiffersBreakoutIndex = SubQuestions.Count;
            SubQuestions.Add(subQuestion);
        }

        /// <summary>The stricter of this question's stop type and those of its sub-questions.</summary>
        public StopTypeEnum StopTypeIncludingSubQuestions
        {
            get
            {
                StopTypeEnum result = StopType;
                if (SubQuestions != null)
                {
                    foreach (QuestionInformation sub in SubQuestions)
                    {
                        result = CommonFunctions.GetStricterStopType(result, sub.StopTypeIncludingSubQuestions);
                    }
                }
                return result;
            }
        }

        #endregion

        #region Taken from what the question asks about

        public string BackendName
        {
            get
            {
                if (Question != null) return Question.BackendName;
                if (Dimension != null) return Dimension.BackendName;
                if (ExtensibleMullQuestion != null) return ExtensibleMullQuestion.BackendName;
                if (GrilleQuestion != null) return GrilleQuestion.BackendName;
                return null;
            }
        }

        public string CommonDescriptor
        {
            get
            {
                if (Question != null) return Question.CommonDescriptor;
                if (Dimension != null) return Dimension.CommonDescriptor;
                if (ExtensibleMullQuestion != null) return ExtensibleMullQuestion.CommonDescriptor;
                return null;
            }
        }

        /// <summary>The question type of the question, dimension or extensible mull question; null for the others.</summary>
        public QuestionTypes? QuestionType
        {
            get
            {
                if (Question != null) return Question.QuestionType;
                if (Dimension != null) return Dimension.QuestionType;
                if (ExtensibleMullQuestion != null) return ExtensibleMullQuestion.QuestionType;
                return null;
            }
        }

        /// <summary>Whether the answer shown hides the value (taken from the question).</summary>
        public bool ObscureAnswer
        {
            get { return Question != null && Question.ObscureAnswer; }
        }

        /// <summary>Whether the question's values are measurements converted to the display unit.</summary>
        public bool ConvertUOM
        {
            get
            {
                if (Dimension != null) return Dimension.ConvertUOM;
                if (SourceMulls != null && SourceMulls.Count > 0) return SourceMulls[0].ConvertUOM;
                return false;
            }
        }

        /// <summary>A question answered by a typed-in number rather than a list.</summary>
        public bool IsFreeNumeric
        {
            get { return QuestionType == QuestionTypes.FreeNumeric; }
        }

        public void GetInfoLinkInformation(out string infoLinkURL, out string infoLinkIconURL)
        {
            IInfoLinkEntity source = SpecialInfoLink;
            if (source == null)
            {
                if (Question != null) source = Question;
                else if (Dimension != null) source = Dimension;
                else if (ExtensibleMullQuestion != null) source = ExtensibleMullQuestion;
                else if (GrilleQuestion != null) source = GrilleQuestion;
                else if (TreeNode != null) source = TreeNode.QuestionInfoLink;
            }
            infoLinkURL = source?.InfoLinkURL;
            infoLinkIconURL = source?.InfoLinkIconURL;
        }

        public string GetMarketingText()
        {
            if (Question != null) return Question.MarketingText;
            if (Dimension != null) return Dimension.MarketingText;
            if (ExtensibleMullQuestion != null) return ExtensibleMullQuestion.MarketingText;
            if (TreeNode != null) return TreeNode.QuestionMarketingText;
            return null;
        }

        /// <summary>
        /// True when the question has no answer: its question, dimension or extensible mull question
        /// has no current answer (or the blank one); for the others, when no answer text is shown.
        /// </summary>
        public bool IsUnanswered()
        {
            if (Question != null) return Question.CurrentAnswer == null || Question.CurrentAnswer.IsBlankAnswer();
            if (Dimension != null) return Dimension.CurrentAnswer == null || Dimension.CurrentAnswer.IsBlankAnswer();
            if (ExtensibleMullQuestion != null) return ExtensibleMullQuestion.CurrentAnswer == null;
            return string.IsNullOrEmpty(AnswerText);
        }

        #endregion

        #region Identifiers

        /// <summary>
        /// The ID of the pattern question a grille pattern question stands for (its question's ID),
        /// or null when it has none.
        /// </summary>
        public string GetTrueGrillePatternQuestionID()
        {
            return Question == null ? null : Question.QuestionID.ToString();
        }

        /// <summary>
        /// The ID the data source knows the question by, as the step definitions name it: the
        /// extensible mull question's integer ID, the pattern question's ID for grille pattern
        /// questions, the question's or dimension's ID, else the question's own identifier.
        /// </summary>
        public string GetQuestionRecordID()
        {
            if (ExtensibleMullQuestion != null) return ExtensibleMullQuestion.IntQuestionID.ToString();
            if (QuestionClass == QuestionClass.CommonGrillePatternQuestion || QuestionClass == QuestionClass.WindowGrillePatternQuestion)
            {
                string trueID = GetTrueGrillePatternQuestionID();
                if (!string.IsNullOrWhiteSpace(trueID)) return trueID;
            }
            return GetQuestionRecordGuidID().ToString();
        }

        /// <summary>The question's or dimension's ID, else the question's own identifier.</summary>
        public Guid GetQuestionRecordGuidID()
        {
            if (Question != null) return Question.QuestionID;
            if (Dimension != null) return Dimension.DimensionID;
            return UniqueIdentifier;
        }

        /// <summary>
        /// The name global changes know the question by: the question's, dimension's or grille
        /// question's display name (or the fixed "Grille Type"/"Grille Pattern"), else the text shown.
        /// With removeVisualIndicator the unit indicator a differs breakout puts before the text is
        /// taken off; with useQuestionTextWhenNoName the text shown stands in when nothing gives a
        /// name. questionOrderIDName is the backend name that orders the question.
        /// </summary>
        public string GetQuestionNameForGlobalChanges(AnswerTag answer, bool removeVisualIndicator, bool useQuestionTextWhenNoName, out string questionOrderIDName)
        {
            questionOrderIDName = BackendName;
            string name = null;
            switch (QuestionClass)
            {
                case QuestionClass.WindowGrilleType:
                case QuestionClass.CommonGrilleType:
                    name = GrilleQuestion != null ? GrilleQuestion.DisplayName : BusinessLogicGlobalChanges.HardCodedQuestionName_GrilleType;
                    break;
                case QuestionClass.WindowGrillePattern:
                case QuestionClass.CommonGrillePattern:
                    name = GrilleQuestion != null ? GrilleQuestion.DisplayName : BusinessLogicGlobalChanges.HardCodedQuestionName_GrillePattern;
                    break;
                case QuestionClass.LayoutQuestion:
                    name = QuestionText;
                    break;
                default:
                    if (Question != null) name = Question.DisplayName;
                    else if (Dimension != null) name = Dimension.DisplayName;
                    else if (ExtensibleMullQuestion != null) name = ExtensibleMullQuestion.DisplayName;
                    break;
            }

            if (string.IsNullOrEmpty(name) && useQuestionTextWhenNoName)
            {
                name = QuestionText;
                if (removeVisualIndicator && name != null && !string.IsNullOrEmpty(DiffersVisualIndicator) && name.StartsWith(DiffersVisualIndicator + " "))
                {
                    name = name.Substring(DiffersVisualIndicator.Length + 1);
                }
            }
            return name == null ? null : name.Trim();
        }

        /// <summary>
        /// The answer TouchQuote shows for the question: the answer string (the alternate display
        /// text where there is one, unless useAnswerString), or "answers differ".
        /// </summary>
        public string GetTouchQuoteAnswerDisplayString(bool useAnswerString)
        {
            if (DisplayAnswersDiffer)
            {
                return Strings.AnswersDiffer;
            }
            if (!useAnswerString && !string.IsNullOrEmpty(AnswerOverrideDisplayText))
            {
                return AnswerOverrideDisplayText;
            }
            return AnswerText;
        }

        #endregion

        #region Snapshots

        /// <summary>
        /// Adds a snapshot of this question (and of its differs breakouts) for each unit it
        /// applies to, so answers before and after a change can be compared. A snapshot already in
        /// resultList is not added twice; one already in userSnapshots is marked as the question
        /// the user answered.
        /// </summary>
        public void BuildQASnapshotList(AWindowGroup windowGroup, List<QASnapshot> userSnapshots, string sectionName, ref List<QASnapshot> resultList,
            bool includeAvailableAnswers, NumericDisplayParameters numericDisplayParameters, bool includeGrillePatternQuestion = false)
        {
            if (resultList == null) resultList = new List<QASnapshot>();

            bool isGrillePattern = QuestionClass == QuestionClass.WindowGrillePattern || QuestionClass == QuestionClass.CommonGrillePattern;
            if (!isGrillePattern || includeGrillePatternQuestion)
            {
                if (TargetWindows != null && TargetWindows.Count > 0)
                {
                    foreach (AWindow window in TargetWindows)
                    {
                        AddSnapshot(MakeSnapshot(windowGroup, sectionName, includeAvailableAnswers, window, null, window.ParentWindowset), userSnapshots, resultList);
                    }
                }
                else if (SourceMulls != null && SourceMulls.Count > 0)
                {
                    foreach (Mull mull in SourceMulls)
                    {
                        AddSnapshot(MakeSnapshot(windowGroup, sectionName, includeAvailableAnswers, null, mull, Windowset), userSnapshots, resultList);
                    }
                }
                else
                {
                    AddSnapshot(MakeSnapshot(windowGroup, sectionName, includeAvailableAnswers, null, null, Windowset), userSnapshots, resultList);
                }
            }

            if (SubQuestions != null)
            {
                foreach (QuestionInformation sub in SubQuestions)
                {
                    sub.BuildQASnapshotList(windowGroup, userSnapshots, sectionName, ref resultList, includeAvailableAnswers, numericDisplayParameters, includeGrillePatternQuestion);
                }
            }
        }

        private static void AddSnapshot(QASnapshot snapshot, List<QASnapshot> userSnapshots, List<QASnapshot> resultList)
        {
            if (userSnapshots != null && snapshot.IsInList(userSnapshots))
            {
                snapshot.IsSelectedQuestion = true;
            }
            if (!snapshot.IsInList(resultList))
            {
                resultList.Add(snapshot);
            }
        }

        private QASnapshot MakeSnapshot(AWindowGroup windowGroup, string sectionName, bool includeAvailableAnswers, AWindow window, Mull mull, AWindowset windowset)
        {
            QASnapshot snapshot = new QASnapshot();
            snapshot.QuestionID = GetQuestionRecordGuidID();
            snapshot.QuestionSectionName = sectionName ?? string.Empty;
            snapshot.QuestionGroupBackendName = QuestionGroup != null ? QuestionGroup.BackendName : string.Empty;
            snapshot.QuestionDisplayName = QuestionText ?? string.Empty;
            snapshot.QuestionBackendName = BackendName ?? string.Empty;
            snapshot.QuestionCommonDescriptor = CommonDescriptor ?? string.Empty;
            snapshot.AnswerText = AnswerText ?? string.Empty;
            snapshot.IsLocked = IsLocked;
            snapshot.IsUnanswered = IsUnanswered();
            snapshot.VisualIndicator = DiffersVisualIndicator ?? string.Empty;
            snapshot.AffectedWindowgroup = windowGroup;
            snapshot.AffectedWindowset = windowset;
            snapshot.AffectedWindow = window;
            snapshot.AffectedMull = mull;

            Answer currentAnswer = null;
            if (Question != null)
            {
                currentAnswer = Question.CurrentAnswer;
                snapshot.QuestionType = Question.QuestionType;
                snapshot.ReferenceObject = Question;
                if (includeAvailableAnswers) AddAvailableAnswers(snapshot, Question.Answers);
            }
            else if (Dimension != null)
            {
                currentAnswer = Dimension.CurrentAnswer;
                snapshot.QuestionType = Dimension.QuestionType;
                snapshot.ReferenceObject = Dimension;
                if (includeAvailableAnswers) AddAvailableAnswers(snapshot, Dimension.Answers);
            }
            else if (ExtensibleMullQuestion != null)
            {
                snapshot.QuestionType = ExtensibleMullQuestion.QuestionType;
                snapshot.ReferenceObject = ExtensibleMullQuestion;
            }
            else if (SelectedGrilleApp != null)
            {
                snapshot.ReferenceObject = SelectedGrilleApp;
            }
            else if (SelectedGrillePattern != null)
            {
                snapshot.ReferenceObject = SelectedGrillePattern;
            }

            if (currentAnswer != null)
            {
                snapshot.AnswerID = currentAnswer.ID;
                snapshot.AnswerBackendName = currentAnswer.BackendName;
            }

            snapshot.PrimaryKey.QuestionInformationID = UniqueIdentifier;
            snapshot.PrimaryKey.CommonDescriptor = snapshot.QuestionCommonDescriptor;
            snapshot.PrimaryKey.QuestionDisplayName = snapshot.QuestionDisplayName;
            snapshot.PrimaryKey.WindowsetID = windowset != null ? windowset.ID : Guid.Empty;
            snapshot.PrimaryKey.WindowID = window != null ? window.ID : Guid.Empty;
            snapshot.PrimaryKey.MullID = mull != null ? mull.MullID : Guid.Empty;
            return snapshot;
        }

        private static void AddAvailableAnswers(QASnapshot snapshot, AnswerList answers)
        {
            if (answers == null) return;
            foreach (Answer answer in answers)
            {
                if (answer.Visible)
                {
                    snapshot.AvailableAnswers.Add(new QAAnswer(answer.ID, answer.DisplayName, answer.BackendName));
                }
            }
        }

        #endregion

        public override string ToString()
        {
            return QuestionText;
        }
    }
}
