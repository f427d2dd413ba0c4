/*
 * Carries the application object, the quote and an answer-completeness flag for validating
 * required project questions.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class ValidateRequiredProjectAnswersInfo : BaseQuoteProgrammingPointParams
    {
        #region constructors

        public ValidateRequiredProjectAnswersInfo(clsApplicationObject appObject, clsQuotation quote, bool allReqQuestionsAnswered)
            : base(appObject, quote)
        {
            // The flag starts as the value the caller computed. It has a public setter, so it can
            // be changed after construction.
            AllRequiredQuestionsAnswered = allReqQuestionsAnswered;
        }
        #endregion

        #region public properties

        /// <summary>
        /// Whether or not all required project questions were answered.
        /// </summary>
        public bool AllRequiredQuestionsAnswered { get; set; }
        #endregion
    }
}
