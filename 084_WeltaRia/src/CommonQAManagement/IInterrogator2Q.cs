/*
 * Declares the contract for building lists of questions, grille apps, grille patterns and mull
 * questions shared by windows. Most families come in overloads that take a windowset, a windowset
 * index, a window list or nothing at all. Initialize takes an AWindowGroup. The index-based and
 * parameterless overloads name no windows of their own.
 */
using System.Collections.Generic;

namespace WeltaRia.CommonQAManagement
{

    /// <summary>
    /// Determines which questions exist commonly amongst a Windowset, or collection of Windowsets
    /// </summary>
    public interface IInterrogator2Q
    {
        /// <summary>
        /// Gets the window group. It is the only input the parameterless overloads do not receive
        /// directly.
        /// </summary>
        void Initialize(AWindowGroup oWG);
        /// <summary>
        /// Returns a collection of questions that exist; collection of an collection
        /// </summary>
        /// <param name="wl"></param>
        /// <returns></returns>
        QuestionGroupList MakeCommonQuestions(WindowList wl);

        /// <summary>
        /// When includeSubunitNameInQuestionName is true, the question names built carry the
        /// subunit name.
        /// </summary>
        QuestionGroupList MakeCommonQuestions(WindowList wl, bool includeSubunitNameInQuestionName);

        /// <summary>
        /// The caller supplies the dictionary, so results keyed by Question can be handed back
        /// through it. Each value pairs windows with their own question, alongside the returned
        /// common list.
        /// </summary>
        QuestionGroupList MakeCommonQuestions(WindowList wl, bool DisplayQuestionsEvenIfNotCommon, Dictionary<Question, AffectedWindowQuestionList> AffectedWindows);

        /// <summary>
        /// Combines the show-even-if-not-common flag, the caller-supplied affected-window
        /// dictionary and the subunit-name option in one call.
        /// </summary>
        QuestionGroupList MakeCommonQuestions(WindowList wl, bool DisplayQuestionsEvenIfNotCommon, Dictionary<Question, AffectedWindowQuestionList> AffectedWindows, bool includeSubunitNameInQuestionName);

        /// <summary>
        /// Returns a collection of questions that exist; collection of an collection
        /// </summary>
        /// <param name="oWS"></param>
        /// <returns></returns>
        QuestionGroupList MakeCommonQuestions(AWindowset oWS);
        QuestionGroupList MakeCommonQuestions(int ixWindowSet);
        /// <summary>
        /// Returns nothing, so any result exists only in the implementation's own state.
        /// </summary>
        void MakeCommonQuestions();

        /// <summary>
        /// Like MakeCommonGrilleAppQuestions() and MakeCommonGrillePatterns(), this returns void,
        /// unlike the other overloads in its family.
        /// </summary>
        void MakeCommonGrilles();
        GrilleAppList MakeCommonGrilleApps(AWindowset oWS);
        GrilleAppList MakeCommonGrilleApps(int ixWindowSet);
        GrilleAppList MakeCommonGrilleApps();
        GrilleAppList MakeCommonGrilleApps(WindowList Windows);
        QuestionList MakeCommonGrilleAppQuestions(AWindowset oWS);
        QuestionList MakeCommonGrilleAppQuestions(WindowList windows);
        /// <summary>
        /// Grille app version of the affected-window overload. It returns a flat QuestionList
        /// rather than a QuestionGroupList.
        /// </summary>
        QuestionList MakeCommonGrilleAppQuestions(WindowList windows,
                                                         bool DisplayQuestionsEvenIfNotCommon,
                                                         Dictionary<Question, AffectedWindowQuestionList> AffectedWindows);
        QuestionList MakeCommonGrilleAppQuestions(int ixWindowSet);
        QuestionList MakeCommonGrillePatternQuestions(AWindowset oWS);
        QuestionList MakeCommonGrillePatternQuestions(WindowList windows);

        /// <summary>
        /// Same shape as the grille app overload above, applied to grille pattern questions.
        /// </summary>
        QuestionList MakeCommonGrillePatternQuestions(WindowList windows,
                                                         bool DisplayQuestionsEvenIfNotCommon,
                                                         Dictionary<Question, AffectedWindowQuestionList> AffectedWindows);
        QuestionList MakeCommonGrillePatternQuestions(int ixWindowSet);
        void MakeCommonGrilleAppQuestions();
        GrillePatternList MakeCommonGrillePatterns(AWindowset oWS);
        GrillePatternList MakeCommonGrillePatterns(WindowList windows);

        GrillePatternList MakeCommonGrillePatterns(int ixWindowSet);
        void MakeCommonGrillePatterns();

        /// <summary>
        /// Returns a collection of questions that exist in this window
        /// </summary>
        /// <param name="window"></param>
        /// <returns></returns>
        QuestionGroupList MakeQuestions(AWindow window);

        /// <summary>
        /// The single-window counterpart of the subunit-name overload of MakeCommonQuestions.
        /// </summary>
        QuestionGroupList MakeQuestions(AWindow window, bool includeSubunitNameInQuestionName);
        ExtensibleMullQuestionList MakeCommonMullQuestions(MullList Mulls);
        /// <summary>
        /// For mulls, the affected map is keyed by ExtensibleMullQuestion and lists
        /// AffectedMullQuestion entries instead of window pairs.
        /// </summary>
        ExtensibleMullQuestionList MakeCommonMullQuestions(MullList Mulls, bool ShowQuestionEvenIfNotCommon, Dictionary<ExtensibleMullQuestion, AffectedMullQuestionList> AffectedMulls);
    }
}
