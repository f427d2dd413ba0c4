/*
 * Shows the cancel and uncancel confirmation dialogs for a quote and applies the user's answer
 * through the line-processing delegate held by CancelQuoteInfo. A caller builds a
 * QuoteCancellationInputParams or QuoteUncancellationInputParams, fills both line lists, and sets
 * the Has flags and the whole-quote flag itself. It then passes the object to the static method
 * for that direction. Each method builds its message from the flags, asks in a modal message box,
 * sends the processable list to ProcessLinesFunction, reports lines that failed and may write the
 * quote's Cancled status. The result is the whole-quote flag, cleared when line processing reports
 * failure, and false whenever the user does not answer Yes.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Used to handle the full cancel action for a quote
    /// </summary>
    public class QuoteCancellationInputParams
    {
        #region public properties

        /// <summary>
        /// Stores the input data for cancelling the quote
        /// </summary>
        public CancelQuoteInfo CancelQuoteInfo { get; set; }

        /// <summary>
        /// The lines that can be cancelled from the quote
        /// </summary>
        public List<clsLineItemMaster> CancellableLines { get; set; }

        /// <summary>
        /// The lines that cannot be cancelled from the quote
        /// </summary>
        public List<clsLineItemMaster> UncancellableLines { get; set; }

        /// <summary>
        /// Are there lines that can be cancelled
        /// </summary>
        public bool HasCancellableLines { get; set; }

        /// <summary>
        /// Are there lines that cannot be cancelled
        /// </summary>
        public bool HasUncancellableLines { get; set; }

        /// <summary>
        /// Cancel the entire quote
        /// </summary>
        public bool CancelEntireQuote { get; set; }
        #endregion

        #region constructors

        /// <summary>
        /// Init needed parameters
        /// </summary>
        public QuoteCancellationInputParams(CancelQuoteInfo cancelQuoteInfo)
        {
            // Both lists start empty and every flag starts false. The Has flags are not computed
            // from the lists, so the caller must keep them consistent with the lists it fills.
            this.CancelQuoteInfo = cancelQuoteInfo;
            this.CancellableLines = new List<clsLineItemMaster>();
            this.UncancellableLines = new List<clsLineItemMaster>();
            this.HasCancellableLines = false;
            this.HasUncancellableLines = false;
            this.CancelEntireQuote = false;
        }
        #endregion
    }

    /// <summary>
    /// Holds uncancel status params
    /// </summary>
    public class QuoteUncancellationInputParams
    {
        #region public properties

        /// <summary>
        /// Stores the input data for cancelling the quote
        /// </summary>
        public CancelQuoteInfo CancelQuoteInfo { get; set; }
        /// <summary>
        /// Lines that can be uncanceled
        /// </summary>
        public List<clsLineItemMaster> UncancellableLines { get; set; }
        /// <summary>
        /// Lines that cannot be uncanceled
        /// </summary>
        public List<clsLineItemMaster> CannotBeUncancelledLines { get; set; }
        /// <summary>
        /// Do we have lines to uncancel
        /// </summary>
        public bool HasUncancelLines { get; set; }
        /// <summary>
        /// Do we have lines the cannot be uncanceled
        /// </summary>
        public bool HasCannotBeUncancelledLines { get; set; }
        /// <summary>
        /// Uncancel the entire quote
        /// </summary>
        public bool UncancelEntireQuote { get; set; }
        #endregion

        #region constructors
        /// <summary>
        /// Init needed parameters
        /// </summary>
        public QuoteUncancellationInputParams(CancelQuoteInfo cancelQuoteInfo)
        {
            // As with the cancel variant, the lists start empty and all flags false. Here
            // UncancellableLines holds the lines that can be uncanceled, and it is the list that
            // gets processed.
            this.CancelQuoteInfo = cancelQuoteInfo;
            this.UncancellableLines = new List<clsLineItemMaster>();
            this.CannotBeUncancelledLines = new List<clsLineItemMaster>();
            this.HasUncancelLines = false;
            this.HasCannotBeUncancelledLines = false;
            this.UncancelEntireQuote = false;
        }
        #endregion
    }

    /// <summary>
    /// Use this class to hold code that is shared between the cancel/uncancel programming points.
    /// </summary>
    public class ProgrammingPointHelperClasses
    {
        #region uncancel
        /// <summary>
        /// Process the uncancellation of lines for an uncancelled quote
        /// </summary>
        public static bool ProcessQuoteUncancelledStatusChange(QuoteUncancellationInputParams quoteUncancelParams)
        {
            // tmpFirstItem drives comma joining: the first line number is written bare and every
            // later one is preceded by a comma. For NumberForDisplay values 3 and 5 this yields
            // "3,5".
            StringBuilder sbMessage = new StringBuilder();
            bool tmpFirstItem = false;
            MessageBoxButtons MsgBtns = MessageBoxButtons.YesNo;
            // The quote comes from the CancelQuoteInfo, so CancelQuoteInfo must be set before this
            // call.
            clsQuotation Quote = quoteUncancelParams.CancelQuoteInfo.Quote;
            string Quotenumber = Quote.QuoteNumber;
            // The wording depends only on the Has flags. Which lines are actually processed
            // depends on the UncancellableLines count further down.
            if (quoteUncancelParams.HasCannotBeUncancelledLines)
            {
                sbMessage.Append(AProgrammingPointsResources.Strings.Quote);
                sbMessage.Append(Quotenumber);
                sbMessage.Append(AProgrammingPointsResources.Strings.ContainsTheFollowingLinesThatCannotBeUncanceled);
                sbMessage.Append(System.Environment.NewLine);
                sbMessage.Append(System.Environment.NewLine);
                foreach (clsLineItemMaster LIM in quoteUncancelParams.CannotBeUncancelledLines)
                {
                    if (tmpFirstItem)
                    {
                        sbMessage.Append(",");
                    }
                    else
                    {
                        tmpFirstItem = true;
                    }
                    sbMessage.Append(LIM.NumberForDisplay);
                }

                // With some lines blocked and others processable, the dialog asks about the
                // remaining lines and keeps Yes/No buttons.
                if (quoteUncancelParams.HasUncancelLines)
                {
                    sbMessage.Append(System.Environment.NewLine);
                    sbMessage.Append(System.Environment.NewLine);
                    sbMessage.Append(AProgrammingPointsResources.Strings.DoYouWantToUncancelTheRemainingLines);
                }
                else
                {
                    // With nothing processable, only an OK button is shown. The dialog then cannot
                    // return Yes, so the method returns false without calling the delegate.
                    MsgBtns = MessageBoxButtons.OK;
                }
            }
            else
            {
                // With no blocked lines, the question names the quote as an order when
                // FirstOrderDate differs from DateTime.MinValue, otherwise as a quote.
                sbMessage.Append(AProgrammingPointsResources.Strings.AreYouSureYouWantToUncancel + (Quote.FirstOrderDate != System.DateTime.MinValue ? AProgrammingPointsResources.Strings.Order : AProgrammingPointsResources.Strings.Quote) + " ");
                sbMessage.Append(Quotenumber);
                sbMessage.Append("?");
            }

            //Get user response
            if (System.Windows.Forms.MessageBox.Show(sbMessage.ToString(), AProgrammingPointsResources.Strings.Uncancel, MsgBtns) == DialogResult.Yes)
            {
                // An empty list skips the delegate entirely, leaving Cancled untouched. The result
                // is then just the caller's UncancelEntireQuote.
                if (quoteUncancelParams.UncancellableLines.Count > 0)
                {
                    List<clsLineItemMaster> LIMsUncancelled;
                    List<clsLineItemMaster> LIMsFailedToUncancel;

                    // The delegate is asked to set CanceledStatus.False on the listed lines. Its
                    // out lists split them into lines it changed and lines it left unchanged, and
                    // its return value reports overall success.
                    if (!quoteUncancelParams.CancelQuoteInfo.ProcessLinesFunction(Quote.QuotationID, CanceledStatus.False,
                        quoteUncancelParams.UncancellableLines, out LIMsUncancelled, out LIMsFailedToUncancel))
                    {
                        // On failure the earlier message is discarded and rebuilt from the
                        // unchanged lines, using the same comma joining with the flag reset.
                        tmpFirstItem = false;
                        sbMessage = new StringBuilder();
                        sbMessage.Append(AProgrammingPointsResources.Strings.TheFollowingLinesCouldNotBeUncanceled);
                        sbMessage.Append(System.Environment.NewLine);
                        foreach (clsLineItemMaster LIM in LIMsFailedToUncancel)
                        {
                            if (tmpFirstItem)
                            {
                                sbMessage.Append(",");
                            }
                            else
                            {
                                tmpFirstItem = true;
                            }
                            sbMessage.Append(LIM.NumberForDisplay);
                        }
                        System.Windows.Forms.MessageBox.Show(sbMessage.ToString(), AProgrammingPointsResources.Strings.Uncancel, MessageBoxButtons.OK);
                        // A reported failure cancels any whole-quote uncancel the caller
                        // requested, so the method returns false.
                        quoteUncancelParams.UncancelEntireQuote = false;
                    }

                    // This runs whether or not the delegate reported failure. A partial success
                    // still counts if at least one line changed.
                    if (LIMsUncancelled != null &&
                    LIMsUncancelled.Count > 0)
                    {
                        // The quote is marked uncanceled as soon as any line was uncanceled,
                        // independent of UncancelEntireQuote.
                        Quote.Cancled = CanceledStatus.False;
                    }
                }
            }
            else
            {
                // Any answer other than Yes, including OK from the OK-only dialog, ends here
                // before any line is touched.
                return false;
            }

            // True only when the caller asked for the whole quote, the user answered Yes, and the
            // delegate did not report failure or was not called.
            return quoteUncancelParams.UncancelEntireQuote;
        }
        #endregion

        #region cancel

        /// <summary>
        /// Process the cancellation of lines for a cacelled quote
        /// </summary>
        public static bool ProcessQuoteCancelledStatusChange(QuoteCancellationInputParams quoteCancelParams)
        {
            // Mirrors the uncancel method: same comma-joined line list, same modal dialog, but it
            // passes CanceledStatus.True.
            StringBuilder sbMessage = new StringBuilder();
            bool tmpFirstItem = false;
            MessageBoxButtons MsgBtns = MessageBoxButtons.YesNo;
            clsQuotation Quote = quoteCancelParams.CancelQuoteInfo.Quote;
            string Quotenumber = Quote.QuoteNumber;
            // HasUncancellableLines here means some lines cannot be cancelled. Their numbers are
            // listed first, for example "Quote" text, the quote number, the explanation, two blank
            // lines and then "3,5".
            if (quoteCancelParams.HasUncancellableLines)
            {
                sbMessage.Append(AProgrammingPointsResources.Strings.Quote);
                sbMessage.Append(Quotenumber);
                sbMessage.Append(AProgrammingPointsResources.Strings.ContainsTheFollowingLinesThatCannotBeCancelled);
                sbMessage.Append(System.Environment.NewLine);
                sbMessage.Append(System.Environment.NewLine);
                foreach (clsLineItemMaster LIM in quoteCancelParams.UncancellableLines)
                {
                    if (tmpFirstItem)
                    {
                        sbMessage.Append(",");
                    }
                    else
                    {
                        tmpFirstItem = true;
                    }
                    sbMessage.Append(LIM.NumberForDisplay);
                }

                // When cancellable lines remain, the user is asked whether to cancel them, with
                // Yes/No buttons.
                if (quoteCancelParams.HasCancellableLines)
                {
                    sbMessage.Append(System.Environment.NewLine);
                    sbMessage.Append(System.Environment.NewLine);
                    sbMessage.Append(AProgrammingPointsResources.Strings.DoYouWantToCancelTheRemainingLines);
                }
                else
                {
                    // With OK as the only button the answer can never be Yes, so nothing is
                    // cancelled and false is returned.
                    MsgBtns = MessageBoxButtons.OK;
                }
            }
            else
            {
                // The question calls it an order when Status is QuoteStatus.Ordered, otherwise a
                // quote.
                sbMessage.Append(AProgrammingPointsResources.Strings.AreYouSureYouWantToCancel + (Quote.Status == QuoteStatus.Ordered ? AProgrammingPointsResources.Strings.Order : AProgrammingPointsResources.Strings.Quote) + " ");
                sbMessage.Append(Quotenumber);
                sbMessage.Append("?");
            }

            //Get user response
            if (System.Windows.Forms.MessageBox.Show(sbMessage.ToString(), AProgrammingPointsResources.Strings.Cancel, MsgBtns) == DialogResult.Yes)
            {
                // No cancellable lines means no delegate call. The whole-quote flag alone can
                // still mark the quote cancelled below.
                if (quoteCancelParams.CancellableLines.Count > 0)
                {
                    List<clsLineItemMaster> LIMsCancelled;
                    List<clsLineItemMaster> LIMsFailedToCancel;
                    // ProcessLinesFunction is the delegate given to the CancelQuoteInfo
                    // constructor. Here it is asked to set CanceledStatus.True on the cancellable
                    // lines.
                    if (!quoteCancelParams.CancelQuoteInfo.ProcessLinesFunction(Quote.QuotationID, CanceledStatus.True,
                        quoteCancelParams.CancellableLines, out LIMsCancelled, out LIMsFailedToCancel))
                    {
                        tmpFirstItem = false;
                        sbMessage = new StringBuilder();
                        sbMessage.Append(AProgrammingPointsResources.Strings.TheFollowingLinesCouldNotBeCanceled);
                        sbMessage.Append(System.Environment.NewLine);
                        foreach (clsLineItemMaster LIM in LIMsFailedToCancel)
                        {
                            if (tmpFirstItem)
                            {
                                sbMessage.Append(",");
                            }
                            else
                            {
                                tmpFirstItem = true;
                            }
                            sbMessage.Append(LIM.NumberForDisplay);
                        }
                        System.Windows.Forms.MessageBox.Show(sbMessage.ToString(), AProgrammingPointsResources.Strings.Cancel, MessageBoxButtons.OK);
                        // Any reported line failure stops the quote as a whole from being marked
                        // cancelled below.
                        quoteCancelParams.CancelEntireQuote = false;
                    }

                    // If at least one line was cancelled, RefreshQuote tells the caller, through
                    // the shared CancelQuoteInfo, to reload the quote.
                    if (LIMsCancelled != null &&
                    LIMsCancelled.Count > 0)
                    {
                        quoteCancelParams.CancelQuoteInfo.RefreshQuote = true;
                    }
                }

                // Unlike uncancel, the quote status changes only when a whole-quote cancel was
                // requested and survived line processing.
                if (quoteCancelParams.CancelEntireQuote)
                {
                    Quote.Cancled = CanceledStatus.True;
                }
            }
            else
            {
                // Declining returns false with no lines processed and RefreshQuote left as it was.
                return false;
            }

            // Example: the caller requests a whole-quote cancel with two lines and one fails. The
            // failure is shown, the quote is not marked cancelled, RefreshQuote is set if the
            // other line cancelled, and false is returned.
            return quoteCancelParams.CancelEntireQuote;
        }
        #endregion

    }
}
