/*
 * Plain value type that carries a quotation's IDs, status, names, number and its certificate,
 * acknowledgement and header XML strings.
 */
using System;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public struct QuotationStruct
    {
        public System.Guid QuotationID;
        public System.Guid ClientID;
        public QuoteStatus Status;
        public System.String ProjectName;
        public string QuotationName;
        public string QuoteNumber;
        public string XMLCertificate;
        public string XMLAcknowledgement;

        public string QuoteHeaderXML;

        /// <summary>
        /// For example, QuoteNumber "100", ProjectName "Tower" and QuotationName "Main" give "100 -
        /// Tower - Main".
        /// </summary>
        public override string ToString()
        {
            return QuoteNumber + " - " + ProjectName + " - " + QuotationName;
        }
    }
}
