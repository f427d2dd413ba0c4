/*
 * Describes a line-item copy for programming points: the line master and its clone, the quotes
 * involved, and price-keeping and result flags. Three constructors cover a copy within one quote
 * and a copy between quotes, and each clears RefreshQuote.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class CopyLineItemInfo : BaseProgrammingPointParams
    {
        /// <summary>
        /// Forwards to the seven-argument constructor with currentResult false, so this form always
        /// starts CurrentResult as false.
        /// </summary>
        public CopyLineItemInfo(clsApplicationObject appObject, clsQuotation quote, clsLineItemMaster oLIM, clsLineItemMaster oLIMClone, bool keepOverriddenDealerPrice, bool keepOverriddenCustomerPrice)
            : this(appObject, quote, oLIM, oLIMClone, false, keepOverriddenDealerPrice, keepOverriddenCustomerPrice)
        {
        }

        public CopyLineItemInfo(clsApplicationObject appObject, clsQuotation quote, clsLineItemMaster lim, clsLineItemMaster limClone, bool currentResult, bool keepOverriddenDealerPrice, bool keepOverriddenCustomerPrice)
            : base(appObject)
        {
            Quote = quote;
            // Within one quote, SourceQuote is set to the same object as Quote, so handlers can
            // read SourceQuote in every case.
            SourceQuote = Quote;
            LIM = lim;
            LIMClone = limClone;
            CurrentResult = currentResult;
            RefreshQuote = false;
            KeepOverriddenDealerPrice = keepOverriddenDealerPrice;
            KeepOverriddenCustomerPrice = keepOverriddenCustomerPrice;
        }

        /// <summary>
        /// Cross-quote form: Quote holds the target and SourceQuote the source, while CurrentResult
        /// and both Keep flags stay false.
        /// </summary>
        public CopyLineItemInfo(clsApplicationObject appObject, clsQuotation sourceQuote, clsQuotation targetQuote, clsLineItemMaster oLIM, clsLineItemMaster oLIMClone)
            : base(appObject)
        {
            SourceQuote = sourceQuote;
            Quote = targetQuote;
            LIM = oLIM;
            LIMClone = oLIMClone;
            RefreshQuote = false;
        }

        public clsQuotation Quote { get; set; }
        public clsQuotation SourceQuote { get; set; }
        public clsLineItemMaster LIM { get; set; }
        public clsLineItemMaster LIMClone { get; set; }
        public bool RefreshQuote { get; set; }
        public bool CurrentResult { get; set; }
        public bool KeepOverriddenDealerPrice { get; set; }
        public bool KeepOverriddenCustomerPrice { get; set; }
    }
}
