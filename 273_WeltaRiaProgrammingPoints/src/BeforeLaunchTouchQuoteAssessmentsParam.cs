using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Class for the parameters of the BeforeLaunchTouchQuoteAssessmentsResult program point
    /// </summary>
    public class BeforeLaunchTouchQuoteAssessmentsParam : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Keeps the form that the assessment popup is shown over; it cannot be replaced after
        /// construction.
        /// </summary>
        public BeforeLaunchTouchQuoteAssessmentsParam(clsApplicationObject appObject, clsQuotation quote, Form parentForm) : base(appObject, quote)
        {
            ParentForm = parentForm;
        }

        /// <summary>
        /// The parent form of the assessment popup (paradigm plus main form)
        /// </summary>
        public Form ParentForm { get; private set; }
    }
}
