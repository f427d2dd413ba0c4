/*
 * Holds search inputs and results for an alternate quote lookup. Only the application object is
 * required. QuoteId starts as Guid.Empty and each string starts as null until assigned.
 */
using ZALDETIA.ApplicationObject;
using System;

namespace WeltaRia.ProgrammingPoints
{
    public class AlternateQuoteSearchInfo : BaseProgrammingPointParams
    {
        public AlternateQuoteSearchInfo(clsApplicationObject appObject)
            : base(appObject)
        {
        }

        public Guid QuoteId { get; set; }

        public string QuoteNotFoundMessage {  get; set; }   

        public string QuotationName {  get; set; }

        public string CustomerFirstName {  get; set; }

        public string MachineName { get; set; }

        public string CustomerQuoteStatus { get; set; }
    }
}
