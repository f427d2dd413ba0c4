using WeltaRia.Data;
using System;
using System.Collections.Generic;

namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Provides the parameters necessary to generate a list of QuestionAnswerPredictions.
    /// </summary>
    public class AnswerPredictionParameters
    {
        /// <summary>
        /// The answers being selected.
        /// </summary>
        public List<AnswerTag> AnswerList { get; set; }

        /// <summary>
        /// Question being selected.
        /// </summary>
        public QuestionInformation Question { get; set; }

        /// <summary>
        /// Question section being selected.
        /// </summary>
        public QuestionSectionInformation QuestionSection { get; set; }

        /// <summary>
        /// Tip to tip dimensions of the window group prior to the answer being selected.
        /// </summary>
        public DimensionList TipToTipDimensions { get; set; }

        /// <summary>
        /// Data access class to participate in pricing calcualtion and QA evaluation.
        /// </summary>
        public IAppDataAccess DataAccess { get; set; }

        /// <summary>
        /// Snapshot of window group prior to answer being selected.
        /// </summary>
        public WindowGroupCloneSnapshot WindowGroupSnapShot { get; set; }

        /// <summary>
        /// The reference to the CurrentAnswerPricing. This is only set in Build More.
        /// </summary>
        public CustomerPricingOutput CurrentAnswerPricing { get; set; }

        /// <summary>
        /// Tells us if we are building more.
        /// </summary>
        public bool DoMinMaxPreview { get; set; }

        /// <summary>
        /// The image IDs of the drawing group already set on window groups when building more.
        /// </summary>
        public List<Guid> SelectedImageIDs { get; set; }

        /// <summary>
        /// The answer that is being selected by the user
        /// </summary>
        public AnswerTag AnswerTag { get; set; }

        /// <summary>
        /// Tells us if we need to calculate the pricing difference.
        /// If it's not we can drastically speed it up.
        /// </summary>
        public bool DoCustomerPricingDifferences;

        /// <summary>
        /// Tells us if we need to calculate the QA difference.
        /// If it's not we can drastically speed it up.
        /// </summary>
        public bool DoQADifferences;

        /// <summary>
        /// Tells us if we need to find the drawing diffrerence.
        /// If it's not we can drastically speed it up.
        /// </summary>
        public bool DoDrawingPreview;
    }
}
