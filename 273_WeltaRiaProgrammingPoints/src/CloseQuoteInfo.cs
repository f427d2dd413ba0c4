/*
 * Quote-level parameter object that captures the quote's ID and a success flag when it is
 * constructed.
 */
using System;

namespace WeltaRia.ProgrammingPoints
{
    public class CloseQuoteInfo : BaseQuoteProgrammingPointParams
    {
        private Guid m_gQuoteID;

        public CloseQuoteInfo(ZALDETIA.ApplicationObject.clsApplicationObject appObj, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, bool success)
            : base(appObj, quote)
        {
            Success = success;
            // Reads QuotationID from the quote, so the quote must not be null here, and later
            // changes to the quote's ID are not reflected in QuoteID.
            QuoteID = quote.QuotationID;
        }

        public Guid QuoteID
        {
            get { return m_gQuoteID; }
            set { m_gQuoteID = value; }
        }
        public bool Success { get; private set; }
    }
}
