using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Structure to store the result of the <see cref="CommonProgrammingPointID.AfterCreateQuoteFromTemplate"/>
    /// programming point.
    /// </summary>
    public class AfterCreateQuoteFromTemplateResults
    {
        /// <summary>
        /// Flag returned from the programming point; determines if the prices need to be
        /// updated or not.
        /// <para>
        /// When <i>true</i>, the prices are not updated. On the other hand, when this flag is
        /// <i>false</i>, the prices are updated after the quote is created from template.
        /// </para>
        /// </summary>
        public bool SkipUpdatePK { get; set; }
    }

    /// <summary>
    /// This parameter class is related to <see cref="CommonProgrammingPointID.AfterCreateQuoteFromTemplate"/>
    /// programming point.
    /// </summary>
    public class AfterCreateQuoteFromTemplateParam : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Constructor for the <see cref="AfterCreateQuoteFromTemplateParam"/> class.
        /// </summary>
        /// <param name="quote">Active <see cref="clsQuotation"/> object.</param>
        /// <param name="appObject">Active <see cref="clsApplicationObject"/> object.</param>
        public AfterCreateQuoteFromTemplateParam(clsQuotation quote, clsApplicationObject appObject)
            : base(appObject, quote)
        {
        }
    }
}
