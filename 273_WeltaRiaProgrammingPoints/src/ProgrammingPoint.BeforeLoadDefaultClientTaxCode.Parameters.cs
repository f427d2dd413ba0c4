using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// <para>Parameter class for the <see cref="clsProgrammingPointID.BeforeLoadDefaultClientTaxCode"/> programming point.</para>
    /// <para><see cref="IsTaxExempt"/> property needs to be set properly. If the flag is incorrect, results may be incorrect.</para>
    /// </summary>
    public class BeforeLoadDefaultClientTaxCodeParam : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Flag that is used to indicate if the customer is tax exempt or not. Set this flag to true, if the
        /// default tax code is to be set for a tax exempt customer.
        /// </summary>
        public bool IsTaxExempt { get; set; }

        /// <summary>
        /// Constructor for the <see cref="BeforeLoadDefaultClientTaxCodeParam"/> class.
        /// </summary>
        /// <param name="appObject">An initialized <see cref="clsApplicationObject"/> object.</param>
        /// <param name="quote">An initialized <see cref="clsQuotation"/> object.</param>
        public BeforeLoadDefaultClientTaxCodeParam(clsApplicationObject appObject, clsQuotation quote)
            : base(appObject, quote)
        { }
    }

    /// <summary>
    /// <para>Result data class for the <see cref="clsProgrammingPointID.BeforeLoadDefaultClientTaxCode"/> programming point.</para>
    /// </summary>
    public class BeforeLoadDefaultClientTaxCodeResults
    {
        /// <summary>
        /// Value of the <see cref="clsTaxCode"/> object's <b>ID</b> column in the database.
        /// </summary>
        public int TaxCodeID { get; set; }

        /// <summary>
        /// <para>Flag that indicates if the customer is tax exempt or not. Set this flag to true, if the
        /// default tax code is to be set for a tax exempt customer.</para>
        /// <para>Although this flag is passed to the programming point, this flag must be updated by the programming
        /// point to ensure proper results.</para>
        /// </summary>
        public bool IsTaxExempt { get; set; }

        /// <summary>
        /// <para>Flag that specifies if the function needs to ignore the application of the default tax code.
        /// Set this flag to true to overload/ignore this function when called in the future.</para>
        /// </summary>
        public bool OverrideDefaultTaxCode { get; set; }
    }
}
