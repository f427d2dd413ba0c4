using System;

namespace ZALDETIA.BaseQuoteHeaderCustomControl
{
    public class IBaseQuoteHeaderCustomControlParams
    {

        /// <summary>
        /// Property "CustomXML" - Read and Write custom XML
        /// </summary>
        public string CustomXML { get; set; }

        /// <summary>
        /// Property ClientID - set client id
        /// </summary>
        public Guid ClientID { get; set; }

        /// <summary>
        /// The quote's status, which lets the panel enable or lock fields to match.
        /// </summary>
        public ZALDETIA.CommonLibrary.Quotation.QuoteStatus QuoteStatus { get; set; }
    }
}
