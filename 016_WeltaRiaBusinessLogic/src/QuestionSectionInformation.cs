/*
 * Models the question-and-answer tree: sections hold nested sub-sections and questions, and
 * questions may hold differs breakout sub-questions. The enumerators walk this tree depth-first,
 * with sub-sections before a section's own questions and each question followed by its breakouts.
 * The reselection, lookup and snapshot methods all build on that same walk.
 * FindQuestionForReselect uses it to find, in a new tree, the question that best corresponds to
 * one chosen in an earlier tree, falling back from identifier matching to text matching.
 * Sub-section and sub-question lists start null and are created by the Add methods on first use,
 * so every reader checks them for null.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using ZALDETIA.CommonLibrary;
using WeltaRia.BusinessLogic.Resources;

namespace WeltaRia.BusinessLogic
{
    internal static class Extentions
    {
        /// <summary>
        /// Writes value into bytes 0 to 3 and secondValue into bytes 4 to 7 of a 16-byte array, in
        /// the machine byte order used by BitConverter, and leaves bytes 8 to 15 zero. The same
        /// pair therefore always gives the same Guid, and different pairs give different ones.
        /// </summary>
        public static Guid ToGuid(this int value, int secondValue = 0)
        {
            byte[] bytes = new byte[16];
            BitConverter.GetBytes(value).CopyTo(bytes, 0);
            BitConverter.GetBytes(secondValue).CopyTo(bytes, 4);
            return new Guid(bytes);
        }
    }

    public class QuestionSectionInformation
    {
        public QuestionSectionInformation()
        {
            // -1 is the default until a caller assigns a wrapping index.
            WrappingIndex = -1;
        }

        public Guid UniqueIdentifier { get; set; }
        public QuestionSectionType SectionType { get; set; }
        public QuestionGroup QuestionGroup { get; set; }
        public GrilleQuestionGroup GrilleQuestionGroup { get; set; }
        public AMullWindowGroup Wrapping { get; set; }
        public int WrappingIndex { get; set; }
        public int GroupOrder { get; set; }
        public string SectionName { get; set; }

        /// <summary>
        /// This is a little weird; generally it will be the querdim section orders. The problem is the different
        /// source locations (Product/Master Style, Facings) order them differently and we don't have anything that
        /// maps across to each other. We could tell them apart by their GUIDs, but those change every time the server
        /// is restarted.
        /// </summary>
        public int StableSortValue { get; set; }

        public bool ExpandedByDefault { get; set; }
        public class SectionComparerByGroupOrder : System.Collections.Generic.IComparer<QuestionSectionInformation>
        {
            /// <summary>
            /// Orders by GroupOrder and breaks ties with StableSortValue. For example, two sections
            /// both at GroupOrder 2 with StableSortValue 5 and 3 compare as positive, so the one
            /// with 3 sorts first. Neither argument may be null, because both are dereferenced.
            /// </summary>
            public int Compare(QuestionSectionInformation x, QuestionSectionInformation y)
            {
                int diff = x.GroupOrder.CompareTo(y.GroupOrder);
                if (diff == 0)
                {
                    diff = x.StableSortValue.CompareTo(y.StableSortValue);
                }
                return diff;
            }
        }
        public List<QuestionSectionInformation> SubSections { get; set; }
        public List<QuestionInformation> SubQuestions { get; set; }

        /// <summary>
        /// Returns the first section in list order that has the given type, or null when none
        /// matches; only the given list is searched, not sub-sections.
        /// </summary>
        public static QuestionSectionInformation GetSection(List<QuestionSectionInformation> TopLevelSections, QuestionSectionType SectionType)
        {
            QuestionSectionInformation oResult = null;
            foreach (QuestionSectionInformation oNext in TopLevelSections)
            {
                if (oNext.SectionType == SectionType)
                {
                    oResult = oNext;
                    break;
                }
            }
            return oResult;
        }

        public bool HasSubStructure()
        {
            // Null and empty lists are treated alike, so a section counts as structured only if it
            // holds at least one sub-section or question.
            bool bReturn = (SubSections != null && SubSections.Count > 0) ||
                           (SubQuestions != null && SubQuestions.Count > 0);
            return bReturn;

        }
        public void AddSubQuestion(QuestionInformation Subquestion)
        {
            // The list is created on the first add, which is why every reader of SubQuestions
            // checks it for null.
            if (SubQuestions == null)
            {
                SubQuestions = new List<QuestionInformation>();
            }
            SubQuestions.Add(Subquestion);
        }
        public void AddSubSection(QuestionSectionInformation SubSection)
        {
            if (SubSections == null)
            {
                SubSections = new List<QuestionSectionInformation>();
            }
            SubSections.Add(SubSection);
        }

        /// <summary>
        /// Pairs a question with the section that EnumerateQuestionsWithParents reports as its
        /// parent and with the top-level section it came from.
        /// </summary>
        public class QuestionInformationWithParents
        {
            public QuestionInformation Question;
            public QuestionSectionInformation ParentSection;
            public QuestionSectionInformation TopLevelParentSection;

            public QuestionInformationWithParents(QuestionInformation Question, QuestionSectionInformation ParentSection, QuestionSectionInformation TopLevelParentSection)
            {
                this.Question = Question;
                this.ParentSection = ParentSection;
                this.TopLevelParentSection = TopLevelParentSection;
            }

            public PKTestingMismatchQuestionDetails GetMismatchDetails()
            {
                // The last two detail fields are filled with empty strings; both section names are
                // read through the parent references, so those must be set.
                PKTestingMismatchQuestionDetails details = new PKTestingMismatchQuestionDetails(TopLevelParentSection.SectionName, ParentSection.SectionName, Question.QuestionText, Question.DiffersBreakoutIndex, string.Empty, string.Empty);
                return details;
            }

            public bool DoesQuestionMatch(QuestionInformationWithParents compareQuestion)
            {
                // Two entries match only if the identifier, the question text and both section
                // names agree, so the same identifier under a differently named section counts as
                // a different question.
                bool result = (Question.UniqueIdentifier == compareQuestion.Question.UniqueIdentifier &&
                               Question.QuestionText == compareQuestion.Question.QuestionText &&
                               ParentSection.SectionName == compareQuestion.ParentSection.SectionName &&
                               TopLevelParentSection.SectionName == compareQuestion.TopLevelParentSection.SectionName);
                return result;
            }
        }

        /// <summary>
        /// Each question under a first-level sub-section, including those in deeper sub-sections
        /// and breakouts, is reported with that first-level sub-section as its parent. Questions
        /// held directly by the top-level section follow, with the top-level section as both
        /// parents. For a top section T with sub-section A that holds sub-section B, a question in
        /// B is paired with A and T.
        /// </summary>
        public static IEnumerable<QuestionInformationWithParents> EnumerateQuestionsWithParents(QuestionSectionInformation TopLevelParentSection)
        {
            if (TopLevelParentSection.SubSections != null)
            {
                foreach (QuestionSectionInformation oNextSubSection in TopLevelParentSection.SubSections)
                {
                    foreach (QuestionInformation oNextQ in oNextSubSection.EnumerateQuestions())
                    {
                        yield return new QuestionInformationWithParents(oNextQ, oNextSubSection, TopLevelParentSection);
                    }
                }
            }

            // Passing false skips sub-sections here because their questions were already yielded
            // above; breakouts of the top-level section's own questions are still included.
            foreach (QuestionInformation oNextQ in TopLevelParentSection.EnumerateQuestions(false, true))
            {
                yield return new QuestionInformationWithParents(oNextQ, TopLevelParentSection, TopLevelParentSection);
            }
        }

        /// <summary>
        /// A null list yields nothing; top-level sections are processed in list order.
        /// </summary>
        public static IEnumerable<QuestionInformationWithParents> EnumerateQuestionsWithParents(List<QuestionSectionInformation> QandA)
        {
            if (QandA != null)
            {
                foreach (QuestionSectionInformation oNextTopSection in QandA)
                {
                    foreach (QuestionInformationWithParents qwp in EnumerateQuestionsWithParents(oNextTopSection))
                    {
                        yield return qwp;
                    }
                }
            }
        }
        /// <summary>
        /// Yields the same questions without parent information; each top-level section contributes
        /// its full depth-first walk, including breakouts.
        /// </summary>
        public static IEnumerable<QuestionInformation> EnumerateQuestions(List<QuestionSectionInformation> QandA)
        {
            if (QandA != null)
            {
                foreach (QuestionSectionInformation oNextTopSection in QandA)
                {
                    foreach (QuestionInformation oNextQ in oNextTopSection.EnumerateQuestions())
                    {
                        yield return oNextQ;
                    }
                }
            }
        }


        public IEnumerable<QuestionInformation> EnumerateQuestions()
        {
            return EnumerateQuestions(true, true);
        }

        /// <summary>
        /// Walks depth-first: every sub-section's questions come before this section's own
        /// questions. When includeDiffersBreakouts is true, each own question is followed
        /// immediately by its breakout sub-questions. Breakouts are looked at only one level deep,
        /// under questions held directly in SubQuestions. With includeSubSections false, only this
        /// section's own questions are yielded.
        /// </summary>
        public IEnumerable<QuestionInformation> EnumerateQuestions(bool includeSubSections, bool includeDiffersBreakouts)
        {
            if (includeSubSections && SubSections != null && SubSections.Count > 0)
            {
                foreach (QuestionSectionInformation oNextSection in SubSections)
                {
                    foreach (QuestionInformation oNextQ in oNextSection.EnumerateQuestions(includeSubSections, includeDiffersBreakouts))
                    {
                        yield return oNextQ;
                    }
                }
            }

            if (SubQuestions != null)
            {
                foreach (QuestionInformation oNextQ in SubQuestions)
                {
                    yield return oNextQ;

                    if (includeDiffersBreakouts &&
                        oNextQ.SubQuestions != null &&
                        oNextQ.SubQuestions.Count > 0)
                    {
                        foreach (QuestionInformation subQ in oNextQ.SubQuestions)
                        {
                            yield return subQ;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Follows the same order as EnumerateQuestions with sub-sections and breakouts, but each
        /// entry records its owning section. A breakout also records the question it sits under,
        /// while a directly held question gets a null parent.
        /// </summary>
        public IEnumerable<QuestionInformationForReselection> EnumerateQuestionsForReselect()
        {
            if (SubSections != null && SubSections.Count > 0)
            {
                foreach (QuestionSectionInformation oNextSection in SubSections)
                {
                    foreach (QuestionInformationForReselection oNextQ in oNextSection.EnumerateQuestionsForReselect())
                    {
                        yield return oNextQ;
                    }
                }
            }

            if (SubQuestions != null)
            {
                foreach (QuestionInformation oNextQ in SubQuestions)
                {
                    // The section passed here is the one that directly owns the question, so
                    // SectionHeaderText becomes that section's name rather than a top-level name.
                    yield return new QuestionInformationForReselection(oNextQ, null, this);

                    if (oNextQ.SubQuestions != null &&
                            oNextQ.SubQuestions.Count > 0)
                    {
                        foreach (QuestionInformation subQ in oNextQ.SubQuestions)
                        {
                            yield return new QuestionInformationForReselection(subQ, oNextQ, this);
                        }
                    }
                }
            }
        }

      public static IEnumerable<QuestionInformationForReselection> EnumerateQuestionsForReselect(List<QuestionSectionInformation> sections)
      {
         if (sections != null)
         {
            foreach (QuestionSectionInformation oNextSection in sections)
            {
               foreach (QuestionInformationForReselection oNextQ in oNextSection.EnumerateQuestionsForReselect())
               {
                  yield return oNextQ;
               }
            }
         }
      }

        public QuestionInformationForReselection FindQuestionForReselect(QuestionInformationForReselection reselectQuestion)
        {
            // first check for an exact guid and question text match
            // then check a guid match
            // then check for a matching class + question text within the same breakout level (window, window set or wrapping)
            // then check for a question text match within the same breakout level
            QuestionInformationForReselection match = null;
            // The search is a single pass that tracks three candidates. An exact match ends the
            // loop, while matchOne and matchTwo each keep the last candidate of their kind seen so
            // far.
            QuestionInformationForReselection matchOne = null;
            QuestionInformationForReselection matchTwo = null;

            // For a breakout the parent's text is used, so candidates are matched on the parent
            // question and the breakout is picked afterwards by its index.
            var questionText = reselectQuestion.SelectedQuestion.QuestionText;
            if (reselectQuestion.SelectedQuestion.IsDiffersBreakoutQuestion && reselectQuestion.ParentQuestion != null)
            {
                questionText = reselectQuestion.ParentQuestion.QuestionText;
            }

            foreach (var suggested in EnumerateQuestionsForReselect())
            {
                // An exact match needs a non-empty identifier that is equal plus the same question
                // text, and it stops the search at once.
                if (reselectQuestion.SelectedQuestion.UniqueIdentifier != Guid.Empty &&
                    reselectQuestion.SelectedQuestion.UniqueIdentifier == suggested.SelectedQuestion.UniqueIdentifier && suggested.SelectedQuestion.QuestionText == questionText)
                {
                    match = suggested;
                    break;
                }

                // An identifier-only match is remembered, but the loop goes on in case an exact
                // match appears later. When the identifiers are equal, the text-based branches
                // below are not tried for that candidate.
                if (reselectQuestion.SelectedQuestion.UniqueIdentifier == suggested.SelectedQuestion.UniqueIdentifier)
                {
                    matchOne = suggested;
                }
                else if (reselectQuestion.SectionIsDimensions)
                {
                    // For a question from a dimensions section, only candidates that are also in a
                    // dimensions section are considered.
                    if (suggested.SectionIsDimensions)
                    {
                        // Window-set dimension candidates must also share the question class and
                        // the window set name, so the same text in a different window set does not
                        // match. Windowset is dereferenced on both questions here.
                        if (QuestionClassStatic.IsWindowSetDimensionType(suggested.SelectedQuestion.QuestionClass))
                        {
                            if (suggested.SelectedQuestion.QuestionClass == reselectQuestion.SelectedQuestion.QuestionClass &&
                                questionText == suggested.SelectedQuestion.QuestionText &&
                                reselectQuestion.SelectedQuestion.Windowset.Name == suggested.SelectedQuestion.Windowset.Name)
                            {
                                matchTwo = suggested;
                            }
                        }
                        else if ((string.IsNullOrEmpty(reselectQuestion.SectionHeaderText) || reselectQuestion.SectionHeaderText == suggested.SectionHeaderText) &&
                                    questionText == suggested.SelectedQuestion.QuestionText)
                        {
                            // Other dimension questions match on text alone; the section header is
                            // compared only when the original record has one.
                            matchTwo = suggested;
                        }
                    }
                }
                else if ((string.IsNullOrEmpty(reselectQuestion.SectionHeaderText) || reselectQuestion.SectionHeaderText == suggested.SectionHeaderText))
                {
                    // Outside dimensions sections, an empty original header lets the text match in
                    // any section; otherwise the headers must also be equal.
                    if (questionText == suggested.SelectedQuestion.QuestionText)
                    {
                        matchTwo = suggested;
                    }
                }
            }

            // The precedence is exact match first, then identifier-only match, then text match.
            if (match == null && matchOne != null)
            {
                match = matchOne;
            }
            else if (match == null && matchTwo != null)
            {
                match = matchTwo;
            }

            // When the original was a breakout, the match found through the parent's text is
            // replaced by the breakout at the same index, if that index exists. For example, index
            // 2 with three breakouts on the match picks SubQuestions[2], but with only two
            // breakouts the parent match is returned unchanged.
            if (reselectQuestion.SelectedQuestion.IsDiffersBreakoutQuestion &&
                      match != null &&
                      match.SelectedQuestion.HasDiffersBreakoutQuestions &&
                      match.SelectedQuestion.SubQuestions.Count > reselectQuestion.SelectedQuestion.DiffersBreakoutIndex)
            {
                // The new record names the matched question as the parent and keeps its section.
                match = new QuestionInformationForReselection(match.SelectedQuestion.SubQuestions[reselectQuestion.SelectedQuestion.DiffersBreakoutIndex], match.SelectedQuestion, match.QuestionSection);
            }

            return match;
        }

        /// <summary>
        /// Sections are tried in list order and the first non-null result wins; a null list or a
        /// null question returns null.
        /// </summary>
        public static QuestionInformationForReselection FindQuestionForReselect(QuestionInformationForReselection reselectQuestion, List<QuestionSectionInformation> sections)
        {
            QuestionInformationForReselection result = null;

            if (sections != null && reselectQuestion != null)
            {
                foreach (var section in sections)
                {
                    result = section.FindQuestionForReselect(reselectQuestion);
                    if (result != null)
                    {
                        break;
                    }
                }
            }

            return result;
        }

        public QuestionInformation GetQuestionByID(Guid ID)
        {
            return GetQuestionByID(ID, null);
        }
        /// <summary>
        /// Searches this section's own questions first and then its sub-sections depth-first,
        /// returning the first hit. Breakout sub-questions under a question are not searched.
        /// </summary>
        public QuestionInformation GetQuestionByID(Guid ID, int? treeID)
        {
            QuestionInformation oResult = null;
            if (SubQuestions != null)
            {
                foreach (QuestionInformation oNextQ in SubQuestions)
                {
                    if (oNextQ.UniqueIdentifier == ID)
                    {
                        oResult = oNextQ;
                        break;
                    }
                    else if (treeID.HasValue && SectionType == QuestionSectionType.ProductSelection && oNextQ.TreeNode != null && oNextQ.TreeNode.ID == treeID.Value)
                    {
                        // In a ProductSelection section, a question also matches on its tree node
                        // ID when treeID is given, even if its Guid differs.
                        oResult = oNextQ;
                        break;
                    }
                }
            }

            if (oResult == null && SubSections != null)
            {
                foreach (QuestionSectionInformation oNextSection in SubSections)
                {
                    oResult = oNextSection.GetQuestionByID(ID, treeID);
                    if (oResult != null)
                    {
                        break;
                    }
                }
            }
            return oResult;
        }
        public void BuildQASnapshots(AWindowGroup windowGroup, List<QASnapshot> userSnapshots, ref List<QASnapshot> resultList, bool includeAvailableAnswers, NumericDisplayParameters numericDisplayParameters, bool includeGrillePatternQuestion)
        {
            // The caller's list is created if it is null and is passed by ref, so every recursive
            // call appends to the same list.
            if (resultList == null) resultList = new List<QASnapshot>();

            if (SubSections != null)
            {
                foreach (QuestionSectionInformation oNextSection in SubSections)
                {
                    // Sub-sections contribute first, so snapshots follow the same depth-first
                    // order as EnumerateQuestions.
                    oNextSection.BuildQASnapshots(windowGroup, userSnapshots, ref resultList, includeAvailableAnswers, numericDisplayParameters, includeGrillePatternQuestion);
                }
            }

            if (SubQuestions != null)
            {
                foreach (QuestionInformation oNextQ in SubQuestions)
                {
                    // Each question receives the name of the section that directly holds it.
                    oNextQ.BuildQASnapshotList(windowGroup, userSnapshots, SectionName, ref resultList, includeAvailableAnswers, numericDisplayParameters, includeGrillePatternQuestion);
                }
            }
        }
    }
}
