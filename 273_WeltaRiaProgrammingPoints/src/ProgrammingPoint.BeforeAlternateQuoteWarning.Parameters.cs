using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Structure to store the result of the <see cref="CommonProgrammingPointID.BeforeAlternateQuoteWarning"/>
    /// programming point.
    /// </summary>
    public class BeforeAlternateQuoteWarningResults
    {
        /// <summary>
        /// Flag returned from the programming point; determines if the prices need to be
        /// update or not.
        /// <para>
        /// When <i>true</i>, the prices are not updated. On the other hand, when this flag is
        /// <i>false</i>, the prices are updated soon before the alternate quote creation.
        /// </para>
        /// </summary>
        public bool SkipUpdatePK { get; set; }
    }

    /// <summary>
    /// This parameter class is related to <see cref="CommonProgrammingPointID.BeforeAlternateQuoteWarning"/>
    /// programming point.
    /// </summary>
    public class BeforeAlternateQuoteWarningParam : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Gets or sets the value of <see cref="ChangeType"/>. The caller should interpret this and act accordingly.
        /// </summary>
        public ChangeType OptionChangeType { get; set; }

        /// <summary>
        /// Flag that determines if the dealer pricing information needs to be copied or not.
        /// </summary>
        public bool KeepDealerPricing { get; set; }

        /// <summary>
        /// Flag that determines if the customer pricing information needs to be copied or not.
        /// </summary>
        public bool KeepCustomerPricing { get; set; }

        /// <summary>
        /// Constructor for the <see cref="BeforeAlternateQuoteWarningParam"/> class.
        /// </summary>
        /// <param name="appObject">Active <see cref="clsApplicationObject"/> object.</param>
        /// <param name="quote">Active <see cref="clsQuotation"/> object.</param>
        /// <param name="changeType">This is the change type of the option being changed.</param>
        /// <param name="keepDealerPricing">The flag to determine if the dealer pricing needs to be kept.</param>
        /// <param name="keepCustomerPricing">The flag to determine if the customer pricing needs to be kept.</param>
        public BeforeAlternateQuoteWarningParam
            (clsApplicationObject appObject, clsQuotation quote, ChangeType changeType, bool keepDealerPricing, bool keepCustomerPricing)
            :
            base(appObject, quote)
        {
            // The change type is stored as passed, and this class does not interpret it.
            this.OptionChangeType = changeType;
            this.KeepDealerPricing = keepDealerPricing;
            // The pricing flags are inputs only. The decision to skip the price update is returned
            // in BeforeAlternateQuoteWarningResults, whose SkipUpdatePK starts false.
            this.KeepCustomerPricing = keepCustomerPricing;
        }
    }
}
