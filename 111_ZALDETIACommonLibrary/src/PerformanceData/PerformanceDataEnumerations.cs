/*
 * Defines the return codes of an integration task and the kinds of operation whose averages are
 * recorded.
 */
namespace ZALDETIA.CommonLibrary.PerformanceData
{
    public enum IntegrationTaskReturnCode
    {
        /// <summary>
        /// Only Success is 0, so a zero check tells success apart from every error, warning and
        /// nothing-to-do code.
        /// </summary>
        Success = 0,
        LaunchParamError = 1,
        UnhandledException = 2,
        NotLicensed = 3,
        ClientRecordNotFound = 4,
        OnDemandIntegrationNotEnabled = 5,
        InvalidUserInformation = 6,
        IntegrationNotReadyToIntegrate = 7,
        IntegrationError = 8,
        IntegrationWarning = 9,
        IntegrationNothing = 10,
    }

    public enum OperationAverageType
    {
        /// <summary>
        /// None is 0, and the other members run without a gap from 10000 to 10009.
        /// </summary>
        None = 0,
        QuestionsMatchPref = 10000,
        QuestionDefaultedByPK = 10001,
        QuestionsUnanswered = 10002,
        ProductSelectionQuestionCount= 10003,
        VisibleUnlockedQuestionCount = 10004,
        ClicksToAnswerQuestion = 10005,
        ClicksToNavigateConfigurator = 10006,
        KeyStrokesToAnswerQuestion = 10007,
        KeyStrokesToNavigateConfigurator = 10008,
        VisibleQuestionCount = 10009,
    }
}
