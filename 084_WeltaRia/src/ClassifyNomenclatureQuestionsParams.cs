/*
 * Carries a window group, a nomenclature role, an inclusion class and candidate question pairs for
 * classifying nomenclature questions. The constructor copies the candidates into PossibleQuestions
 * and puts a second copy in MatchingQuestions, so matching starts with every candidate and can be
 * narrowed without touching the candidate list.
 */
using ZALDETIA.CommonLibrary;
using System;
using System.Collections.Generic;

namespace WeltaRia
{
    public class ClassifyNomenclatureQuestionsParams
    {
        #region Public Members

        public AWindowGroup SourceWindowGroup { get; private set; }
        public List<Tuple<QuestionGroup, Question>> PossibleQuestions { get; private set; }
        public List<Tuple<QuestionGroup, Question>> MatchingQuestions { get; private set; }
        public NomenclatureRoles NomenclatureRole { get; private set; }
        public NomenclatureQuestionClass InclusionNomenclatureQuestionClass { get; private set; }        
        public bool SatisfyAny { get; set; }
        #endregion

        #region Constructor

        public ClassifyNomenclatureQuestionsParams(AWindowGroup sourceWindowGroup,
                                                   NomenclatureRoles nomenclatureRole,
                                                   NomenclatureQuestionClass inclusionNomenclatureQuestionClass,
                                                   IEnumerable<Tuple<QuestionGroup, Question>> possibleQuestions,
                                                   bool satisfyAny)
        {
            SourceWindowGroup = sourceWindowGroup;
            InclusionNomenclatureQuestionClass = inclusionNomenclatureQuestionClass;
            NomenclatureRole = nomenclatureRole;
            // Copies the sequence into a new list, so a null possibleQuestions throws
            // ArgumentNullException.
            PossibleQuestions = new List<Tuple<QuestionGroup, Question>>(possibleQuestions);
            SatisfyAny = satisfyAny;
            // Built from PossibleQuestions rather than the argument, so the sequence is enumerated
            // only once; both lists hold the same tuples, but removing items from one does not
            // change the other.
            MatchingQuestions = new List<Tuple<QuestionGroup, Question>>(PossibleQuestions);
        }
        #endregion
    }
}
