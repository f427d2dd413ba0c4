using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Class that is used as a parameter when invoking the <see cref="CommonProgrammingPointID.LineCancellationInput"/> programming point.
    /// </summary>
    public class LineCancellationInputParams : BaseLineItemMasterProgrammingPointParams
    {
        /// <summary>
        /// Gets or sets if a customer users is read only. If this value is true a Rep/CSR user is read only.
        /// </summary>
        public bool IsReadOnly { get; set; }

        /// <summary>
        /// The base class receives the line; the extra arguments hold the read-only state and a
        /// precomputed cancel answer.
        /// </summary>
        public LineCancellationInputParams(clsApplicationObject appObject, clsQuotation quote, clsLineItemMaster line, bool readOnly,
                                           CanLineBeCanceled preCalculatedValue)
            : base(appObject, quote, line)
        {
            IsReadOnly = readOnly;
            // The value the caller computed before the hook runs; the hook can read it or replace
            // it.
            PreCalculatedValue = preCalculatedValue;
        }

        public CanLineBeCanceled PreCalculatedValue { get; set; }
        
    }

}
