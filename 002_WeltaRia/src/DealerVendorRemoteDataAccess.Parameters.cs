using System;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
    /// <summary>
    /// Defines a delegate for a remote data access call.
    /// </summary>
    /// <param name="input">The input data.</param>
    /// <param name="output">The output data.</param>
    public delegate bool DealerVendorRemoteDataAccessCall(DealerVendorRemoteDataAccessInputParameter input, out DealerVendorRemoteDataAccessOutputParameter output);

    /// <summary>
    /// This class stores input data to be sent to the remote data access layer.
    /// </summary>
    public class DealerVendorRemoteDataAccessInputParameter
    {
        /// <summary>
        /// Gets or sets the quote input data.
        /// </summary>
        public QuoteInputData QuoteInputData
        {
            // Input handed to a DealerVendorRemoteDataAccessCall together with the vendor quote.
            get;
            set;
        }
        /// <summary>
        /// Gets or sets the vendor quote object.
        /// </summary>
        public DealerVendorQuote VendorQuote
        {
            get;
            set;
        }
    }

    /// <summary>
    /// This class stores output data to be returned from the remote data access layer.
    /// </summary>
    public class DealerVendorRemoteDataAccessOutputParameter
    {
        /// <summary>
        /// Gets or sets the serialized quote xml.
        /// </summary>
        public string SerializedQuoteXML
        {
            // Filled by the call through its out parameter; the bool result reports whether the
            // call succeeded.
            get;
            set;
        }
        /// <summary>
        /// Gets or sets the last time that the server was updated.
        /// </summary>
        public DateTime LastServerUpdate
        {
            get;
            set;
        }
        /// <summary>
        /// Gets or sets the vendor security xml.
        /// </summary>
        public string VendorSecurityXML
        {
            get;
            set;
        }
    }
}
