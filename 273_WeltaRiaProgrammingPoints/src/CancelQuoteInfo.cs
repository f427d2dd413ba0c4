using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using System;
using System.Collections.Generic;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Shared input for cancelling or uncancelling a quote; the helper classes read Quote and
    /// ProcessLinesFunction from it.
    /// </summary>
    public class CancelQuoteInfo : BaseQuoteProgrammingPointParams
    {
        #region public properties
        /// <summary>
        /// CustomerQuotes ProcessQuoteSelectedForCancellation
        /// </summary>
        public ProcessLines ProcessLinesFunction { get; set; }

        /// <summary>
        /// Holds the cancel flag for the quote before any changes are made
        /// </summary>
        public CanceledStatus PreviousCancelFlag { get; set; }

        /// <summary>
        /// True if the quote needs refreshed
        /// </summary>
        public bool RefreshQuote { get; set; }

        /// <summary>
        /// True if this quote needs to be ordered - setup charge
        /// </summary>
        public bool OrderQuote { get; set; }
        #endregion

        /// <summary>
        /// New.
        /// </summary>
        /// <param name="DoCancelLinesFunction">clsCustomerQuotes.ProcessQuoteSelectedForCancellation</param>
        public CancelQuoteInfo(clsApplicationObject appObject, clsQuotation quote, ProcessLines DoCancelLinesFunction)
            : base(appObject, quote)
        {
            // Captured at construction, so it holds the cancel state from before any line or quote
            // change made later.
            PreviousCancelFlag = Quote.Cancled;
            ProcessLinesFunction = DoCancelLinesFunction;
            // OrderQuote starts true; a hook must set it false to stop ordering.
            OrderQuote = true;  //initialize to true because we assume system defaults are used
        }

        /// <summary>
        /// Returns false when some lines failed; those come back in UnchangedLines and the changed
        /// ones in UpdatedLines.
        /// </summary>
        public delegate bool ProcessLines(Guid QuoteID, CanceledStatus CancelledStatus, List<clsLineItemMaster> LinesToProcess, out List<clsLineItemMaster> UpdatedLines, out List<clsLineItemMaster> UnchangedLines);
    }
}
