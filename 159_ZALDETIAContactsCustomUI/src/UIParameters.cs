/*
 * Plain data holders used as payloads for the custom UI events and tab setups. Each bundles a
 * quotation, the application object or client info with flags. None validates its input, so null
 * arguments are stored as given.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.Contacts.CustomUI
{
    public class SoldToDeliveryTabCustomUIParameters
    {
        /// <summary>
        /// Both properties have public setters, so they can be replaced after construction.
        /// </summary>
        public SoldToDeliveryTabCustomUIParameters(clsQuotation quote, clsApplicationObject appObject)
        {
            this.Quote = quote;
            this.AppObject = appObject;
        }

        public clsQuotation Quote { get; set; }
        
        public clsApplicationObject AppObject { get; set; }
    }

    public class UpdateDeliveryAddressParameters
    {
        /// <summary>
        /// PhoneNumber is not set here and stays null until assigned.
        /// </summary>
        public UpdateDeliveryAddressParameters(clsQuotation quote)
        {
            Quote = quote;
        }

        public clsQuotation Quote { get; set; }

        public string PhoneNumber { get; set; }
    }

    public class ShippingTabCustomUIParameter
    {
        public ShippingTabCustomUIParameter(clsQuotation quote, clsApplicationObject appObject)
        {
            this.Quote = quote;
            this.AppObject = appObject;
        }

        public clsQuotation Quote { get; set; }

        public clsApplicationObject AppObject { get; set; }

        /// <summary>
        /// Stays false unless a caller sets it after construction.
        /// </summary>
        public bool UseContractorAddress { get; set; }
    }

    public class ChangeAddressEventParameter
    {
        public ZALDETIA.CommonLibrary.ClientsStruct Clientinfo { get; set; }
    }

    public class CheckChangedEventParameter
    {
        public bool Checked { get; set; }        
    }

    /// <summary>
    /// Carries client info plus two flags that the constructor does not set; both default to false.
    /// </summary>
    public class AddressChangedByCustomParameter
    {
        public bool EnableAdressFields { get; set; }
        public bool RaiseByCompanyChanged { get; set; }
        public ZALDETIA.CommonLibrary.ClientsStruct Clientinfo { get; set; }
    }
}
