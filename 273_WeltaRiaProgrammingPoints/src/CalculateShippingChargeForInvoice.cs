using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Invoicing;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// The hook reads the invoice to work out its shipping charge; Invoice is null until the caller
    /// sets it.
    /// </summary>
    public class CalculateShippingChargeForInvoice : BaseProgrammingPointParams
    {
        public CalculateShippingChargeForInvoice(clsApplicationObject appObject) : base(appObject) { }
        /// <summary>
        /// Invoice with the customer, addresses, and invoice items
        /// </summary>
        public Invoice Invoice { get; set; }
    }
}
