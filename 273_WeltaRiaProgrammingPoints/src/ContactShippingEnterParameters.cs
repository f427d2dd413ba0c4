/*
 * Passes a shipping control, typed only as object, together with the quote and application object.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class ContactShippingEnterParameters : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Because the control is typed as object, a receiver must cast it to its concrete type
        /// before using it.
        /// </summary>
        public ContactShippingEnterParameters (clsApplicationObject appObject, clsQuotation quote, object shippingControl) 
            : base (appObject, quote)
        {
            ShippingControl = shippingControl;
        }

        /// <summary>
        /// Control clsCtrlShipping in the Create Quote tab
        /// </summary>
        public object ShippingControl { get; set; }
    }
}
