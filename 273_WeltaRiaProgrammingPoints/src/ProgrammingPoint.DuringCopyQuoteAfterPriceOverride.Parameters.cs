using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Structure to store the result of the <see cref="CommonProgrammingPointID.DuringCopyQuoteAfterPriceOverride"/>
    /// programming point.
    /// </summary>
    public class DuringCopyQuoteAfterPriceOverrideResults
    {
        /// <summary>
        /// Flag returned from the programming point; determines if the prices need to be
        /// update or not.
        /// <para>
        /// When <i>true</i>, the prices are not updated. On the other hand, when this flag is
        /// <i>false</i>, the prices are updated soon before the quote gets copied.
        /// </para>
        /// </summary>
        public bool SkipUpdatePK { get; set; }
    }

    /// <summary>
    /// This parameter class is related to <see cref="CommonProgrammingPointID.DuringCopyQuoteAfterPriceOverride"/>
    /// programming point.
    /// </summary>
    public class DuringCopyQuoteAfterPriceOverrideParameters : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// The quote instance being copied.
        /// </summary>
        public clsQuotation CopyQuote { get; set; }

        /// <summary>
        /// Flag that determines if the dealer pricing information needs to be copied or not.
        /// </summary>
        public bool KeepDealerPricing { get; set; }

        /// <summary>
        /// Flag that determines if the customer pricing information needs to be copied or not.
        /// </summary>
        public bool KeepCustomerPricing { get; set; }

        /// <summary>
        /// Flag that determines if the price needs to be after the copy is complete.
        /// </summary>
        public bool SkipUpdatePK { get; set; }

        /// <summary>
        /// overloaded Constructor for the <see cref="DuringCopyQuoteAfterPriceOverrideParameters"/> class.
        /// </summary>
        /// <param name="appObject">An active <see cref="clsApplicationObject"/> object representing the current context.</param>
        /// <param name="originalQuote">The original <see cref="clsQuotation"/> that needs to be copied.</param>
        /// <param name="copyQuote">The <see cref="clsQuotation"/> that the original quote is being copied to..</param>
        /// <param name="keepDealerPricing">The flag to determine if the dealer pricing needs to be kept.</param>
        /// <param name="keepCustomerPricing">The flag to determine if the customer pricing needs to be kept.</param>
        /// <param name="skipUpdatePK">The flag to determine if the pricing needs to be skipped.</param>
        public DuringCopyQuoteAfterPriceOverrideParameters
            (clsApplicationObject appObject, clsQuotation originalQuote, clsQuotation copyQuote, bool keepDealerPricing, bool keepCustomerPricing, bool skipUpdatePK)
            :
            base(appObject, originalQuote)
        {
            // The base class holds the original quote, and CopyQuote holds the target quote. Keep
            // this distinction so a hook does not change the source quote by mistake.
            this.CopyQuote = copyQuote;
            this.KeepDealerPricing = keepDealerPricing;
            this.KeepCustomerPricing = keepCustomerPricing;
            // This is an input copy of the skip flag. The hook's decision is returned in
            // DuringCopyQuoteAfterPriceOverrideResults.SkipUpdatePK, which starts false, meaning
            // prices are updated.
            this.SkipUpdatePK = skipUpdatePK;
        }
    }
}
