using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Structure to store the result of the <see cref="CommonProgrammingPointID.BeforePrintQuoteWarning"/>
    /// programming point.
    /// </summary>
    public class BeforePrintQuoteWarningResults
    {
        /// <summary>
        /// Flag returned from the programming point; determines if the prices need to be
        /// update or not.
        /// <para>
        /// When <i>true</i>, the prices are not updated. On the other hand, when this flag is
        /// <i>false</i>, the prices are updated soon before the print quote operaiton start.
        /// </para>
        /// </summary>
        public bool SkipUpdatePK { get; set; }
    }

    /// <summary>
    /// This parameter class is related to <see cref="CommonProgrammingPointID.BeforePrintQuoteWarning"/>
    /// programming point.
    /// </summary>
    public class BeforePrintQuoteWarningParam : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Constructor for the <see cref="BeforePrintQuoteWarningParam"/> class.
        /// </summary>
        /// <param name="quote">Active <see cref="clsQuotation"/> object.</param>
        /// <param name="appObject">Active <see cref="clsApplicationObject"/> object.</param>
        public BeforePrintQuoteWarningParam(clsQuotation quote, clsApplicationObject appObject)
            : base(appObject, quote)
        {
        }
    }
}
