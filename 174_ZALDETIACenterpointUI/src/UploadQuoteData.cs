/*
 * Holds a quote's identifier, number and name with a QueueBackgroundProcess, as plain public
 * members without behavior.
 */
using System;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.CenterpointUI
{
    public class UploadQuoteData
    {
        public Guid QuoteID;
        public string QuoteNumber;
        public string QuoteName { get; set; }
        public QueueBackgroundProcess QueueBackgroundProcess;
    }
}
