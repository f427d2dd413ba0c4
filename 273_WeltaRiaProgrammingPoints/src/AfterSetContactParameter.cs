using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Data object for the AfterSetContact programming point
    /// </summary>
    public class AfterSetContactParameter
    {
        /// <summary>
        /// Quote object
        /// </summary>
        public clsQuotation Quote { get; set; }

        /// <summary>
        /// 'IShippingUserControl' object
        /// </summary>
        public object ShippingControl { get; set; }

        /// <summary>
        /// Property defines whether the quote header has to be updated after setting a contact
        /// </summary>
        public bool UpdateQuoteHeader { get; set; }

        /// <summary>
        /// AfterSetContactParameter Constructor
        /// </summary>
        public AfterSetContactParameter(clsQuotation oQuote)
        {
            // No null check; a null quote is stored as is.
            Quote = oQuote;                                                   
            // ShippingControl is not set and stays null unless assigned.
            UpdateQuoteHeader = false;
        }
    }
}
