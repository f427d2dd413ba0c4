namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Predict the pricing difference endured by selecting an answer.
    /// </summary>
    public class AnswerPricing
    {
        /// <summary>
        /// signed price difference
        /// </summary>
        public double PriceDifference { get; set; }

        /// <summary>
        /// Answer information gathered through an AnswerTag object.
        /// </summary>
        public AnswerTag AnswerInformation { get; set; }

        /// <summary>
        /// Question information gathered through the QuestionInformation object.
        /// </summary>
        public QuestionInformation QuestionInformation { get; set; }

        /// <summary>
        /// Is this potential pricing on the BMFU that applicable for that answer.
        /// Example cases when this would be true is not matching CP Levels are present.
        /// When all promotions active answers have the same CP levels for the current pricing
        /// selecting this same answer would be applicable and valid.
        /// </summary>
        public bool PricingValid { get; set; }

        /// <summary>
        /// number of customer pricing promotions that were added.
        /// </summary>
        public int AddedPromotions { get; set; }

        /// <summary>
        /// number of customer pricing promotions that were removed.
        /// </summary>
        public int RemovedPromotions { get; set; }
    }
}
